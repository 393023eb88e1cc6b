Imports System.IO
Imports System.Net
Imports System.Reflection
Imports App.Strings
Imports TestData
Imports Valvatec.SmartanalysisD.UploadClient
Imports Valvatec.SmartClient.ConnectionMonitor
Imports Xunit
Imports LibraryResources = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources
Imports ProgramSettings = Valvatec.SmartanalysisD.UploadClient.My.MySettings

''' <summary>
''' The settings window, opened from the main window after logging in again, the proxy login that a
''' 407 answer asks for, and the trace file.
''' </summary>
<Collection("StandIn")>
Public Class SettingsJobTests
    ''' <summary>
    ''' The same StandInFixture instance is handed to every test of the "StandIn" collection, so a
    ''' test that stops it must start it again before it ends.
    ''' </summary>
    Private ReadOnly StandIn As StandInFixture

    ''' <summary>
    ''' xUnit passes the collection's fixture in through this constructor.
    ''' </summary>
    Public Sub New(standIn As StandInFixture)
        Me.StandIn = standIn
    End Sub

    <Fact>
    Public Sub SettingsChangeTheLocationAndTheDownloadsOfTheMainWindow()
        ' Each of these starts at the opposite of what the test expects, so an inspect step that
        ' never runs makes the asserts fail.
        Dim choosing As Boolean = False
        Dim selected As String = Nothing
        Dim location As String = Nothing
        Dim openFileShown As Boolean = True
        Dim selectShiftsShown As Boolean = True
        Dim vuReading As Boolean = True
        ' The job runs on the first turn only: it clears three checkboxes, picks a location
        ' through the button and returns True, which accepts the settings.
        RunThroughSettings(Function(settings, turn)
                               settings.uiChkEnableOpenFile.Checked = False
                               settings.uiChkAllowSelectShifts.Checked = False
                               settings.uiChkDoVUDownloads.Checked = False
                               ' From here on the second driver takes over any
                               ' ChooseLocationDialog; before this, the one shown at login falls
                               ' through to RunToMainWindow, which simply presses OK.
                               choosing = True
                               settings.uiBtnSelectLocation.PerformClick()
                               selected = settings.uiLblSelectedLocation.Text
                               Return True
                           End Function,
                           Function(window)
                               ' Returning False hands every other window on to RunThroughSettings
                               ' and then to the defaults of RunToMainWindow.
                               If TypeOf window IsNot ChooseLocationDialog OrElse Not choosing Then Return False
                               DirectCast(window, ChooseLocationDialog).LocationComboBox.SelectedIndex = 1
                               DirectCast(window, ChooseLocationDialog).OkButton.PerformClick()
                               Return True
                           End Function,
                           Sub(main)
                               ' Read on the main window's second turn, after Accept has closed
                               ' the settings, so these show what the accepted settings changed.
                               location = main.uiLblLocationName.Text
                               openFileShown = main.uiBtnOpenFile.Visible
                               selectShiftsShown = main._uiBtnSelectShifts.Visible
                               vuReading = UploadClientApp.Controller.GetVehicleUnitReaderDevice().Started
                           End Sub)
        Assert.Equal("South depot", selected)
        Assert.Equal("South depot", location)
        Assert.False(openFileShown)
        Assert.False(selectShiftsShown)
        Assert.False(vuReading)
        ' The saved id has to match the entry picked at index 1, here 11, and the two cleared
        ' boxes have to be saved as False.
        Assert.Equal(11, ProgramSettings.Default.selectedLocationId)
        Assert.False(ProgramSettings.Default.allowOpenDigitalFiles)
        Assert.False(ProgramSettings.Default.doVUDownloads)
    End Sub

    <Fact>
    Public Sub ConnectionTestReportsSuccessThenTheFailureAndDiagnosticsLeaveTheLogin()
        Dim failureText As String = Nothing
        Dim diagnosticsAtLogin As Boolean? = Nothing
        ' Assigned only when the run returns; the asserts below never run if it throws.
        Dim messages As List(Of String)
        ' Set just after the stop, so the Finally starts the service again only when it was really
        ' stopped.
        Dim stopped As Boolean = False
        Try
            ' The first test runs while the service is up and shows a message box, which
            ' ProgramRun collects; the second runs after the stop, and its failure window goes to
            ' the second driver.
            messages = RunThroughSettings(Function(settings, turn)
                                              settings.uiTabContent.SelectedTab = settings.uiTabPageConnection
                                              settings.uiBtnConnectionTest.PerformClick()
                                              StandIn.Stop()
                                              stopped = True
                                              settings.uiBtnConnectionTest.PerformClick()
                                              settings.uiChkShowConnectionDiagnostics.Checked = False
                                              Return True
                                          End Function,
                                          Function(window)
                                              ' The failure window is read and closed here,
                                              ' because RunToMainWindow would only set a
                                              ' DialogResult on it.
                                              If TypeOf window Is TestMessageBoxForm Then
                                                  failureText = DirectCast(window, TestMessageBoxForm).MessageTextBox.Text
                                                  window.Close()
                                              ElseIf TypeOf window Is frmSplashLogin AndAlso failureText IsNot Nothing AndAlso diagnosticsAtLogin Is Nothing Then
                                                  diagnosticsAtLogin = DirectCast(window, frmSplashLogin).ShowDiagnosticsCheckBox.Visible
                                                  window.Close()
                                              Else
                                                  Return False
                                              End If
                                              Return True
                                          End Function,
                                          Sub(main)
                                              ' Once more to the login window, which now hides the diagnostics box.
                                              main._uiBtnAppSettings.PerformClick()
                                          End Sub)
        Finally
            ' The service is started again even when the run throws, so the later tests of the
            ' collection still find it.
            If stopped Then StandIn.Start()
        End Try
        ' The success text can only come from the list that ProgramRun.Run builds from the message
        ' boxes shown.
        Assert.Contains(LibraryResources.MSG_CONNECT_SUCCESS, messages)
        Assert.False(String.IsNullOrEmpty(failureText))
        Assert.False(diagnosticsAtLogin)
        Assert.False(ProgramSettings.Default.allowShowConnectionMessages)
    End Sub

    <Fact>
    Public Sub MenuShowsAboutAndFindsTheUpdateThatTheServiceOffers()
        ' The service offers an update through the file it finds at this path.
        Dim update As String = Path.Combine(StandIn.RecordsFolder, "Updates", StringTable.CachedString413() & ".xml")
        Dim aboutShown As Boolean = False
        Dim popupShown As Boolean = False
        Try
            RunThroughSettings(Function(settings, turn)
                                   ' Turn 1 does all the clicks and returns False, so the settings
                                   ' stay open; on each later turn the timer offers them again,
                                   ' and they are accepted only once the popup has been seen.
                                   If turn > 1 Then Return popupShown
                                   Dim help As ToolStripMenuItem = DirectCast(settings.uiMainMenu.Items(1), ToolStripMenuItem)
                                   help.DropDownItems(0).PerformClick()
                                   Directory.CreateDirectory(Path.GetDirectoryName(update))
                                   ' The RemindInDays of 3 is what should move updateDate to today
                                   ' plus 3 days.
                                   File.WriteAllText(update, "<UpdateInfos><UpdateVersion>99.0.0</UpdateVersion><URL></URL><RemindInDays>3</RemindInDays></UpdateInfos>")
                                   help.DropDownItems(1).PerformClick()
                                   Return False
                               End Function,
                               Function(window)
                                   If TypeOf window Is frmAbout Then
                                       aboutShown = True
                                       DirectCast(window, frmAbout).OkButton.PerformClick()
                                   ElseIf window.GetType().Name = "UpdatePopup" Then
                                       popupShown = True
                                       window.Close()
                                   Else
                                       Return False
                                   End If
                                   Return True
                               End Function)
        Finally
            ' Deleted even on failure, so no later test is offered this update.
            File.Delete(update)
        End Try
        Assert.True(aboutShown)
        Assert.True(popupShown)
        ' Today plus the RemindInDays of 3 from the file written above.
        Assert.Equal(Date.Today.AddDays(3), ProgramSettings.Default.updateDate)
    End Sub

    <Fact>
    Public Sub ProxyLoginIsAskedForOn407AndThenCarried()
        Dim login As String = Path.Combine(StandIn.RecordsFolder, "ProxyLogin.txt")
        Dim prompts As Integer = 0
        Dim status As String = Nothing
        ' DefaultWebProxy is process-wide, so the original value is kept and put back in the
        ' Finally.
        Dim systemProxy As IWebProxy = WebRequest.DefaultWebProxy
        ' The credentials window takes its icon from the entry assembly, which the test host lacks. The
        ' program's exe run here gives it one, and ends at once while a run holds its single-instance lock.
        RunToMainWindow(Function(window) TypeOf window Is DownloadForm AndAlso CloseWindow(window))
        AppDomain.CurrentDomain.ExecuteAssembly(GetType(UploadClientApp).Assembly.Location)
        ' The framework never sends a request for this machine through a proxy, so the test names one
        ' for the probe: the stand-in itself, which asks for the login of ProxyLogin.txt.
        WebRequest.DefaultWebProxy = New ProbeProxy(New Uri(StandIn.PingUrl))
        ' The same user and password the driver types below, in user:password form.
        File.WriteAllText(login, "proxyuser:proxypass")
        Try
            RunToMainWindow(Function(window)
                                ' Every prompt is answered the same way, so retries of the probe
                                ' only raise the count.
                                If TypeOf window Is GetNetworkCredentialsForm Then
                                    prompts += 1
                                    window.Controls.Find("txtUser", True)(0).Text = "proxyuser"
                                    window.Controls.Find("txtPassword", True)(0).Text = "proxypass"
                                    DirectCast(window.Controls.Find("cmdOk", True)(0), Button).PerformClick()
                                ElseIf TypeOf window Is DownloadForm Then
                                    ' Until the status reads online, True is returned without
                                    ' closing, so the next tick offers the main window again.
                                    status = DirectCast(window, DownloadForm).uiStbStatus.Panels(0).Text
                                    If status <> LibraryResources.WORD_ONLINE Then Return True
                                    window.Close()
                                Else
                                    Return False
                                End If
                                Return True
                            End Function)
        Finally
            File.Delete(login)
            ' Put back before other tests run, since every request of the process would otherwise
            ' go to ProbeProxy.
            WebRequest.DefaultWebProxy = systemProxy
        End Try
        ' More than one prompt is allowed, but at most 4.
        Assert.InRange(prompts, 1, 4)
        Assert.Equal(LibraryResources.WORD_ONLINE, status)
    End Sub

    <Fact>
    Public Sub TraceFileKeepsTheLastRunAndAddsThisOne()
        ' The trace file sits in the base directory under a name taken from StringTable.
        Dim traceFile As String = AppDomain.CurrentDomain.BaseDirectory & StringTable.CachedString475()
        ' Twenty equal lines ending in a newline, so this run's first entry has to start on a
        ' fresh line right after them.
        Dim lastRun As String = String.Join(Environment.NewLine, Enumerable.Repeat("[an entry of the last run, longer than this run's first ones] - 1/1/2026 00:00:00", 20)) & Environment.NewLine
        File.WriteAllText(traceFile, lastRun)
        ' Run resets the settings and then sets "demo", so this handler turns tracing on after the
        ' reset and before Sub Main starts; a value set before Run would be wiped.
        Dim tracing As ComponentModel.PropertyChangedEventHandler = Sub(sender, e)
                                                                         If e.PropertyName = "demo" Then ProgramSettings.Default("useTracing") = True
                                                                     End Sub
        AddHandler ProgramSettings.Default.PropertyChanged, tracing
        Try
            RunToMainWindow(Function(window) TypeOf window Is DownloadForm AndAlso CloseWindow(window))
        Finally
            RemoveHandler ProgramSettings.Default.PropertyChanged, tracing
            ' The listener is removed and disposed so the trace file is not written to by later
            ' tests.
            Trace.Listeners.Remove(UploadClientApp.TraceListener)
            UploadClientApp.TraceListener?.Dispose()
        End Try
        ' The last run's text must be kept as it was, with this run's first entry added right
        ' after it.
        Assert.StartsWith(lastRun & "[SC Start] - ", File.ReadAllText(traceFile))
    End Sub

    <Fact>
    Public Sub SavedUserSettingsAreReadBack()
        ' Save writes the user settings and Reload reads them back, so the asserts check the
        ' stored values and not just the values held in memory.
        ProgramSettings.Default.Reset()
        ProgramSettings.Default.selectedLocationId = 11
        ProgramSettings.Default.allowShowConnectionMessages = False
        ProgramSettings.Default.Save()
        ProgramSettings.Default.Reload()
        Assert.Equal(11, ProgramSettings.Default.selectedLocationId)
        Assert.False(ProgramSettings.Default.allowShowConnectionMessages)
        ' Reset again so later tests start from the defaults.
        ProgramSettings.Default.Reset()
    End Sub

    ''' <summary>
    ''' Logs in, takes North depot and closes the messages; every window the program shows is first
    ''' offered to the job's driver (True when it handled it), and the close prompt is answered Yes.
    ''' </summary>
    Private Shared Function RunToMainWindow(drive As Func(Of Form, Boolean)) As List(Of String)
        ' The driver sees each window first; only what it leaves unhandled goes to the defaults
        ' below.
        Return ProgramRun.Run(Sub(window)
                                  If drive(window) Then Return
                                  If TypeOf window Is frmSplashLogin Then
                                      Dim login As frmSplashLogin = DirectCast(window, frmSplashLogin)
                                      login.UsernameBox.Text = "operator"
                                      login.PasswordBox.Text = "secret"
                                      login.LoginButton.PerformClick()
                                  ElseIf TypeOf window Is ChooseLocationDialog Then
                                      DirectCast(window, ChooseLocationDialog).OkButton.PerformClick()
                                  ElseIf TypeOf window Is MessagesForm Then
                                      window.Close()
                                  ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                      ' Every message box that nothing else handled is answered
                                      ' Yes, the close prompt included.
                                      window.DialogResult = DialogResult.Yes
                                  End If
                              End Sub)
    End Function

    ''' <summary>
    ''' From the main window opens the settings (logging in again) and hands them to the job, with the
    ''' count of its turns, until it is done (True); then the settings are closed, the main window goes to inspect (it may open the
    ''' settings again) and is closed on the next turn.
    ''' </summary>
    Private Shared Function RunThroughSettings(job As Func(Of SettingsForm, Integer, Boolean), other As Func(Of Form, Boolean), Optional inspect As Action(Of DownloadForm) = Nothing) As List(Of String)
        ' mainTurn counts how often the main window is offered and turn how often the modal
        ' settings are; both live in this closure for one run.
        Dim mainTurn As Integer = 0
        Dim turn As Integer = 0
        Return RunToMainWindow(Function(window)
                                   ' The caller's driver comes before anything else, so it can
                                   ' take over dialogs that the default steps would otherwise
                                   ' answer.
                                   If other(window) Then Return True
                                   If TypeOf window Is DownloadForm Then
                                       mainTurn += 1
                                       ' Turn 1 opens the settings, turn 2 inspects if asked, and
                                       ' any later turn closes the main window, which ends the run
                                       ' through the close prompt.
                                       If mainTurn = 1 Then
                                           DirectCast(window, DownloadForm)._uiBtnAppSettings.PerformClick()
                                       ElseIf mainTurn = 2 AndAlso inspect IsNot Nothing Then
                                           inspect(DirectCast(window, DownloadForm))
                                       Else
                                           window.Close()
                                       End If
                                       Return True
                                   ElseIf TypeOf window Is SettingsForm AndAlso window.Modal Then
                                       ' Under Xvfb no window manager activates the dialog, so it is done here.
                                       turn += 1
                                       ' Activation is forced only once, when the settings are
                                       ' first offered.
                                       If turn = 1 Then window.GetType().GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, {EventArgs.Empty})
                                       ' The job returns True when it is done; otherwise the
                                       ' settings stay open and are offered again on the next
                                       ' tick.
                                       If job(DirectCast(window, SettingsForm), turn) Then DirectCast(window, SettingsForm)._uiAcceptButton.PerformClick()
                                       Return True
                                   End If
                                   ' False passes the login, location, messages and message boxes
                                   ' on to RunToMainWindow's defaults.
                                   Return False
                               End Function)
    End Function

    ''' <summary>
    ''' Returns True so it can end an AndAlso inside a driver that must report the window as
    ''' handled.
    ''' </summary>
    Private Shared Function CloseWindow(window As Form) As Boolean
        window.Close()
        Return True
    End Function

    ''' <summary>A proxy on the probe's own host and port, for the probe alone.</summary>
    Private Class ProbeProxy
        Implements IWebProxy

        ''' <summary>
        ''' The exact Uri the probe asks for; every other request goes direct.
        ''' </summary>
        Private ReadOnly Probe As Uri

        Public Sub New(probe As Uri)
            Me.Probe = probe
        End Sub

        ''' <summary>
        ''' A plain auto-property: it holds whatever credentials are assigned to it and starts as
        ''' Nothing.
        ''' </summary>
        Public Property Credentials As ICredentials Implements IWebProxy.Credentials

        Public Function GetProxy(destination As Uri) As Uri Implements IWebProxy.GetProxy
            ' Every destination is sent to the root of the probe's own host and port.
            Return New Uri(Probe, "/")
        End Function

        ''' <summary>
        ''' Only a Uri equal to Probe is not bypassed, so only the probe itself goes through the
        ''' proxy.
        ''' </summary>
        Public Function IsBypassed(host As Uri) As Boolean Implements IWebProxy.IsBypassed
            Return host <> Probe
        End Function
    End Class
End Class
