' A Windows Forms control that lists a driver card's tachograph records in a checkable grid. The
' user ticks which shifts to take and marks the driver as agency or employed. Setting
' DriverCardInfo filters the card's records to those from the driver's latest chart date up to now
' and binds them. The Load handler then sets up the journey-type drop-down, copies the agency flag
' and header text, and pre-checks rows whose records are already marked selected. Each check
' change updates the count label and raises RowSelectionChanged. GetSelectedRecords writes the
' grid's check marks back into each record before asking the filtered collection for the selected
' ones.
#Region "Imports References"

Imports Janus.Windows.GridEX.EditControls
Imports Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly
Imports Valvatec.SmartanalysisD.UploadClient.Library
Imports Janus.Windows.GridEX
Imports Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly
Imports System.ComponentModel

#End Region

Public Class SelectShiftsControl

#Region "Constructors"
    ''' <summary>
    ''' Default Constructor for the Control
    ''' </summary>
    Public Sub New()
        ' This call is required by designer.
        InitializeComponent()

    End Sub


#End Region

#Region "Events"

    ''' <summary>
    ''' RowSelectionChanged is raised from _FillLabel with this control as sender, so it fires after
    ''' the count label is updated: once when card data is bound on load, and on each row check
    ''' change.
    ''' </summary>
    Friend Delegate Sub RowSelectionHandler(ByVal sender As Object)

    Friend Event RowSelectionChanged As RowSelectionHandler


#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Set while the radio buttons are written from the card info, so their CheckedChanged handlers
    ''' do not write the same value straight back to DriverCardInfo.
    ''' </summary>
    Private mblnInitializing As Boolean = False
    Private mDriverCardDownloadInfo As DriverCardDownloadInfo

    ''' <summary>
    ''' Stored and returned by LastLoadedDate; nothing in this control reads it.
    ''' </summary>
    Private mLastLoadedDate As Date = Date.MinValue
#End Region

#Region "Private Methods"
    Private Sub _FillJourneyTypeList()
        ' Grid columns are touched only on the UI thread; from another thread the method is
        ' marshalled through Invoke and runs again there.
        If (Me.InvokeRequired = False) Then
            Dim JourneyColumn As GridEXColumn = TachoRecordsGrid.RootTable.Columns(TachoRecord.GetJourneyTypeProperty.Name)
            JourneyColumn.HasValueList = True
            JourneyColumn.ValueList.PopulateValueList(Utilities.GetJourneyTypeValueList(), "Value", "Description")
            JourneyColumn.EditType = EditType.DropDownList
            ' The value list maps stored journey-type values to descriptions, and DataBaseValue
            ' makes sorting and filtering compare the stored value rather than the shown
            ' description.
            JourneyColumn.CompareTarget = ColumnCompareTarget.DataBaseValue

        Else
            Me.Invoke(New MethodInvoker(AddressOf _FillJourneyTypeList))
        End If

    End Sub
    Private Sub _BindDriverCardDependenctControls()

        If (Not Me.DriverCardInfo Is Nothing) Then

            mblnInitializing = True

            uiRadAgencyDriver.Checked = Me.DriverCardInfo.IsAgencyDriver
            uiRadEmployedDriver.Checked = Not Me.DriverCardInfo.IsAgencyDriver
            uiHeaderGroup1.ValuesPrimary.Heading = String.Format(MultiLanguage.uiHeaderGroup1_ValuesPrimary_Heading, Me.DriverCardInfo.CardHolderSurname, Me.DriverCardInfo.CardHolderFirstNames, Me.DriverCardInfo.CardNumber)
            mblnInitializing = False

            'Check the rows whose records are marked as selected
            For Each gridRow In TachoRecordsGrid.GetRows()
                If (TryCast(gridRow.DataRow, TachoRecord).IsSelected) Then
                    gridRow.IsChecked = True
                End If
            Next
            ' Besides updating the count, _FillLabel raises RowSelectionChanged, so listeners
            ' learn the initial selection.
            _FillLabel()
        End If

    End Sub

    Private Sub SelectShiftsControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtsource As New BindingSource(Utilities.GetJourneyTypeValueList(), Nothing)

        _FillJourneyTypeList()
        _BindDriverCardDependenctControls()

    End Sub

    ''' <summary>
    ''' Runs for each row as the grid loads it. A record whose registration contains the
    ''' no-registration marker is deselected and shows the no-data text. A new vehicle gets image 0
    ''' in its registration id cell as a marker.
    ''' </summary>
    Private Sub uiGridSelectShifts_LoadingRow(ByVal sender As System.Object, ByVal e As Janus.Windows.GridEX.RowLoadEventArgs) Handles TachoRecordsGrid.LoadingRow

        If (e.Row.DataRow.GetType.IsEquivalentTo(GetType(TachoRecord))) Then

            Dim Record As TachoRecord = TryCast(e.Row.DataRow, TachoRecord)
            If (Record.Registration.Contains(Valvatec.Smartanalysis.Dtco.BusinessObjects.Constants.STR_NO_REG)) Then
                Record.IsSelected = False
                e.Row.Cells(TachoRecord.GetRegistrationProperty.Name).Text = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.STR_NO_DATA
            End If

            Dim myStyle = Me.TachoRecordsGrid.FormatStyles(TachoRecord.GetRegistrationProperty.Name)
            If (Record.IsNewVehicle) Then 'Add a new marker 
                e.Row.Cells(TachoRecord.GetcdRegistrationIdProperty.Name).ImageIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the radio that becomes checked writes back; the other one's handler sees Checked False
    ''' and does nothing. IsAgencyDriver is assigned only when it differs.
    ''' </summary>
    Private Sub uiRadEmployedDriver_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiRadEmployedDriver.CheckedChanged
        If (mblnInitializing = False) Then
            If (Not Me.DriverCardInfo Is Nothing) Then
                If (uiRadEmployedDriver.Checked) Then
                    If (Me.DriverCardInfo.IsAgencyDriver) Then
                        Me.DriverCardInfo.IsAgencyDriver = False
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub uiRadAgencyDriver_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiRadAgencyDriver.CheckedChanged
        If (mblnInitializing = False) Then
            If (Not Me.DriverCardInfo Is Nothing) Then
                If (uiRadAgencyDriver.Checked) Then
                    If (Not Me.DriverCardInfo.IsAgencyDriver) Then
                        Me.DriverCardInfo.IsAgencyDriver = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub uiGridSelectShifts_RowCheckStateChanged(ByVal sender As Object, ByVal e As Janus.Windows.GridEX.RowCheckStateChangeEventArgs) Handles TachoRecordsGrid.RowCheckStateChanged
        ' Redraws the grid for the new check state before the label count is recomputed.
        Me.TachoRecordsGrid.Refresh()

        _FillLabel()

    End Sub

    Private Sub _FillLabel()
        If (Me.InvokeRequired = False) Then
            uiHeaderGroup3.ValuesPrimary.Description = String.Format(Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.LBL_NUMBER_OF_SELECTED_SHIFTS, _NumberOfSelectedShifts())
            RaiseEvent RowSelectionChanged(Me)
        Else
            Me.Invoke(New MethodInvoker(AddressOf _FillLabel))
        End If

    End Sub
