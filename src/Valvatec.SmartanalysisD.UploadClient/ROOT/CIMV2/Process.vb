' Wraps one WMI instance of the class named by createdClassName in a typed component, and offers
' shared queries that return such wrappers. An instance either binds to a ManagementObject, found
' by path, by key or from an existing object, or holds an embedded ManagementBaseObject. In both
' cases ppc_privateLateBound is the object that every typed getter reads by name, while isEmbedded
' turns off the members that need a live server object. Numeric and date getters turn a missing
' value into 0 or DateTime.MinValue; the matching IsNull properties, the ShouldSerialize methods
' and WMIValueTypeConverter together let a property grid tell those defaults apart from real
' values. Shared methods take a scope from the caller, from DefaultScope or from a new scope, and
' ProcessCollection wraps each result only as it is read; ParseWmiDateTime and FormatWmiDateTime
' convert between DMTF strings and Date values using the machine's UTC offset.
Imports System.ComponentModel
Imports System.Management
Imports System.Globalization
Imports App.Strings


Namespace ROOT.CIMV2

    Public Class Process
        Inherits System.ComponentModel.Component

#Region "Private variables to hold property values"

        ''' <summary>
        ''' Wraps the system properties of the same object that ppc_privateLateBound refers to.
        ''' Every constructor sets it, and SystemProperties hands it out, so it reads live values
        ''' from that object rather than holding a snapshot.
        ''' </summary>
        Private p_system_privateLateBound As ManagementSystemProperties
        ''' <summary>
        ''' Server-backed object, set only by the path-based constructors and by the
        ''' ManagementObject constructor. It stays Nothing for embedded instances, which is why
        ''' Scope, Path, Save and the method wrappers check isEmbedded before touching it.
        ''' </summary>
        Private privateLateBoundObject As ManagementObject
        ''' <summary>
        ''' Starts as True and is changed only through the IsNewInstance property; no other member
        ''' of this class reads or writes it.
        ''' </summary>
        Private p_isNewInstance As Boolean = True
        ''' <summary>
        ''' Holds the object passed to the ManagementBaseObject constructor and is set nowhere else;
        ''' ppc_privateLateBound points at it for embedded instances.
        ''' </summary>
        Private p_wmiObject As ManagementBaseObject
        ''' <summary>
        ''' The object every typed getter indexes into. It points at privateLateBoundObject for
        ''' bound instances and at p_wmiObject for embedded ones, so the getters work the same way
        ''' in both modes.
        ''' </summary>
        Private ppc_privateLateBound As ManagementBaseObject
        ''' <summary>
        ''' Becomes True only in the ManagementBaseObject constructor. It marks instances with no
        ''' ManagementObject behind them, so server-side members either return defaults or skip the
        ''' call.
        ''' </summary>
        Private isEmbedded As Boolean = False
        ''' <summary>
        ''' Namespace used by CreateNewProcess when no DefaultScope is set. NamespacePath reads the
        ''' same table entry directly rather than through this field.
        ''' </summary>
        Private Shared createdWmiNamespace As String = StringTable.CachedString481()
        ''' <summary>
        ''' Fallback class name that ClassName returns when the backing object gives none. Because
        ''' it is Shared, one value serves every instance, including during construction when no
        ''' backing object exists yet.
        ''' </summary>
        Private Shared createdClassName As String = StringTable.CachedString482()
        ''' <summary>
        ''' Backing field of DefaultScope. It is shared by all instances and read by every static
        ''' query and factory, so setting it changes the scope of later calls made from anywhere in
        ''' the process.
        ''' </summary>
        Private Shared statMgmtScope As ManagementScope = Nothing

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Passes Nothing for scope, path and options, so the main constructor skips the class
        ''' check and wraps an unbound ManagementObject.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Builds a full object path from keyName with ConstructPath. That path then goes through
        ''' the same class check as any caller-supplied path.
        ''' </summary>
        Public Sub New(ByVal keyName As String)
            Me.New(Nothing, New ManagementPath(Process.ConstructPath(keyName)), Nothing)
        End Sub

        ''' <summary>
        ''' Same as the keyName constructor, but the object binds in mScope instead of the default
        ''' scope.
        ''' </summary>
        Public Sub New(ByVal mScope As ManagementScope, ByVal keyName As String)
            Me.New(mScope, New ManagementPath(Process.ConstructPath(keyName)), Nothing)
        End Sub

        ''' <summary>
        ''' Forwards with a Nothing scope, so only the path and the get options come from the
        ''' caller.
        ''' </summary>
        Public Sub New(ByVal path As ManagementPath, ByVal getOptions As ObjectGetOptions)
            Me.New(Nothing, path, getOptions)
        End Sub

        Public Sub New(ByVal mgmtScope As ManagementScope, ByVal path As ManagementPath)
            Me.New(mgmtScope, path, Nothing)
        End Sub

        Public Sub New(ByVal path As ManagementPath)
            Me.New(Nothing, path, Nothing)
        End Sub

        ''' <summary>
        ''' Every path-based constructor ends here. CheckIfProperClass runs before any field is set,
        ''' so Me.ClassName inside it falls back to createdClassName. A path naming another class
        ''' whose object also fails the derivation check raises ArgumentException. A Nothing path
        ''' skips the check.
        ''' </summary>
        Public Sub New(ByVal mgmtScope As ManagementScope, ByVal path As ManagementPath, ByVal getOptions As ObjectGetOptions)
            If (path IsNot Nothing) AndAlso (CheckIfProperClass(mgmtScope, path, getOptions) = False) Then
                Throw New ArgumentException(StringTable.CachedString483())
            End If
            ' The three fields below all come from this one ManagementObject, so the getters,
            ' SystemProperties and the server methods share a single object.
            Me.privateLateBoundObject = New ManagementObject(mgmtScope, path, getOptions)
            Me.p_system_privateLateBound = New ManagementSystemProperties(privateLateBoundObject)
            Me.ppc_privateLateBound = privateLateBoundObject
        End Sub

        ''' <summary>
        ''' Accepts only an object whose class name or derivation list matches ClassName; on success
        ''' it becomes the live backing object and isEmbedded stays False.
        ''' </summary>
        Public Sub New(ByVal theObject As ManagementObject)
            If (CheckIfProperClass(theObject) = True) Then
                Me.privateLateBoundObject = theObject
                Me.p_system_privateLateBound = New ManagementSystemProperties(privateLateBoundObject)
                Me.ppc_privateLateBound = privateLateBoundObject
            Else
                Throw New ArgumentException(StringTable.CachedString483())
            End If
        End Sub

        ''' <summary>
        ''' For objects that are not ManagementObject instances. Scope and Path return Nothing for
        ''' them, and the server methods return 0 without calling WMI.
        ''' </summary>
        Public Sub New(ByVal theObject As ManagementBaseObject)
            If (CheckIfProperClass(theObject) = True) Then
                Me.p_wmiObject = theObject
                Me.p_system_privateLateBound = New ManagementSystemProperties(theObject)
                Me.ppc_privateLateBound = p_wmiObject
                ' Set only after the class check passes, so a rejected object throws before any
                ' field changes.
                Me.isEmbedded = True
            Else
                Throw New ArgumentException(StringTable.CachedString483())
            End If
        End Sub

#End Region

#Region "Properties"

        '/ <summary>returns the WMI namespace in which this WMI class lives.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property NamespacePath() As String
            Get
                ' Reads the table entry directly instead of createdWmiNamespace; both come from
                ' CachedString481, so they return the same text.
                Return StringTable.CachedString481()
            End Get
        End Property

        '/ <summary>returns the Class Name.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property ClassName() As String
            Get
                ' Starts from the shared default so the property has a value even before a backing
                ' object exists, as happens while a constructor runs CheckIfProperClass.
                Dim strRet As String = createdClassName
                If (Me.ppc_privateLateBound IsNot Nothing) Then
                    ' The object's own class-name system property is read only once a ClassPath is
                    ' present. It uses the same key that CheckIfProperClass and
                    ' ManagementSystemProperties.ClassName read.
                    If (Me.ppc_privateLateBound.ClassPath IsNot Nothing) Then
                        strRet = CStr(Me.ppc_privateLateBound(StringTable.CachedString484()))
                        If ((strRet Is Nothing) _
                                    OrElse (strRet Is String.Empty)) Then
                            strRet = createdClassName
                        End If
                    End If
                End If
                Return strRet
            End Get
        End Property

        '/ <summary>get accessors are exposed for the system properties</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property SystemProperties() As ManagementSystemProperties
            Get
                ' Returns the wrapper built in the constructor; each of its properties reads from
                ' the backing object when accessed.
                Return Me.p_system_privateLateBound
            End Get
        End Property

        '/ <summary>Gets the underlying WMI object</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property WmiObject() As ManagementBaseObject
            Get
                ' Exposes the object the getters read, whether it is the bound ManagementObject or
                ' the embedded base object.
                Return Me.ppc_privateLateBound
            End Get
        End Property

        '/ <summary>Property that gets/sets the scope (namespace) of the WMI object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public Property Scope() As ManagementScope
            Get
                ' Embedded instances have no ManagementObject, so the getter yields Nothing and
                ' the setter below does nothing rather than throwing.
                If (Me.isEmbedded = False) Then
                    Return Me.privateLateBoundObject.Scope
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As ManagementScope)
                If (Me.isEmbedded = False) Then
                    Me.privateLateBoundObject.Scope = value
                End If
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public Property IsNewInstance() As Boolean
            Get
                ' Plain flag access; setting it has no effect on the backing object or on Save.
                Return Me.p_isNewInstance
            End Get
            Set(ByVal value As Boolean)
                Me.p_isNewInstance = value
            End Set
        End Property

        '/ <summary>Property that gets/sets the path to this WMI object.</summary>
        <Browsable(True)> _
        Public Property Path() As ManagementPath
            Get
                ' Same embedded rule as Scope: the getter returns Nothing and a set is ignored
                ' silently.
                If (Me.isEmbedded = False) Then
                    Return Me.privateLateBoundObject.Path
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As ManagementPath)
                If (Me.isEmbedded = False) Then
                    ' A new path must name this class. Failing a direct name match, it must
                    ' resolve to an object of this class or a subclass. That fallback builds its
                    ' ManagementObject with a Nothing scope, not with the current Scope.
                    If (CheckIfProperClass(Nothing, value, Nothing) = True) Then
                        Me.privateLateBoundObject.Path = value
                    Else
                        Throw New ArgumentException(StringTable.CachedString483())
                    End If
                End If
            End Set
        End Property

        '/ <summary>Property that gets/sets the default scope used by the static methods.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public Shared Property DefaultScope() As ManagementScope
            Get
                ' Nothing until assigned. GetAllInScope, GetWhereWithPropertiesInScope and
                ' CreateNewProcess then build a scope of their own, while Create passes the
                ' Nothing value straight to ManagementClass.
                Return statMgmtScope
            End Get
            Set(ByVal value As ManagementScope)
                statMgmtScope = value
            End Set
        End Property

        '/ <summary>Property that gets the Caption of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The Caption property is a short textual description (one-line string) of the object.")> _
        Public ReadOnly Property Caption() As String
            Get
                ' String getters such as this one cast the raw value directly, so a missing value
                ' comes back as Nothing; none of them has an IsNull companion.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString485()), String)
            End Get
        End Property

        '/ <summary>Property that gets the CommandLine of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The CommandLine property specifies the command line used to start a particular process, if applicable.")> _
        Public ReadOnly Property CommandLine() As String
            Get
                ' Reads with the same key, CachedString486, that Create uses to fill its
                ' command-line input parameter.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString486()), String)
            End Get
        End Property

        '/ <summary>Property that gets the CreationClassName of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("CreationClassName indicates the name of the class or the subclass used in the creation of an instance. When used with the other key properties of this class, this property allows all instances of this class and its subclasses to be uniquely identified.")> _
        Public ReadOnly Property CreationClassName() As String
            Get
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString487()), String)
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property CreationDateIsNull() As Boolean
            Get
                ' IsNull properties test the raw value. This is the only way to tell a real zero
                ' or MinValue from a missing one, because the typed getters map missing values to
                ' those defaults.
                If Me.ppc_privateLateBound(StringTable.CachedString488()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property returns the DateTime value.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("Time that the process began executing."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property CreationDate() As Date
            Get
                ' A present value must be a 25-character DMTF string or ParseWmiDateTime throws
                ' ArgumentOutOfRangeException. A missing value yields DateTime.MinValue, which
                ' CreationDateIsNull distinguishes from a real date.
                If Me.ppc_privateLateBound(StringTable.CachedString488()) IsNot Nothing Then
                    Return ParseWmiDateTime(CStr(Me.ppc_privateLateBound(StringTable.CachedString488())))
                Else
                    ' Return null value
                    Return DateTime.MinValue
                End If
            End Get
        End Property

        '/ <summary>Property that gets the CSCreationClassName of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("CSCreationClassName contains the scoping computer system's creation class name.")> _
        Public ReadOnly Property CSCreationClassName() As String
            Get
                ' A missing value gives Nothing, as in the other string getters.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString489()), String)
            End Get
        End Property

        '/ <summary>Property that gets the CSName of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The scoping computer system's name.")> _
        Public ReadOnly Property CSName() As String
            Get
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString490()), String)
            End Get
        End Property

        '/ <summary>Property that gets the Description of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The Description property provides a textual description of the object. ")> _
        Public ReadOnly Property Description() As String
            Get
                ' Plain string read; no default is substituted.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString491()), String)
            End Get
        End Property

        '/ <summary>Property that gets the ExecutablePath of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The ExecutablePath property indicates the path to the executable file of the process." & vbLf & "Example: C:\WINDOWS\EXPLORER.EXE")> _
        Public ReadOnly Property ExecutablePath() As String
            Get
                ' ExecutablePath is a string getter that does have an IsNull companion below,
                ' although Nothing already signals a missing value.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString492()), String)
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property ExecutablePathIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString492()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the ExecutionState of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("Indicates the current operating condition of the process. Values include ready (2), running (3), and blocked (4), among others."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property ExecutionState() As ExecutionStateValues
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString493()) Is Nothing Then
                    ' A missing value maps to 0, which is ExecutionStateValues.Unknown, so an
                    ' Unknown result may mean either missing or reported as unknown.
                    Return CType(Convert.ToInt32(0), ExecutionStateValues)
                Else
                    ' Convert.ToInt32 is used before the enum cast. Any integer is accepted
                    ' without a range check, so a value above 9 gives an ExecutionStateValues with
                    ' no named member.
                    Return CType(Convert.ToInt32(Me.ppc_privateLateBound(StringTable.CachedString493())), ExecutionStateValues)
                End If
            End Get
        End Property

        '/ <summary>Property that gets the Handle of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("A string used to identify the process. A process ID is a kind of process handle.")> _
        Public ReadOnly Property Handle() As String
            Get
                ' Handle is a string here, unlike ProcessId, so callers comparing the two need to
                ' convert.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString494()), String)
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property HandleIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString494()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the HandleCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The HandleCount property specifies the total number of handles currently open by this process. This number is the sum of the handles currently open by each thread in this process. A handle is used to examine or modify the system resources. Each handle has an entry in an internally maintained table. These entries contain the addresses of the resources and the means to identify the resource type."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property HandleCount() As UInteger
            Get
                ' HandleCount has no HandleCountIsNull property, so ShouldSerializeHandleCount
                ' tests the raw value itself.
                If Me.ppc_privateLateBound(StringTable.CachedString495()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    ' Numeric getters cast the boxed WMI value with CType. A missing value becomes
                    ' 0, so callers that must tell 0 from missing check the IsNull property first.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString495()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property InstallDateIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString496()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property returns the DateTime value.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The InstallDate property is datetime value indicating when the object was installed. A lack of a value does not indicate that the object is not installed."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property InstallDate() As Date
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString496()) IsNot Nothing Then
                    ' Same conversion as CreationDate, applied to the install-date value; MinValue
                    ' means the value is missing.
                    Return ParseWmiDateTime(CStr(Me.ppc_privateLateBound(StringTable.CachedString496())))
                Else
                    ' Return null value
                    Return DateTime.MinValue
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property KernelModeTimeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString497()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the KernelModeTime of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("Time in kernel mode, in 100 nanoseconds. If this information is not available, a value of 0 should be used."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property KernelModeTime() As ULong
            Get
                ' Per the attribute text the unit is 100 nanoseconds, which matches a .NET tick,
                ' so for example 10,000,000 means one second.
                If Me.ppc_privateLateBound(StringTable.CachedString497()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString497()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property MaximumWorkingSetSizeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString498()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the MaximumWorkingSetSize of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The MaximumWorkingSetSize property indicates the maximum working set size of the process. The working set of a process is the set of memory pages currently visible to the process in physical RAM. These pages are resident and available for an application to use without triggering a page fault." & vbLf & "Example: 1413120."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property MaximumWorkingSetSize() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString498()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    ' Read as UInteger, while WorkingSetSize further down is read as ULong; each
                    ' cast target follows the property it reads.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString498()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property MinimumWorkingSetSizeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString499()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the MinimumWorkingSetSize of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The MinimumWorkingSetSize property indicates the minimum working set size of the process. The working set of a process is the set of memory pages currently visible to the process in physical RAM. These pages are resident and available for an application to use without triggering a page fault." & vbLf & "Example: 20480."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property MinimumWorkingSetSize() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString499()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString499()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Property that gets the Name of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The Name property defines the label by which the object is known. When subclassed, the Name property can be overridden to be a Key property.")> _
        Public ReadOnly Property Name() As String
            Get
                ' Plain string read with key CachedString500; a missing value comes back as
                ' Nothing.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString500()), String)
            End Get
        End Property

        '/ <summary>Property that gets the OSCreationClassName of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The scoping operating system's creation class name.")> _
        Public ReadOnly Property OSCreationClassName() As String
            Get
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString501()), String)
            End Get
        End Property

        '/ <summary>Property that gets the OSName of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The scoping operating system's name.")> _
        Public ReadOnly Property OSName() As String
            Get
                ' Returns Nothing when the value is missing, like the other scoping-name getters.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString502()), String)
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property OtherOperationCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString503()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the OtherOperationCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The OtherOperationCount property specifies the number of I/O operations performed, other than read and write operations."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property OtherOperationCount() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString503()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    ' Missing counts become 0; OtherOperationCountIsNull tells that apart from a
                    ' real zero.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString503()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property OtherTransferCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString504()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the OtherTransferCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The OtherTransferCount property specifies the amount of data transferred during operations other than read and write operations."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property OtherTransferCount() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString504()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString504()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property PageFaultsIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString505()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the PageFaults of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The PageFaults property indicates the number of page faults generated by the process." & vbLf & "Example: 10"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property PageFaults() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString505()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    ' A process that truly had no page faults and one with no reported value both
                    ' read 0 here.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString505()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property PageFileUsageIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString506()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the PageFileUsage of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The PageFileUsage property indicates the amountof page file space currently being used by the process." & vbLf & "Example: 102435"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property PageFileUsage() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString506()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString506()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property ParentProcessIdIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString507()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the ParentProcessId of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The ParentProcessId property specifies the unique identifier of the process that created this process. Process identifier numbers are reused, so they only identify a process for the lifetime of that process. It is possible that the process identified by ParentProcessId has terminated, so ParentProcessId may not refer to an running process. It is also possible that ParentProcessId incorrectly refers to a process which re-used that process identifier. The CreationDate property can be used to determine whether the specified parent was created after this process was created."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property ParentProcessId() As UInteger
            Get
                ' A parent id of 0 is returned both for a missing value and for a real 0, so
                ' ParentProcessIdIsNull is needed to tell them apart.
                If Me.ppc_privateLateBound(StringTable.CachedString507()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString507()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property PeakPageFileUsageIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString508()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the PeakPageFileUsage of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The PeakPageFileUsage property indicates the maximum amount of page file space  used during the life of the process." & vbLf & "Example: 102367"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property PeakPageFileUsage() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString508()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString508()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property PeakVirtualSizeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString509()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the PeakVirtualSize of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The PeakVirtualSize property specifies the maximum virtual address space the process has used at any one time. Use of virtual address space does not necessarily imply corresponding use of either disk or main memory pages. However, virtual space is finite, and by using too much, the process might limit its ability to load libraries."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property PeakVirtualSize() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString509()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    ' ULong read; PeakVirtualSizeIsNull is the check for a missing value.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString509()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property PeakWorkingSetSizeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString510()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the PeakWorkingSetSize of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The PeakWorkingSetSize property indicates the peak working set size of the process." & vbLf & "Example: 1413120"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property PeakWorkingSetSize() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString510()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString510()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property PriorityIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString511()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the Priority of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The Priority property indicates the scheduling priority of the process within the operating system. The higher the value, the higher priority the process receives. Priority values can range from 0 (lowest priority) to 31 (highest priority)." & vbLf & "Example: 7."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property Priority() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString511()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    ' Returned as read, with no check against the 0 to 31 range in the attribute
                    ' text; SetPriority writes through the same key, CachedString511.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString511()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property PrivatePageCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString512()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the PrivatePageCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The PrivatePageCount property specifies the current number of pages allocated that are accessible only to this process "), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property PrivatePageCount() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString512()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString512()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property ProcessIdIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString513()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the ProcessId of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The ProcessId property contains the global process identifier that can be used to identify a process. The value is valid from the creation of the process until the process is terminated."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property ProcessId() As UInteger
            Get
                ' Uses key CachedString513, which Create also uses to read the new process id from
                ' its output parameters.
                If Me.ppc_privateLateBound(StringTable.CachedString513()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString513()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property QuotaNonPagedPoolUsageIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString514()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the QuotaNonPagedPoolUsage of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The QuotaNonPagedPoolUsage property indicates the quota amount of non-paged pool usage for the process." & vbLf & "Example: 15"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property QuotaNonPagedPoolUsage() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString514()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    ' Missing quota values are reported as 0.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString514()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property QuotaPagedPoolUsageIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString515()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the QuotaPagedPoolUsage of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The QuotaPagedPoolUsage property indicates the quota amount of paged pool usage for the process." & vbLf & "Example: 22"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property QuotaPagedPoolUsage() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString515()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString515()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property QuotaPeakNonPagedPoolUsageIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString516()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the QuotaPeakNonPagedPoolUsage of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The QuotaPeakNonPagedPoolUsage property indicates the peak quota amount of non-paged pool usage for the process." & vbLf & "Example: 31"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property QuotaPeakNonPagedPoolUsage() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString516()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString516()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property QuotaPeakPagedPoolUsageIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString517()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the QuotaPeakPagedPoolUsage of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The QuotaPeakPagedPoolUsage property indicates the peak quota amount of paged pool usage for the process." & vbLf & " Example: 31"), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property QuotaPeakPagedPoolUsage() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString517()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString517()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property ReadOperationCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString518()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the ReadOperationCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The ReadOperationCount property specifies the number of read operations performed."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property ReadOperationCount() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString518()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    ' Missing counts become 0, like every unsigned getter in this class.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString518()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property ReadTransferCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString519()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the ReadTransferCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The ReadTransferCount property specifies the amount of data read."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property ReadTransferCount() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString519()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString519()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property SessionIdIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString520()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the SessionId of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The SessionId property specifies the unique identifier that is generated by the operating system when the session is created. A session spans a period of time from log in to log out on a particular system."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property SessionId() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString520()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    ' SessionIdIsNull separates a real session 0 from a missing value.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString520()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Property that gets the Status of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The Status property is a string indicating the current status of the object. Various operational and non-operational statuses can be defined. Operational statuses are ""OK"", ""Degraded"" and ""Pred Fail"". ""Pred Fail"" indicates that an element may be functioning properly but predicting a failure in the near future. An example is a SMART-enabled hard drive. Non-operational statuses can also be specified. These are ""Error"", ""Starting"", ""Stopping"" and ""Service"". The latter, ""Service"", could apply during mirror-resilvering of a disk, reload of a user permissions list, or other administrative work. Not all such work is on-line, yet the managed element is neither ""OK"" nor in one of the other states.")> _
        Public ReadOnly Property Status() As String
            Get
                ' Plain string read; the attribute lists example status values but the getter does
                ' no checking.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString521()), String)
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property TerminationDateIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString522()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property returns the DateTime value.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("Time that the process was stopped or terminated."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property TerminationDate() As Date
            Get
                ' Missing gives DateTime.MinValue, and a malformed string makes ParseWmiDateTime
                ' throw ArgumentOutOfRangeException out of this getter.
                If Me.ppc_privateLateBound(StringTable.CachedString522()) IsNot Nothing Then
                    Return ParseWmiDateTime(CStr(Me.ppc_privateLateBound(StringTable.CachedString522())))
                Else
                    ' Return null value
                    Return DateTime.MinValue
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property ThreadCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString523()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the ThreadCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The ThreadCount property specifies the number of active threads in this process. An instruction is the basic unit of execution in a processor, and a thread is the object that executes instructions. Every running process has at least one thread. This property is for computers running Windows NT only."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property ThreadCount() As UInteger
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString523()) Is Nothing Then
                    Return Convert.ToUInt32(0)
                Else
                    ' Zero when the value is missing; ThreadCountIsNull separates that case.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString523()), UInteger)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property UserModeTimeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString524()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the UserModeTime of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("Time in user mode, in 100 nanoseconds. If this information is not available, a value of 0 should be used."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property UserModeTime() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString524()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    ' Unit as for KernelModeTime; 0 when missing.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString524()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property VirtualSizeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString525()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the VirtualSize of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The VirtualSize property specifies the current size in bytes of the virtual address space the process is using. Use of virtual address space does not necessarily imply corresponding use of either disk or main memory pages. Virtual space is finite, and by using too much, the process can limit its ability to load libraries."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property VirtualSize() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString525()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString525()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Property that gets the WindowsVersion of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The WindowsVersion property indicates the version of Windows in which the process is running." & vbLf & "Example: 4.0")> _
        Public ReadOnly Property WindowsVersion() As String
            Get
                ' Plain string read; Nothing when missing.
                Return CType(Me.ppc_privateLateBound(StringTable.CachedString526()), String)
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property WorkingSetSizeIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString527()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the WorkingSetSize of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The amount of memory in bytes that a process needs to execute efficiently, for an operating system that uses page-based memory management. If an insufficient amount of memory is available (< working set size), thrashing will occur. If this information is not known, NULL or 0 should be entered.  If this data is provided, it could be monitored to understand a process' changing memory requirements as execution proceeds."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property WorkingSetSize() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString527()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    ' Read as ULong, unlike MinimumWorkingSetSize, MaximumWorkingSetSize and
                    ' PeakWorkingSetSize, which are read as UInteger.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString527()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property WriteOperationCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString528()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the WriteOperationCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The WriteOperationCount property specifies the number of write operations performed."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property WriteOperationCount() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString528()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    ' Missing gives 0; WriteOperationCountIsNull distinguishes it.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString528()), ULong)
                End If
            End Get
        End Property

        '/ <summary>Indicates whether the value referred is NULL or not.</summary>
        <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property WriteTransferCountIsNull() As Boolean
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString529()) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        '/ <summary>Property that gets the WriteTransferCount of the object.</summary>
        <Browsable(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), Description("The WriteTransferCount property specifies the amount of data written."), TypeConverter(GetType(WMIValueTypeConverter))> _
        Public ReadOnly Property WriteTransferCount() As ULong
            Get
                If Me.ppc_privateLateBound(StringTable.CachedString529()) Is Nothing Then
                    Return Convert.ToUInt64(0)
                Else
                    ' Last typed getter; same missing-to-zero rule as the other counters.
                    Return CType(Me.ppc_privateLateBound(StringTable.CachedString529()), ULong)
                End If
            End Get
        End Property

#End Region

#Region "Private methods, used for WMI own purposes"

        ''' <summary>
        ''' Class check for a path. A case-insensitive, invariant-culture match of path.ClassName
        ''' against ClassName passes at once; for example, a path whose class name differs only in
        ''' letter case passes without building an object. Any other path is turned into a
        ''' ManagementObject and checked by its system properties.
        ''' </summary>
        Private Overloads Function CheckIfProperClass(ByVal mgmtScope As ManagementScope, ByVal path As ManagementPath, ByVal OptionsParam As ObjectGetOptions) As Boolean
            If ((path IsNot Nothing) _
                        AndAlso (String.Compare(path.ClassName, Me.ClassName, True, CultureInfo.InvariantCulture) = 0)) Then
                Return True
            Else
                ' Builds the object with the given scope and options, then passes it to the object
                ' overload.
                Return CheckIfProperClass(New ManagementObject(mgmtScope, path, OptionsParam))
            End If
        End Function

        ''' <summary>
        ''' Accepts an object whose class-name system property equals ClassName, ignoring case, or,
        ''' failing that, one whose derivation list contains ClassName.
        ''' </summary>
        Private Overloads Function CheckIfProperClass(ByVal theObject As ManagementBaseObject) As Boolean
            If ((theObject IsNot Nothing) _
                        AndAlso (String.Compare(CStr(theObject(StringTable.CachedString484())), Me.ClassName, True, CultureInfo.InvariantCulture) = 0)) Then
                Return True
            Else
                ' Uses key CachedString530, the same one ManagementSystemProperties.Derivation
                ' reads. The loop returns True at the first entry equal to ClassName; for example,
                ' if the third of three entries matches, it returns on the third pass, so
                ' subclasses are accepted.
                Dim theServerClassArray As System.Array = CType(theObject(StringTable.CachedString530()), System.Array)
                If (theServerClassArray IsNot Nothing) Then
                    Dim classNameArrayLoop As Integer = 0
                    For classNameArrayLoop = 0 To theServerClassArray.Length - 1
                        If (String.Compare(CStr(theServerClassArray.GetValue(classNameArrayLoop)), Me.ClassName, True, CultureInfo.InvariantCulture) = 0) Then
                            Return True
                        End If
                    Next
                End If
                ' No derivation array or no match gives False, which every caller turns into
                ' ArgumentException.
                Return False
            End If
        End Function

        ''' <summary>
        ''' Parses a 25-character DMTF string into a local Date: fields are cut out by fixed
        ''' position, each placeholder field keeps a default, the microseconds become ticks, and the
        ''' stated UTC offset is replaced by the machine's offset.
        ''' </summary>
        Public Shared Function ParseWmiDateTime(ByVal dmtfDate As String) As Date
            Dim targetDt As Date = DateTime.MinValue
            Dim year, month, day, hour, minute, second As Integer
            Dim microsec As Long = 0
            ' Defaults come from DateTime.MinValue: year 1, month 1, day 1, time 00:00:00. Fields
            ' equal to their placeholder keep these values.
            year = targetDt.Year
            targetDt = DateTime.MinValue
            month = targetDt.Month
            targetDt = DateTime.MinValue
            day = targetDt.Day
            targetDt = DateTime.MinValue
            hour = targetDt.Hour
            targetDt = DateTime.MinValue
            minute = targetDt.Minute
            targetDt = DateTime.MinValue
            second = targetDt.Second
            targetDt = DateTime.MinValue
            ' Reused as scratch text for each field in turn, not only for the sign.
            Dim sign As String = String.Empty
            ' Nothing, empty, or any length other than 25 all raise ArgumentOutOfRangeException
            ' with no message.
            If dmtfDate Is Nothing Then
                Throw New ArgumentOutOfRangeException
            End If
            If dmtfDate.Length = 0 Then
                Throw New ArgumentOutOfRangeException
            End If
            If dmtfDate.Length <> 25 Then
                Throw New ArgumentOutOfRangeException
            End If
            Try
                ' Layout by index: 0-3 year, 4-5 month, 6-7 day, 8-9 hour, 10-11 minute, 12-13
                ' second, 15-20 microseconds, 21 sign, 22-24 offset minutes. Index 14 is never
                ' read.
                sign = dmtfDate.Substring(0, 4)
                If (StringTable.CachedString531() <> sign) Then
                    year = Int32.Parse(sign)
                End If

                sign = dmtfDate.Substring(4, 2)
                ' One placeholder string, CachedString532, serves every two-character field; year
                ' and microseconds have their own.
                If (StringTable.CachedString532() <> sign) Then
                    month = Int32.Parse(sign)
                End If

                sign = dmtfDate.Substring(6, 2)
                If (StringTable.CachedString532() <> sign) Then
                    day = Int32.Parse(sign)
                End If

                sign = dmtfDate.Substring(8, 2)
                If (StringTable.CachedString532() <> sign) Then
                    hour = Int32.Parse(sign)
                End If

                sign = dmtfDate.Substring(10, 2)
                If (StringTable.CachedString532() <> sign) Then
                    minute = Int32.Parse(sign)
                End If

                sign = dmtfDate.Substring(12, 2)
                If (StringTable.CachedString532() <> sign) Then
                    second = Int32.Parse(sign)
                End If

                sign = dmtfDate.Substring(15, 6)
                If (StringTable.CachedString533() <> sign) Then
                    ' One microsecond is ten 100-nanosecond ticks. For example, "123456" gives
                    ' 1,234,560 ticks, which AddTicks later turns into 0.123456 seconds.
                    microsec = CLng(Long.Parse(sign) * 10.0)
                End If

                ' Only negative values are rejected here; Int32.Parse accepts a leading minus, so
                ' a field such as "-1" parses and is refused. Out-of-range but positive values
                ' such as month 13 pass and fail later.
                If ((year < 0) _
                            OrElse ((month < 0) _
                            OrElse ((day < 0) _
                            OrElse ((hour < 0) _
                            OrElse ((minute < 0) _
                            OrElse ((minute < 0) _
                            OrElse ((second < 0) _
                            OrElse (microsec < 0)))))))) Then
                    Throw New ArgumentOutOfRangeException
                End If
            Catch e As Exception
                e = e
                Throw New ArgumentOutOfRangeException
            End Try
            ' Outside the Try, so an invalid month, day or hour throws the DateTime constructor's
            ' own ArgumentOutOfRangeException. Milliseconds are 0 because the sub-second part is
            ' added as ticks next.
            targetDt = New DateTime(year, month, day, hour, minute, second, 0)
            targetDt = targetDt.AddTicks(microsec)
            ' The offset is taken for targetDt itself, so daylight saving in effect at that moment
            ' counts, not at the current time.
            Dim tempLocalTimeZone As TimeSpan = TimeZone.CurrentTimeZone.GetUtcOffset(targetDt)
            Dim tempMinuteValue As Integer = 0
            Dim tempMinutes As Long = 0
            ' Converts the offset ticks to whole minutes; for example, a +5:30 zone gives 330.
            Dim tempLocalMinuteValue As Long = tempLocalTimeZone.Ticks \ TimeSpan.TicksPerMinute
            sign = dmtfDate.Substring(22, 3)
            ' When the three offset digits equal the placeholder, no adjustment is made and the
            ' date is returned as parsed.
            If (sign <> StringTable.CachedString534()) Then
                ' Get the minute value out of the offset
                sign = dmtfDate.Substring(21, 4)
                Try
                    tempMinuteValue = Int32.Parse(sign)
                Catch e As Exception
                    e = e
                    Throw New ArgumentOutOfRangeException
                End Try

                ' Shifts from the stated offset to the local one. Stated +060 on a machine at +120
                ' adds 60 minutes, so 12:00 becomes 13:00; stated -300 on a machine at +060 adds
                ' 360 minutes, so 12:00 becomes 18:00.
                tempMinutes = tempLocalMinuteValue - tempMinuteValue
                targetDt = targetDt.AddMinutes(tempMinutes)
            End If
            ' The Date is built without a kind, so its Kind is Unspecified even though it holds
            ' local wall time.
            Return targetDt
        End Function

        ''' <summary>
        ''' Formats a Date as a 25-character DMTF string: fourteen date digits, a separator, six
        ''' microsecond digits and a signed three-digit offset taken from the machine's zone.
        ''' </summary>
        Public Shared Function FormatWmiDateTime(ByVal [date] As Date) As String
            Dim utcString As String = String.Empty
            ' The offset is computed for the date being formatted, so a summer date and a winter
            ' date can get different suffixes.
            Dim tempLocalTimeZone As TimeSpan = TimeZone.CurrentTimeZone.GetUtcOffset([date])
            Dim tempMinutes As Long = tempLocalTimeZone.Ticks \ TimeSpan.TicksPerMinute
            ' An offset beyond three digits cannot fit the field, so the date is converted to UTC
            ' and the fixed suffix CachedString535 is used instead.
            If (Math.Abs(tempMinutes) > 999) Then
                [date] = [date].ToUniversalTime
                utcString = StringTable.CachedString535()
            ElseIf (tempLocalTimeZone.Ticks >= 0) Then
                ' Zero and positive offsets land here. Floating-point division gives the minutes;
                ' +330 gives "330" and +60 gives "60", padded to "060".
                utcString = String.Concat(StringTable.CachedString536(), (tempLocalTimeZone.Ticks / TimeSpan.TicksPerMinute).ToString.PadLeft(3, "0"c))
            Else
                ' For negative offsets the leading minus of the text is dropped and the sign comes
                ' from CachedString537; -300 gives "300" and -60 gives "60", padded to "060".
                Dim strTemp As String = tempMinutes.ToString
                utcString = String.Concat(StringTable.CachedString537(), strTemp.Substring(1, (strTemp.Length - 1)).PadLeft(3, "0"c))
            End If

            ' Year is padded to four digits and the rest to two, so year 1 becomes "0001";
            ' CachedString538 follows the seconds as the separator.
            Dim dmtfDateTime As String = String.Concat(String.Concat(String.Concat(String.Concat(String.Concat(String.Concat([date].Year.ToString.PadLeft(4, "0"c), [date].Month.ToString.PadLeft(2, "0"c)), [date].Day.ToString.PadLeft(2, "0"c)), [date].Hour.ToString.PadLeft(2, "0"c)), [date].Minute.ToString.PadLeft(2, "0"c)), [date].Second.ToString.PadLeft(2, "0"c)), StringTable.CachedString538())
            Dim startValue As DateTime = New DateTime([date].Year, [date].Month, [date].Day, [date].Hour, [date].Minute, [date].Second, 0)
            ' The sub-second remainder in ticks, times 1000 and divided by TicksPerMillisecond
            ' (10,000), is the remainder in microseconds. "/" is floating-point and CLng rounds,
            ' so 1,234,567 ticks gives 123,456.7 and then 123,457.
            Dim microsec As Long = CLng((([date].Ticks - startValue.Ticks) * 1000) / TimeSpan.TicksPerMillisecond)
            Dim tempString As String = microsec.ToString

            ' Text longer than six characters keeps its first six; shorter text is left-padded
            ' below, so 42 microseconds becomes "000042".
            If (tempString.Length > 6) Then
                tempString = tempString.Substring(0, 6)
            End If

            ' 14 digits, the separator, 6 microsecond digits and the 4-character offset make the
            ' 25 characters ParseWmiDateTime requires.
            Return String.Concat(String.Concat(dmtfDateTime, tempString.PadLeft(6, "0"c)), utcString)
        End Function

