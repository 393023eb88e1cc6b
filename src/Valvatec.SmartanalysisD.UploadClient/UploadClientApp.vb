' Starts a single-instance Windows Forms upload client. A named mutex stops a second copy, and
' optional file tracing is switched on. The main controller is then created and its form handle
' forced. A placeholder in the database connection string is rewritten and saved, and the form's
' message loop runs. The shared fields hold the controller, mutex and trace listener for the whole
' run. On every path the controller is disposed when Main ends.
Imports System
Imports System.IO
Imports System.Threading
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports System.Configuration
Imports System.Reflection
Imports Controllers
Imports App.Strings
Imports Valvatec.SmartanalysisD.UploadClient.Util
Imports Valvatec.SmartanalysisD.UploadClient.Library.Security


Friend Class UploadClientApp : Implements IDisposable
    Private Shared appInst As UploadClientApp
    Private Shared sController As MainController
    Private Shared siMutex As System.Threading.Mutex
    Private mMainForm As SettingsForm
    Private Shared sTraceListener As TextWriterTraceListener
    Public Shared ReadOnly Property AppInstance() As UploadClientApp
        Get
            Return appInst
        End Get
    End Property

    Public Shared ReadOnly Property Controller() As MainController
        Get
            Return sController
        End Get
    End Property

    Public Shared Property TraceListener() As TextWriterTraceListener
        Get
            Return sTraceListener
        End Get
        Set(ByVal value As TextWriterTraceListener)

            sTraceListener = value
        End Set
    End Property

    Public Shared ReadOnly Property Caption() As String
        Get
            Return StringTable.CachedString472()
        End Get
    End Property

#Region " message handling for 'single instance app' "

    ''' <summary>
    ''' The mutex stays referenced in a shared field, so this process keeps ownership for as long as
    ''' it runs.
    ''' </summary>
    Private Shared Function PrevInstance() As Boolean
        siMutex = New Threading.Mutex(False, StringTable.CachedString473())
        ' A zero timeout returns at once; False means another process already holds the mutex, so
        ' this call reports a previous instance.
        Return siMutex.WaitOne(0, False) = False
    End Function

#End Region



    Public Shared ReadOnly Property Copyright As String
        Get
            Dim attributes As Object() = Assembly.GetExecutingAssembly().GetCustomAttributes(GetType(AssemblyCopyrightAttribute), False)
            Dim copyrightAttribute As AssemblyCopyrightAttribute = DirectCast(attributes(0), AssemblyCopyrightAttribute)

            Return copyrightAttribute.Copyright
        End Get
    End Property

    <STAThread>
    Shared Sub Main()
        Application.EnableVisualStyles()
        ' The service calls wait on this thread: Mono's web requests must not hand their replies back to it.
        WindowsFormsSynchronizationContext.AutoInstall = False

        If PrevInstance() Then
            Exit Sub
        End If

        If My.Settings.useTracing Then
            ' Trace
            TraceListener = New System.Diagnostics.TextWriterTraceListener(New System.IO.FileStream(String.Format("{0}{1}", System.AppDomain.CurrentDomain.BaseDirectory, StringTable.CachedString475()), FileMode.Append))
            Trace.Listeners.Add(TraceListener)
            Trace.AutoFlush = True

            WriteTrace("SC Start")
            WriteTrace("------------------------------------")
        End If

        Try
            sController = New MainController()

            ' Dieser Handle ist null, bevor das Fenster erzeugt wird,
            ' was normalerweise beim Anzeigen erfolgt.
            ' Deshalb muss der Handle hier angelegt werden.
            Dim h As IntPtr = sController.GetMainForm().Handle

            Try
                ' If the instance cannot be built, the application quits before any configuration
                ' is touched.
                appInst = New UploadClientApp()
            Catch ex As Exception
                Application.Exit()
                Exit Sub
            End Try

            Try
                Dim config As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
                ' A missing "DBENA" entry leaves cs as Nothing; the next line then throws, and the
                ' catch below shows the message and ends Main.
                Dim cs As ConnectionStringSettings = config.ConnectionStrings.ConnectionStrings("DBENA")

                ' Only a string still holding the placeholder is rewritten and saved, so after the
                ' first successful save later starts skip this block.
                If cs.ConnectionString.Contains("{APPDATAROAMING}") Then
                    ' Despite the placeholder's name, the common application data folder is
                    ' substituted.
                    cs.ConnectionString = cs.ConnectionString.Replace("{APPDATAROAMING}", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
                    config.Save(ConfigurationSaveMode.Modified, True)
                    ' Refreshing the section makes later reads of the connection string see the
                    ' saved value, not the copy cached at startup.
                    ConfigurationManager.RefreshSection("connectionStrings")
                End If
            Catch ex As Exception
                MessageBox.Show(Library.Properties.Resources.ERROR_CHANGING_CONFIG, Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                sController.EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString322())
                Exit Sub
            End Try

            ' The offline flag is set only while ShowMainWindow decides; if it returns False, Main
            ' ends without a message loop.
            sController.SetOfflineFlag(True)
            If sController.ShowMainWindow() Then
                sController.SetOfflineFlag(False)
                Application.Run(sController.GetMainForm())
            End If
            sController.SetOfflineFlag(False)
        Catch te As ThreadAbortException
            ' An aborted thread ends startup with no message box or logging.
            Exit Sub
        Catch ex As Exception
            MessageBox.Show(Library.Properties.Resources.ERROR_FAILED_TO_START, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Without a controller nobody is logged in, so the error is logged anonymously.
            If sController Is Nothing Then
                Library.UploadClientServicesManager.LogAnonymousException(ex, String.Empty, StringTable.CachedString322())
            Else
                sController.EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString322())
            End If
            Exit Sub
        Finally
            ' Runs after every exit, including the configuration failure, so the controller is
            ' released once Main ends.
            If Not sController Is Nothing Then
                sController.Dispose()
            End If
        End Try
    End Sub

    Public Shared Sub WriteTrace(ByVal message As String)
        If My.Settings.useTracing = True Then
            ' Each line puts the message first and the current time after it; the listener exists
            ' only when the tracing setting was already on in Main.
            TraceListener.WriteLine([String].Format("[{0}] - {1}", message, DateTime.Now))
            System.Diagnostics.Trace.Flush()
        End If
    End Sub

    ''' <summary>
    ''' Set once when the type is initialised, from the same table entry that Caption reads.
    ''' </summary>
    Public Shared MessageCaption As String = StringTable.CachedString472()

    Public Overridable Sub Dispose() Implements IDisposable.Dispose

    End Sub


End Class