#End Region

#Region "Public Properties"
    Public Property DriverCardInfo() As Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly.DriverCardDownloadInfo
        Get
            Return mDriverCardDownloadInfo
        End Get
        Set(ByVal value As Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly.DriverCardDownloadInfo)
            ' Nothing is ignored: the previous card info and binding stay in place.
            If (Not value Is Nothing) Then
                mDriverCardDownloadInfo = value
                _RefreshTachoRecordsDataSource()
            End If
        End Set
    End Property

    Public Property LastLoadedDate() As Date
        Get
            Return mLastLoadedDate
        End Get
        Set(ByVal value As Date)
            mLastLoadedDate = value
        End Set
    End Property
    ''' <summary>
    ''' In this code it always returns False.
    ''' </summary>
    Public ReadOnly Property IsSelectionLocked As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Return the Number of checked shifts
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CountCheckedRows As Integer
        Get
            Return (From shift In TachoRecordsGrid.GetRows() Where shift.IsChecked Select shift).Count()
        End Get
    End Property

    ''' <summary>
    ''' Return True if the checked shifts all have the same journey type
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasSingleJourneyType As Boolean
        Get
            ' No checked rows give zero distinct types and so False. For example, three checked
            ' rows with journey types A, A and B give two distinct types, also False.
            Return (From shift In TachoRecordsGrid.GetRows() Where shift.IsChecked).AsEnumerable().Select(Function(shift) CType(shift.DataRow, TachoRecord).JourneyType).Distinct().Count() = 1
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Syncs IsSelected on every bound record with its row's check mark, so unchecked rows are
    ''' cleared as well. It then returns the filtered collection's selected records. DriverCardInfo
    ''' must be set before this is called.
    ''' </summary>
    Public Function GetSelectedRecords() As TachoRecords

        For Each gridRow In TachoRecordsGrid.GetRows()
            Dim record As TachoRecord = gridRow.DataRow
            If (gridRow.IsChecked AndAlso record IsNot Nothing) Then
                record.IsSelected = True
            ElseIf record IsNot Nothing Then
                record.IsSelected = False
            End If
        Next
        Return Me.DriverCardInfo.FilteredTachoRecords.GetSelectedTachoRecords

    End Function

#End Region

#Region "Private Methods"
    Private Sub _RefreshTachoRecordsDataSource()
        If (Me.InvokeRequired = False) Then
            ' If the card has no records, the previous binding is left unchanged.
            If (mDriverCardDownloadInfo.TachoRecords IsNot Nothing) Then
                ' The binding source is detached before FilteredTachoRecords is replaced and
                ' reattached afterwards.
                Me.uiBindingSourceTachoRecords.DataSource = Nothing

                ' The range starts at the date part of the latest chart date, so a chart time of
                ' 14:30 becomes 00:00 of that day. It ends at the current UTC time.
                mDriverCardDownloadInfo.FilteredTachoRecords = mDriverCardDownloadInfo.TachoRecords.GetTachoRecordsBetweenDates(mDriverCardDownloadInfo.DriverLatestDigitalChartDate.Date, Date.UtcNow)
                Me.uiBindingSourceTachoRecords.DataSource = mDriverCardDownloadInfo.FilteredTachoRecords

            End If
        Else
            Me.Invoke(New MethodInvoker(AddressOf _RefreshTachoRecordsDataSource))
        End If
    End Sub

    Private Function _NumberOfSelectedShifts() As Integer

        ' Counts rows whose CheckState is Checked. CountCheckedRows counts them through IsChecked
        ' instead.
        Return (From shift In TachoRecordsGrid.GetRows() Where shift.CheckState = RowCheckState.Checked).Count()

    End Function

#End Region


End Class
