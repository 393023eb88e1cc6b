Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports TestData
Imports Valvatec.SmartanalysisD.UploadClient
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf
Imports Valvatec.TestData
Imports Xunit
Imports LibraryResources = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources
Imports ProgramResources = Valvatec.SmartanalysisD.UploadClient.My.Resources.Resources

''' <summary>
''' The offline upload queue and the server messages, driven through the program's windows. Each
''' driver keeps a step counter: the main window acts on the steps, the dialogs it opens move them on.
''' </summary>
<Collection("StandIn")>
Public Class OfflineAndMessagesJobTests
    Private ReadOnly StandIn As StandInFixture

    Public Sub New(standIn As StandInFixture)
        Me.StandIn = standIn
    End Sub

    <Fact>
    Public Sub UploadWaitsInTheQueueWhileOfflineAndGoesWhenTheServiceIsBack()
        ' A unique name, so the upload record of this file can be picked out by its name later.
        Dim vuFile As String = Path.Combine(Path.GetTempPath(), "offline-" & Guid.NewGuid().ToString("N") & ".ddd")
        File.WriteAllBytes(vuFile, TachoFileBuilder.VuDownload(False))
        ' Steps: 1 service stopped, 2 file opened offline, 3 file queued and window closed, 4
        ' close refused, 5 service restarted, 6 queue empty and window closed.
        Dim stepNumber As Integer = 0
        Dim queuedStatus As String = Nothing
        Dim messages As List(Of String)
        Try
            messages = ProgramRun.Run(Sub(window)
                                          ' Login and the location dialog are handled first; the
                                          ' handler goes on only for other windows.
                                          If GoToMainWindow(window) Then Return
                                          If TypeOf window Is MessagesForm Then
                                              window.Close()
                                          ElseIf window.Text = LibraryResources.TITLE_OPEN_DRIVER_CARD_DIALOG Then
                                              ' The open-file dialog: the file name box, then Open.
                                              AllControls(window).OfType(Of ComboBox)().Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = vuFile
                                              ' The file name box is the only drop-down combo box
                                              ' among all the dialog's nested controls. The accept
                                              ' button then opens the file.
                                              DirectCast(window.AcceptButton, Button).PerformClick()
                                          ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                              ' The location prompt of the opened file and the last close prompt are
                                              ' answered Yes; the close prompt while the upload waits is answered No.
                                              If stepNumber = 3 Then stepNumber = 4
                                              ' The location prompt during step 2 gets Yes. The
                                              ' close prompt raised at step 3 moves the counter to
                                              ' 4 and gets No, so the program keeps running. The
                                              ' final close prompt after step 6 gets Yes.
                                              window.DialogResult = If(stepNumber = 4, DialogResult.No, DialogResult.Yes)
                                          ElseIf TypeOf window Is DownloadForm Then
                                              Dim form As DownloadForm = DirectCast(window, DownloadForm)
                                              ' Status panel 0 shows the online or offline word.
                                              Dim online As Boolean = form.uiStbStatus.Panels(0).Text = LibraryResources.WORD_ONLINE
                                              ' QueueWhileOffline moves steps 0 to 3. At step 3
                                              ' the offline status is kept and a close is tried
                                              ' while the upload waits.
                                              If QueueWhileOffline(form, stepNumber) Then
                                                  queuedStatus = form.uiStbStatus.Panels(0).Text
                                                  form.Close()
                                              ElseIf stepNumber = 4 Then
                                                  ' After the refused close, the main window is still
                                                  ' open, and its next call restarts the service.
                                                  stepNumber = 5
                                                  StandIn.Start()
                                              ElseIf stepNumber = 5 AndAlso online AndAlso UploadClientApp.Controller.GetQueueLength() = 0 Then
                                                  ' The length comes from the queue itself: the dispatcher of an earlier run in this
                                                  ' process may send the upload, and its events reach that run's window.
                                                  stepNumber = 6
                                                  form.Close()
                                              End If
                                          End If
                                      End Sub)
        Finally
            ' Steps 1 to 4 run with the stand-in stopped.
            If stepNumber >= 1 AndAlso stepNumber <= 4 Then StandIn.Start()
            File.Delete(vuFile)
        End Try
        ' Reaching step 6 means the queue emptied after the service came back.
        Assert.Equal(6, stepNumber)
        Assert.Equal(LibraryResources.WORD_OFFLINE, queuedStatus)
        ' The close prompt while one upload waits carries the count 1. EndsWith allows for text
        ' placed before it.
        Assert.Contains(messages, Function(m) m.EndsWith(String.Format(LibraryResources.PROMPT_CLOSE_DOWNLOADER_QUEUE, 1)))
        ' The last prompt, with the queue empty, is the plain close prompt.
        Assert.Equal(LibraryResources.PROMPT_CLOSE_DOWNLOADER, messages.Last())
        ' Exactly one recorded upload names this run's file.
        Dim upload As String = Directory.GetFiles(StandIn.RecordsFolder, "upload-*.txt").Select(Function(f) File.ReadAllText(f)).Single(Function(t) t.Contains(Path.GetFileName(vuFile)))
        Assert.Contains("Operation: QueueVuUpload", upload)
        Assert.Contains("DepotId: 10", upload)
    End Sub

    <Fact>
    Public Sub FirstRunOfAFreshInstallQueuesInTheDatabaseThatLaterRunsOpen()
        Dim vuFile As String = Path.Combine(Path.GetTempPath(), "firstrun-" & Guid.NewGuid().ToString("N") & ".ddd")
        File.WriteAllBytes(vuFile, TachoFileBuilder.VuDownload(False))
        ' The test domain's config file, rewritten for this run and restored afterwards.
        Dim configFile As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        Dim fixtureConfig As String = File.ReadAllText(configFile)
        Dim database As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "UploadClient.Tests", "FirstRun.db")
        Dim savedConfig As String
        Dim queued As Integer
        If File.Exists(database) Then File.Delete(database)
        ' A folder literally named with the placeholder would be left over from an unexpanded
        ' path. It is cleared first so the final assertion means something.
        If Directory.Exists("{APPDATAROAMING}") Then Directory.Delete("{APPDATAROAMING}", True)
        ' The exe config as the build writes it, read by this run as by a new process.
        File.WriteAllText(configFile, Regex.Replace(fixtureConfig, "Data Source=[^;]*", "Data Source={APPDATAROAMING}/UploadClient.Tests/FirstRun.db"))
        ' The configuration is reloaded so the rewritten file is read as a new process would read
        ' it.
        StandInFixture.ReloadConfiguration()
        Dim stepNumber As Integer = 0
        Try
            ProgramRun.Run(Sub(window)
                               If GoToMainWindow(window) Then Return
                               If TypeOf window Is MessagesForm Then
                                   window.Close()
                               ElseIf window.Text = LibraryResources.TITLE_OPEN_DRIVER_CARD_DIALOG Then
                                   AllControls(window).OfType(Of ComboBox)().Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = vuFile
                                   DirectCast(window.AcceptButton, Button).PerformClick()
                               ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                   window.DialogResult = DialogResult.Yes
                               ElseIf TypeOf window Is DownloadForm Then
                                   ' The window is closed once the file is queued. The close
                                   ' prompt that follows gets Yes, which ends the run while the
                                   ' service is still stopped.
                                   If QueueWhileOffline(DirectCast(window, DownloadForm), stepNumber) Then window.Close()
                               End If
                           End Sub)
        Finally
            ' The config is read before it is restored, to see what the run saved there.
            savedConfig = File.ReadAllText(configFile)
            ' Counted while the service is away: the ended run's dispatcher sends the upload once it is back.
            queued = If(File.Exists(database), New Valvatec.SmartClient.DisconnectedAgent.ExtendedDatabaseRequestQueue("Data Source=" & database, "QueueDatabase").GetCount(), 0)
            ' The fixture's own config comes back for later tests.
            File.WriteAllText(configFile, fixtureConfig)
            StandInFixture.ReloadConfiguration()
            ' The service was stopped at step 1, so it is started again from that step on.
            If stepNumber >= 1 Then StandIn.Start()
            File.Delete(vuFile)
        End Try
        ' The next start reads the saved folder, and finds the upload queued there.
        Assert.Contains("Data Source=" & database & ";", savedConfig)
        ' The database at the expanded path holds the one queued upload.
        Assert.Equal(1, queued)
        ' The placeholder never became a real folder name.
        Assert.False(Directory.Exists("{APPDATAROAMING}"))
    End Sub

    <Fact>
    Public Sub MandatoryMessageShowsAtStartAndAnAcknowledgedMessageComesBackChangedOnTheNextCheck()
        ' Steps: 1 start-up messages seen, 2 message double-clicked, 3 message acknowledged, 4
        ' message check brought forward, 5 check's messages seen, 6 message reloaded and window
        ' closed.
        Dim stepNumber As Integer = 0
        Dim startTabs As String() = Nothing
        Dim checkTabs As String() = Nothing
        Dim opened As MessageInfo = Nothing
        Dim openedTab As String = Nothing
        Dim acknowledgeEnabled As Boolean = True
        Dim reloaded As MessageInfo = Nothing
        Dim exportIcons As Integer() = Nothing
        Dim displayHeight As Integer = 0
        ProgramRun.Run(Sub(window)
                           ' Each messages window is closed after its step is handled.
                           If TypeOf window Is MessagesForm Then
                               Dim tabs As Janus.Windows.UI.Tab.UITab = DirectCast(window, MessagesForm).UiTab1
                               If stepNumber = 0 Then
                                   stepNumber = 1
                                   startTabs = tabs.TabPages.Select(Function(p) p.Text).ToArray()
                               ElseIf stepNumber = 2 Then
                                   stepNumber = 3
                                   openedTab = tabs.SelectedTab.Text
                                   Dim display As MessageDisplayControl = tabs.SelectedTab.Controls.OfType(Of MessageDisplayControl)().Single()
                                   ' A window made very low leaves the message 20 pixels.
                                   window.ClientSize = New Size(window.ClientSize.Width, window.ClientSize.Height - display.Height + 20)
                                   displayHeight = display.Height
                                   display.ReadCheckBox.Checked = True
                                   display.AcknowledgeButton.PerformClick()
                                   ' Read after the click, to show the button is disabled once the
                                   ' message is acknowledged.
                                   acknowledgeEnabled = display.AcknowledgeButton.Enabled
                               ElseIf stepNumber = 4 Then
                                   stepNumber = 5
                                   checkTabs = tabs.TabPages.Select(Function(p) p.Text).ToArray()
                               End If
                               window.Close()
                           ElseIf GoToMainWindow(window) Then
                               Return
                           ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                               window.DialogResult = DialogResult.Yes
                           ElseIf TypeOf window Is DownloadForm Then
                               Dim form As DownloadForm = DirectCast(window, DownloadForm)
                               If stepNumber = 1 Then
                                   ' The messages tab: a double click opens the message that asks for acknowledgement.
                                   stepNumber = 2
                                   form._uiMainNavigator.SelectedTab = form._uiNavigationMessagesPage
                                   Dim grid As Janus.Windows.GridEX.GridEX = form._uiMessageSummaryControl.MessageGrid
                                   ' The first row whose message asks for acknowledgement.
                                   Dim row As Integer = Array.FindIndex(grid.GetRows(), Function(r) CType(r.DataRow, MessageInfo).AcknowledgementRequired)
                                   opened = CType(grid.GetRows()(row).DataRow, MessageInfo)
                                   ' The distinct image indices of the export-status cells across
                                   ' all rows.
                                   exportIcons = grid.GetRows().Select(Function(r) r.Cells("FileExportStatus").ImageIndex).Distinct().ToArray()
                                   ' OnCellDoubleClick is not public, so reflection raises it for
                                   ' cell (0, row) as a double click would.
                                   GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(0, row)})
                               ElseIf stepNumber = 3 Then
                                   ' The next message check, brought forward.
                                   stepNumber = 4
                                   ' A 1 ms interval makes the message timer fire almost at once.
                                   form._messageTimer.Interval = 1
                               ElseIf stepNumber = 5 Then
                                   stepNumber = 6
                                   ' The messages are fetched again and matched by id, to compare
                                   ' the status after acknowledgement.
                                   reloaded = UploadClientApp.Controller.GetMessages().Single(Function(m) m.UserMessageId = opened.UserMessageId)
                                   form.Close()
                               End If
                           End If
                       End Sub)
        Assert.Equal(6, stepNumber)
        ' The same mandatory messages show at start and at the next check; the acknowledged
        ' message is not among them.
        Assert.Equal(startTabs, checkTabs)
        Assert.NotEmpty(startTabs)
        Assert.DoesNotContain(opened.HeaderText, startTabs)
        Assert.Equal(opened.HeaderText, openedTab)
        Assert.False(acknowledgeEnabled)
        Assert.NotEqual(opened.Status, reloaded.Status)
        ' No message was exported: each shows the not-exported image.
        Assert.Equal({4}, exportIcons)
        Assert.Equal(20, displayHeight)
    End Sub

    ''' <summary>Logs in as the operator and keeps the first depot; False for any other window.</summary>
    Private Shared Function GoToMainWindow(window As Form) As Boolean
        ' True for the login and location windows, so the caller returns; any other window is left
        ' to the caller.
        If TypeOf window Is frmSplashLogin Then
            Dim login As frmSplashLogin = DirectCast(window, frmSplashLogin)
            login.UsernameBox.Text = "operator"
            login.PasswordBox.Text = "secret"
            login.LoginButton.PerformClick()
        ElseIf TypeOf window Is ChooseLocationDialog Then
            DirectCast(window, ChooseLocationDialog).OkButton.PerformClick()
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Steps 0 to 3 on the main window: takes the service away, opens the file once off line, and
    ''' returns True when the queue holds it.
    ''' </summary>
    Private Function QueueWhileOffline(form As DownloadForm, ByRef stepNumber As Integer) As Boolean
        ' Called on each main-window pass. Each step waits for its condition and moves on by one
        ' only when it holds.
        If stepNumber = 0 Then
            stepNumber = 1
            StandIn.Stop()
        ElseIf stepNumber = 1 AndAlso form.uiStbStatus.Panels(0).Text = LibraryResources.WORD_OFFLINE Then
            stepNumber = 2
            form.uiBtnOpenFile.PerformClick()
        ElseIf stepNumber = 2 AndAlso form.uiStbStatus.Panels(1).Text = QueueText(1) Then
            stepNumber = 3
            Return True
        End If
        Return False
    End Function

    Private Shared Function QueueText(length As Integer) As String
        ' The queue prompt and the length are put into the program's upload-queue format.
        Return String.Format(ProgramResources.TEXT_FORMAT_UPLOADQUEUE, LibraryResources.PROMPT_DOWNLOADS_IN_QUEUE, length)
    End Function

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        ' A recursive walk that yields each child before its own descendants, covering the whole
        ' control tree below parent.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c).Prepend(c))
    End Function
End Class