#End Region

#Region "ShouldSerialize methods"

        ''' <summary>
        ''' ComponentModel finds private methods named ShouldSerialize plus a property name.
        ''' PropertyDescriptor.ShouldSerializeValue calls them, and WMIValueTypeConverter.ConvertTo
        ''' uses that result, so a missing value is shown as a fixed string rather than as MinValue.
        ''' </summary>
        Private Function ShouldSerializeCreationDate() As Boolean
            If (Me.CreationDateIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' ExecutionState has no IsNull property, so the raw value is tested here directly.
        ''' </summary>
        Private Function ShouldSerializeExecutionState() As Boolean
            If (Me.ppc_privateLateBound(StringTable.CachedString493()) IsNot Nothing) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Same raw test as ShouldSerializeExecutionState, because HandleCount has no IsNull
        ''' property either.
        ''' </summary>
        Private Function ShouldSerializeHandleCount() As Boolean
            If (Me.ppc_privateLateBound(StringTable.CachedString495()) IsNot Nothing) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeInstallDate() As Boolean
            If (Me.InstallDateIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' False only when the value is missing; a real 0 still serializes.
        ''' </summary>
        Private Function ShouldSerializeKernelModeTime() As Boolean
            If (Me.KernelModeTimeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeMaximumWorkingSetSize() As Boolean
            If (Me.MaximumWorkingSetSizeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeMinimumWorkingSetSize() As Boolean
            If (Me.MinimumWorkingSetSizeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeOtherOperationCount() As Boolean
            If (Me.OtherOperationCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeOtherTransferCount() As Boolean
            If (Me.OtherTransferCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializePageFaults() As Boolean
            If (Me.PageFaultsIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializePageFileUsage() As Boolean
            If (Me.PageFileUsageIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Lets the property grid show a missing parent id differently from a real 0.
        ''' </summary>
        Private Function ShouldSerializeParentProcessId() As Boolean
            If (Me.ParentProcessIdIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializePeakPageFileUsage() As Boolean
            If (Me.PeakPageFileUsageIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializePeakVirtualSize() As Boolean
            If (Me.PeakVirtualSizeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializePeakWorkingSetSize() As Boolean
            If (Me.PeakWorkingSetSizeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializePriority() As Boolean
            If (Me.PriorityIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializePrivatePageCount() As Boolean
            If (Me.PrivatePageCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Follows ProcessIdIsNull, so a missing id is not shown as 0.
        ''' </summary>
        Private Function ShouldSerializeProcessId() As Boolean
            If (Me.ProcessIdIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeQuotaNonPagedPoolUsage() As Boolean
            If (Me.QuotaNonPagedPoolUsageIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeQuotaPagedPoolUsage() As Boolean
            If (Me.QuotaPagedPoolUsageIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeQuotaPeakNonPagedPoolUsage() As Boolean
            If (Me.QuotaPeakNonPagedPoolUsageIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeQuotaPeakPagedPoolUsage() As Boolean
            If (Me.QuotaPeakPagedPoolUsageIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeReadOperationCount() As Boolean
            If (Me.ReadOperationCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeReadTransferCount() As Boolean
            If (Me.ReadTransferCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeSessionId() As Boolean
            If (Me.SessionIdIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' A missing termination date does not serialize, so the grid does not show
        ''' DateTime.MinValue for it.
        ''' </summary>
        Private Function ShouldSerializeTerminationDate() As Boolean
            If (Me.TerminationDateIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeThreadCount() As Boolean
            If (Me.ThreadCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeUserModeTime() As Boolean
            If (Me.UserModeTimeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeVirtualSize() As Boolean
            If (Me.VirtualSizeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeWorkingSetSize() As Boolean
            If (Me.WorkingSetSizeIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function ShouldSerializeWriteOperationCount() As Boolean
            If (Me.WriteOperationCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Last of the ShouldSerialize methods; all of them follow the pattern of returning the
        ''' negated IsNull value or a direct raw-value test.
        ''' </summary>
        Private Function ShouldSerializeWriteTransferCount() As Boolean
            If (Me.WriteTransferCountIsNull = False) Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#Region "Methods"

        'Commit the object to the server.
        <Browsable(True)> _
        Public Sub Save()
            ' Put writes the current property values to the server; for an instance from
            ' CreateNewProcess this is the step that creates it there. Embedded instances skip the
            ' call without any error.
            If (Me.isEmbedded = False) Then
                Me.privateLateBoundObject.Put()
            End If
        End Sub

        ''' <summary>
        ''' Puts keyName exactly as given between the prefix from CachedString539 and
        ''' CachedString540 and the suffix from CachedString541; for example, "42" ends up between
        ''' them unchanged.
        ''' </summary>
        Private Shared Function ConstructPath(ByVal keyName As String) As String
            Return String.Concat(StringTable.CachedString539(), StringTable.CachedString540(), keyName, StringTable.CachedString541())
        End Function

        Public Shared Function GetAll() As ProcessCollection
            ' No scope and no options, so GetAllInScope picks DefaultScope or a new scope and its
            ' default enumeration options.
            Return GetAllInScope(Nothing, Nothing)
        End Function

        Public Shared Function GetWhere(ByVal condition As String) As ProcessCollection
            ' A Nothing property list selects every property; condition limits which instances are
            ' returned.
            Return GetWhereWithPropertiesInScope(Nothing, condition, Nothing)
        End Function

        Public Shared Function GetWithProperties(ByVal selectedProperties() As String) As ProcessCollection
            ' A Nothing condition returns every instance, with only the listed properties
            ' selected.
            Return GetWhereWithPropertiesInScope(Nothing, Nothing, selectedProperties)
        End Function

        Public Shared Function GetWhereWithProperties(ByVal condition As String, ByVal selectedProperties() As String) As ProcessCollection
            Return GetWhereWithPropertiesInScope(Nothing, condition, selectedProperties)
        End Function

        Public Shared Function GetAllInScope(ByVal mgmtScope As ManagementScope, ByVal enumOptions As EnumerationOptions) As ProcessCollection
            ' Scope order: the caller's scope, then DefaultScope, then a new scope set to the
            ' namespace in CachedString542. The same order is used in
            ' GetWhereWithPropertiesInScope.
            If (mgmtScope Is Nothing) Then
                If (statMgmtScope Is Nothing) Then
                    mgmtScope = New ManagementScope()
                    mgmtScope.Path.NamespacePath = StringTable.CachedString542()
                Else
                    mgmtScope = statMgmtScope
                End If
            End If
            Dim pathObj As ManagementPath = New ManagementPath()
            pathObj.ClassName = StringTable.CachedString482()
            ' The class path carries the namespace itself, whichever scope is used.
            pathObj.NamespacePath = StringTable.CachedString542()
            Dim clsObject As ManagementClass = New ManagementClass(mgmtScope, pathObj, Nothing)
            ' Default options set EnsureLocatable; options passed in by the caller are used
            ' unchanged.
            If (enumOptions Is Nothing) Then
                enumOptions = New EnumerationOptions()
                enumOptions.EnsureLocatable = True
            End If
            ' GetInstances runs the enumeration, and ProcessCollection wraps each result only when
            ' it is read.
            Return New ProcessCollection(clsObject.GetInstances(enumOptions))
        End Function

        Public Shared Function GetWhereInScope(ByVal mgmtScope As ManagementScope, ByVal condition As String) As ProcessCollection
            ' Forwards with all properties selected.
            Return GetWhereWithPropertiesInScope(mgmtScope, condition, Nothing)
        End Function

        Public Shared Function GetWithPropertiesInScope(ByVal mgmtScope As ManagementScope, ByVal selectedProperties() As String) As ProcessCollection
            ' Forwards with no condition, so every instance is returned.
            Return GetWhereWithPropertiesInScope(mgmtScope, Nothing, selectedProperties)
        End Function

        Public Shared Function GetWhereWithPropertiesInScope(ByVal mgmtScope As ManagementScope, ByVal condition As String, ByVal selectedProperties() As String) As ProcessCollection
            If (mgmtScope Is Nothing) Then
                If (statMgmtScope Is Nothing) Then
                    mgmtScope = New ManagementScope()
                    mgmtScope.Path.NamespacePath = StringTable.CachedString542()
                Else
                    mgmtScope = statMgmtScope
                End If
            End If
            ' SelectQuery builds the query from the class in CachedString482, the condition and
            ' the property list; a Nothing condition adds no filter and a Nothing list selects all
            ' properties.
            Dim objectSearcher As ManagementObjectSearcher = New ManagementObjectSearcher(mgmtScope, New SelectQuery(StringTable.CachedString482(), condition, selectedProperties))
            ' New options are always built here, so unlike GetAllInScope the caller cannot pass
            ' enumeration options.
            Dim enumOptions As EnumerationOptions = New EnumerationOptions()
            enumOptions.EnsureLocatable = True
            objectSearcher.Options = enumOptions
            Return New ProcessCollection(objectSearcher.Get())
        End Function

        <Browsable(True)> _
        Public Shared Function CreateNewProcess() As Process
            ' Uses createdWmiNamespace when no DefaultScope is set, while the query methods use
            ' CachedString542.
            Dim mgmtScope As ManagementScope = Nothing
            If (statMgmtScope Is Nothing) Then
                mgmtScope = New ManagementScope()
                mgmtScope.Path.NamespacePath = createdWmiNamespace
            Else
                mgmtScope = statMgmtScope
            End If
            Dim mgmtPath As ManagementPath = New ManagementPath(createdClassName)
            ' CreateInstance gives a new, unsaved instance; the Process constructor checks its
            ' class, and Save must be called to create it on the server.
            Return New Process(New ManagementClass(mgmtScope, mgmtPath, Nothing).CreateInstance())
        End Function

        <Browsable(True)> _
        Public Sub Delete()
            ' Removes the instance on the server through ManagementObject.Delete. It uses
            ' privateLateBoundObject, which only the non-embedded constructors set.
            Me.privateLateBoundObject.Delete()
        End Sub

        Public Function AttachDebugger() As UInteger
            If (Me.isEmbedded = False) Then
                Dim inParams As ManagementBaseObject = Nothing
                ' No input parameters are passed. The return code is read from the output property
                ' CachedString544, the same key every method wrapper in this class reads.
                Return Convert.ToUInt32(Me.privateLateBoundObject.InvokeMethod(StringTable.CachedString543(), inParams, Nothing).Properties(StringTable.CachedString544()).Value)
            Else
                ' Embedded instances return 0 without calling WMI, so that 0 cannot be told from a
                ' 0 returned by the method itself.
                Return Convert.ToUInt32(0)
            End If
        End Function

        ''' <summary>
        ''' Shared method call on the class rather than on an instance. It passes statMgmtScope as
        ''' it stands, even when it is Nothing, and returns the method's return code while handing
        ''' back the new process id through ProcessId.
        ''' </summary>
        Public Shared Function Create(ByVal CommandLine As String, ByVal CurrentDirectory As String, ByVal ProcessStartupInformation As ManagementBaseObject, ByRef ProcessId As UInteger) As UInteger
            Dim inParams As ManagementBaseObject = Nothing
            Dim mgmtPath As ManagementPath = New ManagementPath(createdClassName)
            Dim classObj As ManagementClass = New ManagementClass(statMgmtScope, mgmtPath, Nothing)
            ' Saves the privilege flag, turns it on for the call, and puts it back after the
            ' output is read.
            Dim enablePrivileges As Boolean = classObj.Scope.Options.EnablePrivileges
            classObj.Scope.Options.EnablePrivileges = True
            inParams = classObj.GetMethodParameters(StringTable.CachedString545())
            ' The input names reuse CachedString486, the key the CommandLine property reads.
            inParams(StringTable.CachedString486()) = CommandLine
            inParams(StringTable.CachedString546()) = CurrentDirectory
            inParams(StringTable.CachedString547()) = ProcessStartupInformation
            Dim outParams As ManagementBaseObject = classObj.InvokeMethod(StringTable.CachedString545(), inParams, Nothing)
            ' The output id is read with CachedString513, the same key the ProcessId property
            ' uses.
            ProcessId = Convert.ToUInt32(outParams.Properties(StringTable.CachedString513()).Value)
            ' Runs only if InvokeMethod returns normally; if it throws, the exception propagates
            ' and the earlier flag value is not restored.
            classObj.Scope.Options.EnablePrivileges = enablePrivileges
            Return Convert.ToUInt32(outParams.Properties(StringTable.CachedString544()).Value)
        End Function

        Public Function GetOwner(ByRef Domain As String, ByRef User As String) As UInteger
            If (Me.isEmbedded = False) Then
                Dim inParams As ManagementBaseObject = Nothing
                Dim enablePrivileges As Boolean = Me.privateLateBoundObject.Scope.Options.EnablePrivileges
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = True
                ' Called without input parameters; both out arguments come from the output object.
                Dim outParams As ManagementBaseObject = Me.privateLateBoundObject.InvokeMethod(StringTable.CachedString548(), inParams, Nothing)
                Domain = Convert.ToString(outParams.Properties(StringTable.CachedString549()).Value)
                User = Convert.ToString(outParams.Properties(StringTable.CachedString550()).Value)
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = enablePrivileges
                Return Convert.ToUInt32(outParams.Properties(StringTable.CachedString544()).Value)
            Else
                ' Embedded instances clear both out arguments and return 0 without calling WMI.
                Domain = Nothing
                User = Nothing
                Return Convert.ToUInt32(0)
            End If
        End Function

        Public Function GetOwnerSid(ByRef Sid As String) As UInteger
            If (Me.isEmbedded = False) Then
                Dim inParams As ManagementBaseObject = Nothing
                Dim enablePrivileges As Boolean = Me.privateLateBoundObject.Scope.Options.EnablePrivileges
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = True
                ' Same privilege save, enable and restore pattern as GetOwner, with a single out
                ' argument.
                Dim outParams As ManagementBaseObject = Me.privateLateBoundObject.InvokeMethod(StringTable.CachedString551(), inParams, Nothing)
                Sid = Convert.ToString(outParams.Properties(StringTable.CachedString552()).Value)
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = enablePrivileges
                Return Convert.ToUInt32(outParams.Properties(StringTable.CachedString544()).Value)
            Else
                ' Embedded case: Sid is set to Nothing and 0 is returned.
                Sid = Nothing
                Return Convert.ToUInt32(0)
            End If
        End Function

        Public Function SetPriority(ByVal Priority As Integer) As UInteger
            If (Me.isEmbedded = False) Then
                Dim inParams As ManagementBaseObject = Nothing
                Dim enablePrivileges As Boolean = Me.privateLateBoundObject.Scope.Options.EnablePrivileges
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = True
                ' GetMethodParameters supplies the input-parameter object for the method, so the
                ' value below is set on the right shape.
                inParams = Me.privateLateBoundObject.GetMethodParameters(StringTable.CachedString553())
                ' Uses CachedString511, the key the Priority getter reads; no range check is made
                ' on the value before sending it.
                inParams(StringTable.CachedString511()) = Priority
                Dim outParams As ManagementBaseObject = Me.privateLateBoundObject.InvokeMethod(StringTable.CachedString553(), inParams, Nothing)
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = enablePrivileges
                Return Convert.ToUInt32(outParams.Properties(StringTable.CachedString544()).Value)
            Else
                Return Convert.ToUInt32(0)
            End If
        End Function

        Public Function Terminate(ByVal Reason As UInteger) As UInteger
            If (Me.isEmbedded = False) Then
                Dim inParams As ManagementBaseObject = Nothing
                Dim enablePrivileges As Boolean = Me.privateLateBoundObject.Scope.Options.EnablePrivileges
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = True
                ' Same pattern as SetPriority; Reason goes into the input parameter named by
                ' CachedString555.
                inParams = Me.privateLateBoundObject.GetMethodParameters(StringTable.CachedString554())
                inParams(StringTable.CachedString555()) = Reason
                Dim outParams As ManagementBaseObject = Me.privateLateBoundObject.InvokeMethod(StringTable.CachedString554(), inParams, Nothing)
                Me.privateLateBoundObject.Scope.Options.EnablePrivileges = enablePrivileges
                ' The return code comes from CachedString544, read after the privilege flag has
                ' been restored.
                Return Convert.ToUInt32(outParams.Properties(StringTable.CachedString544()).Value)
            Else
                Return Convert.ToUInt32(0)
            End If
        End Function

#End Region

        'Enumerator implementation for enumerating instances of the class.
        Public Class ProcessCollection
            Implements ICollection

            ''' <summary>
            ''' Query result being wrapped; elements stay raw ManagementObject instances until read
            ''' through the enumerator or CopyTo.
            ''' </summary>
            Private m_collection As ManagementObjectCollection

            ''' <summary>
            ''' Only stores the collection; nothing is enumerated here.
            ''' </summary>
            Public Sub New(ByVal colInstances As ManagementObjectCollection)
                m_collection = colInstances
            End Sub

#Region "ICollection members"

            Public ReadOnly Property Count() As Integer Implements ICollection.Count
                Get
                    ' Forwards to the inner collection's Count.
                    Return m_collection.Count
                End Get
            End Property

            Public ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
                Get
                    Return m_collection.IsSynchronized
                End Get
            End Property

            Public ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
                Get
                    ' Returns this wrapper rather than the inner collection's SyncRoot, so locks
                    ' on it do not coordinate with code locking the inner collection.
                    Return Me
                End Get
            End Property

            Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements ICollection.CopyTo
                ' Copies the raw objects first, then replaces them with wrappers in place.
                m_collection.CopyTo(array, index)
                Dim i As Integer = 0
                Do While (i < array.Length)
                    ' The loop walks the whole array from 0, not just from index, so every element
                    ' must be a ManagementObject of this class when it runs or the Process
                    ' constructor throws.
                    array.SetValue(New Process(CType(array.GetValue(i), ManagementObject)), i)
                    i = (i + 1)
                Loop
            End Sub

#End Region

#Region "IEnumerable members"

            Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
                ' Each call returns a fresh enumerator over a fresh inner enumerator.
                Return New ProcessEnumerator(m_collection.GetEnumerator())
            End Function

#End Region

            Public Class ProcessEnumerator
                Implements IEnumerator

                ''' <summary>
                ''' Inner enumerator whose MoveNext and Reset calls are forwarded unchanged.
                ''' </summary>
                Private m_enumerator As ManagementObjectCollection.ManagementObjectEnumerator

                Public Sub New(ByVal mEnumerator As ManagementObjectCollection.ManagementObjectEnumerator)
                    m_enumerator = mEnumerator
                End Sub

#Region "IEnumerator members"

                Public ReadOnly Property Current() As Object Implements IEnumerator.Current
                    Get
                        ' Builds a new wrapper on every read, so two reads of Current at one
                        ' position give different Process objects over the same ManagementObject.
                        Return New Process(CType(m_enumerator.Current, ManagementObject))
                    End Get
                End Property

                Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                    ' Forwards; Current is valid only after this returns True.
                    Return m_enumerator.MoveNext()
                End Function

                Public Sub Reset() Implements IEnumerator.Reset
                    ' Forwards to the inner enumerator's Reset.
                    m_enumerator.Reset()
                End Sub

#End Region

            End Class

        End Class

        'TypeConverter to handle null values for U/SInt16 and DateTime
        Public Class WMIValueTypeConverter
            Inherits TypeConverter

            ''' <summary>
            ''' Converter for the property's own type; every override except ConvertTo forwards to
            ''' it unchanged.
            ''' </summary>
            Private baseConverter As TypeConverter

            Public Sub New(ByVal type As Type)
                ' TypeDescriptor passes the declared property type, such as UInteger, ULong, Date
                ' or the enum, so the default converter for that type does the real work.
                baseConverter = TypeDescriptor.GetConverter(type)
            End Sub

            Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
                ' Forwards unchanged, like each override down to GetStandardValuesSupported.
                Return baseConverter.CanConvertFrom(context, sourceType)
            End Function

            Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
                Return baseConverter.CanConvertTo(context, destinationType)
            End Function

            Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
                ' Conversion from text is handled by the base converter, so typed input is parsed
                ' as for the plain type.
                Return baseConverter.ConvertFrom(context, culture, value)
            End Function

            Public Overrides Function CreateInstance(ByVal context As ITypeDescriptorContext, ByVal dictionary As IDictionary) As Object
                Return baseConverter.CreateInstance(context, dictionary)
            End Function

            Public Overrides Function GetCreateInstanceSupported(ByVal context As ITypeDescriptorContext) As Boolean
                Return baseConverter.GetCreateInstanceSupported(context)
            End Function

            Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributeVar() As Attribute) As PropertyDescriptorCollection
                Return baseConverter.GetProperties(context, value, attributeVar)
            End Function

            Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
                Return baseConverter.GetPropertiesSupported(context)
            End Function

            Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
                Return baseConverter.GetStandardValues(context)
            End Function

            Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
                Return baseConverter.GetStandardValuesExclusive(context)
            End Function

            Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
                Return baseConverter.GetStandardValuesSupported(context)
            End Function

            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If (context IsNot Nothing) Then
                    ' ShouldSerializeValue calls the matching private ShouldSerialize method. When
                    ' it returns False the value is missing, and the fixed string CachedString79
                    ' is returned whatever destinationType was asked for.
                    If (context.PropertyDescriptor.ShouldSerializeValue(context.Instance) = False) Then
                        Return StringTable.CachedString79()
                    End If
                End If

                ' With no context, or for a present value, the normal conversion of the typed
                ' value is used.
                Return baseConverter.ConvertTo(context, culture, value, destinationType)
            End Function

        End Class

        ''' <summary>
        ''' ExpandableObjectConverter lets a property grid expand SystemProperties into these
        ''' members.
        ''' </summary>
        <TypeConverter(GetType(ExpandableObjectConverter))> _
        Public Class ManagementSystemProperties

            ''' <summary>
            ''' Same object as ppc_privateLateBound in the owning Process, so values stay in step
            ''' with it.
            ''' </summary>
            Private _PS As ManagementBaseObject

            Public Sub New(ByVal ManagedObject As ManagementBaseObject)
                _PS = ManagedObject
            End Sub

            <Browsable(True)> _
            Public ReadOnly Property Genus() As Integer
                Get
                    ' CInt of a missing value gives 0 in Visual Basic, so a missing genus reads as
                    ' 0.
                    Return CInt(_PS(StringTable.CachedString627()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property ClassName() As String
                Get
                    ' Same key, CachedString484, that Process.ClassName and CheckIfProperClass
                    ' read.
                    Return CStr(_PS(StringTable.CachedString484()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property SuperClassName() As String
                Get
                    Return CStr(_PS(StringTable.CachedString628()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property DynastyName() As String
                Get
                    Return CStr(_PS(StringTable.CachedString629()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property RelativePath() As String
                Get
                    Return CStr(_PS(StringTable.CachedString630()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property PropertyCount() As Integer
                Get
                    Return CInt(_PS(StringTable.CachedString631()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property Derivation() As String()
                Get
                    ' Same key, CachedString530, that the derivation loop in CheckIfProperClass
                    ' reads; a missing value gives Nothing.
                    Return CType(_PS(StringTable.CachedString530()), String())
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property ServerName() As String
                Get
                    Return CStr(_PS(StringTable.CachedString632()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property NamespaceName() As String
                Get
                    Return CStr(_PS(StringTable.CachedString633()))
                End Get
            End Property

            <Browsable(True)> _
            Public ReadOnly Property ObjectPath() As String
                Get
                    ' Returns the raw text of the path system property; Nothing when missing.
                    Return CStr(_PS(StringTable.CachedString634()))
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Integer values that the ExecutionState getter casts to; 0 is also what a missing value
        ''' becomes.
        ''' </summary>
        Public Enum ExecutionStateValues As Integer
            Unknown = 0
            Other = 1
            Ready = 2
            Running = 3
            Blocked = 4
            Suspended_Blocked = 5
            Suspended_Ready = 6
            Terminated = 7
            Stopped = 8
            Growing = 9
        End Enum

    End Class

End Namespace
