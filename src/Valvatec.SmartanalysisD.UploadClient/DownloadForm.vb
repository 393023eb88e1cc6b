' Drives the main download window, which shows driver card and vehicle unit downloads. The
' MainController raises settings, status and monitoring events that this form handles. Device code
' calls the public On... and Update... methods, often from worker threads, so each one checks
' InvokeRequired and re-enters itself on the UI thread through Invoke with a matching private
' delegate. The card flow runs OnCardInserted, then UpdateCardReadProgress (which fills the
' summary control through UpdateScreenInfo), then OnSmartcardReadComplete or
' OnSmartcardReadException. The vehicle unit flow runs through the OnDevice... methods in the same
' way. A message timer polls the controller and shows mandatory messages modally.
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf
Imports Valvatec.DigitalTachograph.Entities
Friend Class DownloadForm
    Private WithEvents mController As Global.Controllers.MainController
    ''' <summary>
    ''' Gates the exit confirmation in DownloadForm_Closing. It starts True, so a visible form asks
    ''' the user before closing.
    ''' </summary>
    Private mCheckOkToExit As Boolean = True
    ''' <summary>
    ''' Set at the start of the first FormClosing and cleared only if the user cancels. Any later
    ''' FormClosing after that skips the confirmation, and OnSmartcardReadException does nothing
    ''' while it is set.
    ''' </summary>
    Private mIsClosing As Boolean = False
    Private mOriginalSize As Size
    Private mOriginalCardDownloadGroupBoxSize As Size

    ''' <summary>
    ''' Last window state that was not Minimized. The card and device handlers assign it back to
    ''' WindowState, so a minimized window returns to its normal or maximized size when hardware
    ''' activity starts or ends.
    ''' </summary>
    Private mPreviousWindowState As FormWindowState


#Region "Construcors"
    Public Sub New(ByVal pController As Global.Controllers.MainController)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mController = pController

        ' Seeds the restore state so a restore before the first Resize still has a valid value.
        mPreviousWindowState = Me.WindowState
    End Sub

#End Region
#Region "Public props"
    Friend WriteOnly Property Controller() As Global.Controllers.MainController
        Set(ByVal value As Global.Controllers.MainController)
            mController = value
        End Set
    End Property

    Friend ReadOnly Property PreviousWindowState() As FormWindowState
        Get
            Return mPreviousWindowState
        End Get
    End Property
    Friend ReadOnly Property IsClosing() As Boolean
        Get
            Return mIsClosing
        End Get
    End Property
#End Region

#Region "Public methods"

    Private Sub _uiBtnSelectShifts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _uiBtnSelectShifts.CheckedChanged
        ' Writes back to the controller only when the values differ. When the controller side sets
        ' Checked to a value that already agrees, this handler does not echo a Set call back.
        If mController.GetAgencyDriverMode() <> Me._uiBtnSelectShifts.Checked Then
            mController.SetAgencyDriverMode(Me._uiBtnSelectShifts.Checked)
        End If
    End Sub

    Private Sub uiBtnCheckDevices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        mController.CheckRemovableDevices()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub uiBtnOpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiBtnOpenFile.Click
        mController.OpenDriverCard()
    End Sub

    Private Sub _uiBtnPreShiftCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _uiBtnPreShiftCheck.CheckedChanged
        ' Uses the same compare-before-set rule as the agency driver checkbox, here for the
        ' mandatory shift selection setting.
        If mController.GetMandatorySelectShifts() <> Me._uiBtnPreShiftCheck.Checked Then
            mController.SetMandatorySelectShifts(Me._uiBtnPreShiftCheck.Checked)
        End If
    End Sub

    Private Sub DownloadForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In demo mode the caption is rebuilt from a resource format that takes the existing title
        ' and the demo word.
        If (UploadClientApp.Controller.IsDemoMode()) Then
            Me.Text = String.Format(My.Resources.TEXT_FORMAT_WINDOW_DEMO, Me.Text, Library.Properties.Resources.WORD_DEMO)
        End If

        If mController.GetMessages() IsNot Nothing Then
            Me._uiMessageSummaryControl.Messages = mController.GetMessages()
        End If
        ' Sets the initial card and VU headings from the devices' current Started state, the same
        ' way the later monitoring-changed events do. For example, a started reader service with
        ' zero readers shows the no-card-reader prompt.
        OnCardMonitoringChanged(mController.GetSmartcardReaderDevice().Started, mController.GetSmartcardReaderDevice().CardReadersCount)
        OnVUMonitoringChanged(mController.GetVehicleUnitReaderDevice().Started)

        ' The open-file button is visible only when the controller allows opening digital files.
        ' The OpenDigitalFilesChanged handler keeps this in step later.
        uiBtnOpenFile.Visible = mController.GetOpenDigitalFiles()
    End Sub

    Private Sub DownloadForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Store the previous Window State if it is not minimized
        If WindowState <> FormWindowState.Minimized Then
            mPreviousWindowState = WindowState
        End If

    End Sub

    Private Sub DownloadForm_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The flag is set before the confirmation dialog opens. A second FormClosing raised during
        ' or after this handling therefore skips the prompt.
        If mIsClosing = False Then
            mIsClosing = True
            ' A hidden form, or one with mCheckOkToExit cleared, closes without asking and leaves
            ' mIsClosing True.
            If mCheckOkToExit AndAlso Visible Then ' If user cancels close, make sure to reset flag telling us to check for confirmation

                ' Ask user for confirmation before close
                e.Cancel = Not UploadClientApp.Controller.ConfirmClose(Me)
                If e.Cancel = False Then
                    UploadClientApp.Controller.ExitApplication()
                Else
                    ' User cancelled Exit, alltho this Event handler was hit, set it back to init value. 
                    mIsClosing = False
                End If
            End If
        End If
    End Sub

#End Region

#Region "Private methods"

    Private Sub mController_AgencyDriverSettingsChangedEvent(ByVal pAgencyDriverSettings As AgencyDriverSettingsEventArgs) Handles mController.AgencyDriverModeChanged
        ' Pushes the controller's setting into the checkbox. This raises CheckedChanged, whose
        ' compare step skips the write-back when the values agree.
        _uiBtnSelectShifts.Checked = pAgencyDriverSettings.AskDriverTypeAfterEachCardRead
    End Sub

    Private Sub mController_AllowOpenDigitalFilesChangedEvent(ByVal pAllowOpenDigitalFiles As Boolean) Handles mController.OpenDigitalFilesChanged
        ' Reads the value back from the controller rather than using the event argument.
        uiBtnOpenFile.Visible = mController.GetOpenDigitalFiles()
    End Sub

    Private Sub mController_AllowSelectShiftSettingsChangedEvent(ByVal pAllowSelectShifts As Boolean) Handles mController.AllowSelectShiftsChanged
        ' This event can arrive off the UI thread, so the handler re-enters itself through Invoke
        ' with the boolean boxed in an object array.
        If Me._uiBtnSelectShifts.InvokeRequired Then
            Dim d As New mController_AllowSelectShiftSettingsChangedEvent_delegate(AddressOf mController_AllowSelectShiftSettingsChangedEvent)
            Me.Invoke(d, New Object() {pAllowSelectShifts})
        Else
            Me._uiBtnSelectShifts.Visible = pAllowSelectShifts
        End If
    End Sub
    Private Delegate Sub mController_AllowSelectShiftSettingsChangedEvent_delegate(ByVal pAllowSelectShifts As Boolean)

    Private Sub mController_ApplicationClosingEvent(ByRef mCancelAppClose As System.ComponentModel.CancelEventArgs) Handles mController.Closing

    End Sub

    Private Sub mController_CardMonitoringChangedEvent(ByVal pActivateMonitoring As Boolean) Handles mController.DriverCardDownloadsChanged
        ' The event carries only the on/off state. The reader count is fetched fresh so
        ' OnCardMonitoringChanged can tell "no readers" apart from "monitoring off".
        OnCardMonitoringChanged(pActivateMonitoring, mController.GetSmartcardReaderDevice().CardReadersCount)
    End Sub

    Private Sub mController_ConnectionStateChangedEvent(ByVal pConnectionChangedInfo As Library.OnlineStatusChangedEventArgs) Handles mController.OnlineStatusChanged
        If pConnectionChangedInfo.IsOnline Then
            ' Status panel 0 shows online/offline, and panel 1 shows the upload queue.
            Me.uiStbStatus.Panels(0).Text = Library.Properties.Resources.WORD_ONLINE
        Else
            Me.uiStbStatus.Panels(0).Text = Library.Properties.Resources.WORD_OFFLINE
        End If
    End Sub

    Private Sub mController_LocationChangedEvent(ByVal pLocationInfo As Library.LocationChangedEventArgs) Handles mController.LocationChanged
        OnLocationInfoChanged(pLocationInfo)
    End Sub

    Private Sub mController_UploadQueueSizeChangedEvent(ByVal pQueueSize As Integer) Handles mController.QueueLengthChanged
        Try
            ' The panel text comes from a resource format filled with the queue prompt and the
            ' count. If building or assigning it throws, the old text stays.
            Me.uiStbStatus.Panels(1).Text = String.Format(My.Resources.TEXT_FORMAT_UPLOADQUEUE, Library.Properties.Resources.PROMPT_DOWNLOADS_IN_QUEUE, pQueueSize)
        Catch

        End Try
    End Sub
    Private Sub mController_VUMonitoringChangedEvent(ByVal pActivateMonitoring As Boolean) Handles mController.VuDownloadsChanged
        OnVUMonitoringChanged(pActivateMonitoring)
    End Sub

    Private Sub mCommandManager_CommandClick(ByVal sender As Object, ByVal e As Janus.Windows.UI.CommandBars.CommandEventArgs) Handles mCommandManager.CommandClick
        ' Command keys are matched as literal strings. Any key not listed returns without action.
        Select Case e.Command.Key
            Case "mCmdOpenSingleFile"
                mController.OpenDriverCard()
            Case "mCmdOpenMultipleFiles"
                mController.OpenDriverCards()
            Case Else
                Return
        End Select
    End Sub

    ''' <summary>
    ''' Runs on each timer tick. Messages are loaded, the summary is refreshed, and then mandatory
    ''' messages are shown. ShowMandatoryMessages stops and restarts the timer itself.
    ''' </summary>
    Private Sub CheckMessagesAndRefresh(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _messageTimer.Tick
        mController.LoadMessages()
        mController.RefreshMessages()
        ShowMandatoryMessages()
    End Sub

    ''' <summary>
    ''' Runs directly on the UI thread, or re-invokes itself there. Progress and text are reset
    ''' before hiding, so the next time the bar is shown it starts at zero with no label.
    ''' </summary>
    Public Sub HideProgressBar()
        If Not Me.InvokeRequired Then
            Me._uiProgressBar.SetProgress(0)
            Me._uiProgressBar.Text = String.Empty
            Me._uiProgressBar.Visible = False
        Else
            Me.Invoke(New MethodInvoker(AddressOf HideProgressBar))
        End If
    End Sub

#End Region

#Region "Display event triggers"

    ''' <summary>
    ''' Shared completion step for card and VU reads. It restores the window, hides the progress bar
    ''' and re-enables the open-file button that the insert handlers disabled.
    ''' </summary>
    Public Sub OnFileReadComplete()
        If Not Me.InvokeRequired Then
            Me.Cursor = Cursors.Default

            ' Restore Screen if it was minimized
            Me.WindowState = mPreviousWindowState

            HideProgressBar()
            uiBtnOpenFile.Enabled = True
        Else
            Me.Invoke(New MethodInvoker(AddressOf OnFileReadComplete))
        End If
    End Sub

    Public Sub OnShowWaitCursor()
        ' The trace line is written on the calling thread and again after marshalling, so one call
        ' can log twice.
        UploadClientApp.WriteTrace("Download.OnShowWaitCursor")
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf OnShowWaitCursor))
        Else
            Me.Cursor = Cursors.WaitCursor
        End If
    End Sub

    Public Sub OnShowDefaultCursor()
        UploadClientApp.WriteTrace("Download.OnShowDefaultCursor")
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf OnShowDefaultCursor))
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Displays message form for all mandatory messages
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowMandatoryMessages()
        ' The timer is stopped before the modal dialog opens, because a Windows Forms timer still
        ' ticks inside a modal message loop. Without this, CheckMessagesAndRefresh could stack
        ' further dialogs.
        Me._messageTimer.Stop()
        'Check if there are any mandatory messages
        If mController.GetMessages() IsNot Nothing Then
            ' GetMessages is called several times here, and the filter runs twice: once to test
            ' for any mandatory message and once to copy them into the list handed to the dialog.
            If mController.GetMessages().Where(Function(message) message.IsMandatory).Count > 0 Then

                ' Display the mandatory messages
                Dim messageViewForm As New MessagesForm()

                Dim mandatoryMessages As New List(Of MessageInfo)
                For Each info As MessageInfo In mController.GetMessages()
                    If info.IsMandatory Then
                        mandatoryMessages.Add(info)
                    End If
                Next
                messageViewForm.Messages = mandatoryMessages

                ' ShowDialog blocks until the user closes the dialog. The form is then disposed,
                ' since a modally shown form is not disposed on close.
                messageViewForm.ShowDialog(Me)
                messageViewForm.Dispose()
            End If
        End If

        ' The interval is read from the controller on every cycle, so a changed setting takes
        ' effect at the next restart.
        Me._messageTimer.Interval = mController.GetMessageCheckInterval()
        Me._messageTimer.Start()
    End Sub

    Public Sub RefreshMessages()
        ' Replaces the summary control's list before telling it to redraw.
        Me._uiMessageSummaryControl.Messages = mController.GetMessages()
        Me._uiMessageSummaryControl.RefreshMessages()
    End Sub

    ''' <summary>
    ''' Smart card removed
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnCardRemoved()

        ' Runs directly on the UI thread, or re-invokes itself there.
        If Not Me.InvokeRequired Then
            Me.Cursor = Cursors.Default

            Me._uiCardDownloadHeaderGroup.ValuesPrimary.Heading = Library.Properties.Resources.PROMPT_INSERT_SMARTCARD
            ' The last card's summary is cleared only when the blankGridOnCardRemoval setting is
            ' on. Otherwise it stays visible after removal.
            If My.Settings.blankGridOnCardRemoval Then
                Me._uiDriverCardSummaryControl.DownloadInfo = Nothing
            End If

            HideProgressBar()
            uiBtnOpenFile.Enabled = True
        Else
            Me.Invoke(New MethodInvoker(AddressOf OnCardRemoved))
        End If

    End Sub

    ''' <summary>
    ''' Smart card inserted
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnCardInserted()
        ' Runs directly on the UI thread, or re-invokes itself there.
        If Not Me.InvokeRequired Then

            '' Maximize download Screen if it was minimized before
            Me.WindowState = mPreviousWindowState

            ' Display Card Download Screen
            Me._uiMainNavigator.SelectedTab = Me._uiNavigatorCardDownloadPage
            Me._uiCardDownloadHeaderGroup.ValuesPrimary.Heading = Library.Properties.Resources.PROMPT_SMARTCARD_READ_IN_PROGRESS

            ' Clearing DownloadInfo here means UpdateScreenInfo must meet an identification file
            ' before any activity file in this read, because the activity case dereferences
            ' DownloadInfo.
            Me._uiDriverCardSummaryControl.DownloadInfo = Nothing
            Me._uiProgressBar.Visible = True
            Me._uiProgressBar.SetProgress(0)
            Me._uiProgressBar.Text = String.Empty

            ' Disabled while the card is read so a file cannot be opened at the same time.
            ' OnFileReadComplete, OnCardRemoved and OnSmartcardReadException enable it again.
            uiBtnOpenFile.Enabled = False
        Else
            Me.Invoke(New MethodInvoker(AddressOf OnCardInserted))
        End If
    End Sub
    ''' <summary>
    ''' A smart card read completed
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnSmartcardReadComplete()
        ' Runs directly on the UI thread, or re-invokes itself there.
        If Not Me.InvokeRequired Then
            ' Display Card Download Screen
            Me._uiMainNavigator.SelectedTab = Me._uiNavigatorCardDownloadPage
            Me._uiCardDownloadHeaderGroup.ValuesPrimary.Heading = Library.Properties.Resources.PROMPT_READ_SUCCESS_REMOVE_SMARTCARD

            ' Needs the DownloadInfo created by UpdateScreenInfo during this read. The device's
            ' master file is cast to DriverCardMasterFile and attached before the refresh.
            Me._uiDriverCardSummaryControl.DownloadInfo.DriverCardMasterFile = CType(mController.GetSmartcardReaderDevice().MasterFile, DriverCardMasterFile)
            Me._uiDriverCardSummaryControl.Refresh()
            OnFileReadComplete()

        Else
            Me.Invoke(New MethodInvoker(AddressOf OnSmartcardReadComplete))
        End If
    End Sub
    ''' <summary>
    ''' Something excepted during the card read
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnSmartcardReadException(ByVal exceptionMsg As String)

        ' Skipped while the form is closing. Invoke runs the lambda synchronously whether the
        ' caller is on the UI thread or a worker thread.
        If Not mIsClosing Then
            Me.Invoke(Sub()
                          ' May be no card inserted when exception fires
                          Me.Cursor = Cursors.Default

                          ' Ensure window is not minimized and is put back to previous size
                          Me.WindowState = mPreviousWindowState

                          ' Display Card Download Screen
                          Me._uiMainNavigator.SelectedTab = Me._uiNavigatorCardDownloadPage

                          ' Set new status message
                          Me._uiCardDownloadHeaderGroup.ValuesPrimary.Heading = exceptionMsg

                          ' Any partial summary from the failed read is dropped, and the exception
                          ' text becomes the heading.
                          Me._uiDriverCardSummaryControl.DownloadInfo = Nothing


                          HideProgressBar()
                          uiBtnOpenFile.Enabled = True
                      End Sub)
        End If
    End Sub

    Public Sub UpdateCardReadProgress(ByVal pFileReadArgs As FileReadProgressEventArgs)
        ' Runs directly on the UI thread, or re-invokes itself there with the arguments packed in
        ' an object array.
        If Not Me.InvokeRequired Then
            Me._uiProgressBar.Visible = True
            ' ReadStart and ReadInProgress set the bar to the reported percent. ReadFinish fills
            ' it to the bar's maximum and hands the finished file to UpdateScreenInfo. Any other
            ' state only makes the bar visible.
            Select Case pFileReadArgs.ReadState
                Case FileReadState.ReadStart
                    Me._uiProgressBar.SetProgress(pFileReadArgs.PercentComplete)

                    ' The file's display name is looked up by resource key TEXT_FILE_ID followed
                    ' by FileIDString. For a signature block the signature word is added as the
                    ' third format argument, otherwise an empty string is used.
                    Dim readingText As String = String.Format(My.Resources.TEXT_FORMAT_FILE_READ, Library.Properties.Resources.WORD_READING, Library.Properties.Resources.ResourceManager.GetString(My.Resources.TEXT_FILE_ID & pFileReadArgs.FileIDString), IIf(pFileReadArgs.IsSignature, Library.Properties.Resources.WORD_SIGNATURE, String.Empty))
                    Me._uiProgressBar.Text = readingText

                Case FileReadState.ReadInProgress
                    Me._uiProgressBar.SetProgress(pFileReadArgs.PercentComplete)
                    ' Refresh forces a repaint so in-progress percentages appear while reading
                    ' continues.
                    Me._uiProgressBar.Refresh()
                Case FileReadState.ReadFinish

                    Me._uiProgressBar.SetProgress(Me._uiProgressBar.GetMaximum())
                    UpdateScreenInfo(pFileReadArgs)

                Case Else
                    ' Do not update progressbar

            End Select
        Else
            Dim d As New FileReadProgressInvoker(AddressOf UpdateCardReadProgress)
            Invoke(d, New Object() {pFileReadArgs})
        End If
    End Sub
    Private Delegate Sub FileReadProgressInvoker(ByVal p0 As FileReadProgressEventArgs)

    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it marshals through Invoke and casts the
    ''' returned object back to DialogResult. On the UI thread it shows the card download form
    ''' modally, disposes it, and returns the result.
    ''' </summary>
    Public Function ShowDriverCardDownloadFormDialog(ByRef driverCardDownloadInfo As Library.[ReadOnly].DriverCardDownloadInfo,
                                                      ByRef analysisedDriverCardDownloadInfo As Library.[ReadOnly].DriverCardDownloadInfo) As DialogResult
        If Me.InvokeRequired Then
            Dim d As New DriverCardDialogDelegate(AddressOf ShowDriverCardDownloadFormDialog)
            Return CType(Me.Invoke(d, driverCardDownloadInfo, analysisedDriverCardDownloadInfo), DialogResult)
        Else

            Dim cardDownloadForm As New DriverCardDownloadForm(mController)
            cardDownloadForm.SelectedShiftsDriverCardDownloadInfo = driverCardDownloadInfo
            cardDownloadForm.AnalysedDriverCardDownloadInfo = analysisedDriverCardDownloadInfo
            Dim result As DialogResult = cardDownloadForm.ShowDialog()
            cardDownloadForm.Dispose()

            Return result
        End If
    End Function
    Private Delegate Function DriverCardDialogDelegate(ByRef p0 As Library.[ReadOnly].DriverCardDownloadInfo,
                                ByRef p1 As Library.[ReadOnly].DriverCardDownloadInfo) As DialogResult

    Public Sub OnDeviceException(e As SourceDeviceExceptionEventArgs)
        ' Runs directly on the UI thread, or re-invokes itself there. Only the VU page heading and
        ' the progress bar change.
        If Not Me.InvokeRequired Then
            Me.Cursor = Cursors.Default

            ' Ensure window is not minimized and is put back to previous size
            Me.WindowState = mPreviousWindowState

            ' Display VU Download Screen
            Me._uiMainNavigator.SelectedTab = Me._uiNavigatorVuDownloadPage
            Me._uiVuDownloadSummaryControl.Heading = Library.Properties.Resources.PROMPT_DEVICE_READ_ERROR
            HideProgressBar()
        Else
            Dim d As New DeviceExceptionInvoker(AddressOf OnDeviceException)
            Me.Invoke(d, New Object() {e})
        End If
    End Sub
    Private Delegate Sub DeviceExceptionInvoker(ByVal p0 As SourceDeviceExceptionEventArgs)

    ''' <summary>
    ''' VU was inserted
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnDeviceInserted()
        ' Mirrors OnCardInserted for vehicle units. It shows a wait cursor, restores the window,
        ' switches to the VU page and shows an empty progress bar.
        If Not Me.InvokeRequired Then
            Me.Cursor = Cursors.WaitCursor

            ' Ensure window is not minimized and is put back to previous size
            Me.WindowState = mPreviousWindowState

            ' Display VU Download Screen
            Me._uiMainNavigator.SelectedTab = Me._uiNavigatorVuDownloadPage
            Me._uiVuDownloadSummaryControl.Heading = Library.Properties.Resources.PROMPT_VU_READ_IN_PROGRESS

            Me._uiProgressBar.Visible = True
            Me._uiProgressBar.SetProgress(0)
            Me._uiProgressBar.Text = String.Empty

            ' Disabled while the VU is read. OnFileReadComplete re-enables it after a successful
            ' read.
            uiBtnOpenFile.Enabled = False
        Else
            Me.Invoke(New MethodInvoker(AddressOf OnDeviceInserted))
        End If
    End Sub

    ''' <summary>
    ''' VU read complete
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnDeviceReadComplete(e As DeviceReadCompleteEventArgs)
        ' Runs directly on the UI thread, or re-invokes itself there.
        If Not Me.InvokeRequired Then
            ' Display VU Download Screen
            Me._uiMainNavigator.SelectedTab = Me._uiNavigatorVuDownloadPage
            Me._uiVuDownloadSummaryControl.Heading = Library.Properties.Resources.PROMPT_READ_SUCCESS_REMOVE_DEVICE

            ' The VU summary reloads its download list before the shared completion step runs.
            Me._uiVuDownloadSummaryControl.LoadDownloads()
            OnFileReadComplete()
        Else
            Dim d As New DeviceReadCompleteDelegate(AddressOf OnDeviceReadComplete)
            Me.Invoke(d, New Object() {e})
        End If
    End Sub
    Private Delegate Sub DeviceReadCompleteDelegate(ByVal p0 As DeviceReadCompleteEventArgs)
    ''' <summary>
    ''' VU was removed
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnDeviceRemoved()
        ' When the controller's offline flag is set, removal is ignored before any thread check,
        ' so the VU page keeps its current heading.
        If mController.GetOfflineFlag() Then
            Return
        End If
        If Not Me.InvokeRequired Then
            Me.Cursor = Cursors.Default

            ' Display VU Download Screen
            Me._uiMainNavigator.SelectedTab = Me._uiNavigatorVuDownloadPage
            Me._uiVuDownloadSummaryControl.Heading = Library.Properties.Resources.PROMPT_INSERT_DEVICE
            HideProgressBar()
            ' Resets the VU summary after the insert prompt is shown.
            Me._uiVuDownloadSummaryControl.Placeholder()
        Else
            Me.Invoke(New MethodInvoker(AddressOf OnDeviceRemoved))
        End If
    End Sub

    Public Sub OnDeviceLowFreeSpace(ByVal percentFreeSpace As ULong)
        ' Runs directly on the UI thread, or re-invokes itself there with the percentage packed in
        ' an object array.
        If Not Me.InvokeRequired Then
            Me.Cursor = Cursors.Default

            ' The resource format receives the percent value plus literal percent signs and two
            ' line breaks as separate arguments.
            Dim msg As String = String.Format(Library.Properties.Resources.ERRMSG_DEVICE_SPACE_LOW, percentFreeSpace, "%", vbCrLf, vbCrLf, "%")
            ' Only a Yes answer followed by OK in the folder browser starts moving files. No, or
            ' cancelling the browser, leaves everything as it was.
            If MessageBox.Show(Me, msg, UploadClientApp.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Setup a backup folder
                Dim browseBackupFolderDlg As New FolderBrowserDialog
                browseBackupFolderDlg.Description = Library.Properties.Resources.PROMPT_BROWSE_BACKUP_FOLDER
                browseBackupFolderDlg.RootFolder = Environment.SpecialFolder.Desktop
                If browseBackupFolderDlg.ShowDialog(Me) = DialogResult.OK Then
                    mController.MoveFilesInBackground(browseBackupFolderDlg.SelectedPath)
                End If
            End If
        Else
            Dim d As New FreeSpaceInvoker(AddressOf OnDeviceLowFreeSpace)
            Me.Invoke(d, New Object() {percentFreeSpace})
        End If
    End Sub
    Private Delegate Sub FreeSpaceInvoker(ByVal p0 As ULong)

    ''' <summary>
    ''' Update progressbar with read progress of VU
    ''' </summary>
    ''' <param name="pFileReadArgs"></param>
    ''' <remarks>Value range read progress 0-100%</remarks>
    Public Sub UpdateVUReadProgress(ByVal pFileReadArgs As FileReadProgressEventArgs)

        If Not Me.InvokeRequired Then
            Me._uiProgressBar.Visible = True
            ' Unlike the card version, ReadStart resets the bar to 0 and joins the reading word
            ' and file name directly. ReadFinish only fills the bar and does not call
            ' UpdateScreenInfo.
            Select Case pFileReadArgs.ReadState
                Case FileReadState.ReadStart
                    Me._uiProgressBar.SetProgress(0)
                    Me._uiProgressBar.Text = Library.Properties.Resources.WORD_READING & Library.Properties.Resources.ResourceManager.GetString(My.Resources.TEXT_FILE_ID & pFileReadArgs.FileIDString)
                Case FileReadState.ReadInProgress
                    Me._uiProgressBar.SetProgress(pFileReadArgs.PercentComplete)

                Case FileReadState.ReadFinish
                    Me._uiProgressBar.SetProgress(Me._uiProgressBar.GetMaximum())
                Case Else

            End Select
        Else
            Dim d As New FileReadProgressDelegate(AddressOf UpdateVUReadProgress)
            Me.Invoke(d, New Object() {pFileReadArgs})
        End If
    End Sub
    Private Delegate Sub FileReadProgressDelegate(ByVal p0 As FileReadProgressEventArgs)

    ''' <summary>
    ''' Runs directly on the UI thread, or re-invokes itself there with both values packed in an
    ''' object array.
    ''' </summary>
    Private Sub OnCardMonitoringChanged(ByVal pActivateMonitoring As Boolean, ByVal pCardReaderCount As Integer)
        If Not Me.InvokeRequired Then
            ' Active with, for example, 2 readers shows the insert-card state through
            ' OnCardRemoved. Active with 0 readers falls to the else branch and shows the
            ' no-reader prompt while card downloads are enabled. Inactive with downloads enabled
            ' and readers present leaves the heading unchanged.
            If pActivateMonitoring AndAlso pCardReaderCount > 0 Then
                OnCardRemoved()
            Else
                Me.Cursor = Cursors.Default
                If Not mController.GetDriverCardDownloads() Then
                    Me._uiCardDownloadHeaderGroup.ValuesPrimary.Heading = Library.Properties.Resources.PROMPT_CARD_MONITOR_DISABLED
                ElseIf pCardReaderCount = 0 Then
                    Me._uiCardDownloadHeaderGroup.ValuesPrimary.Heading = Library.Properties.Resources.PROMPT_NO_CARDREADER_FOUND
                End If

                HideProgressBar()
                Me.Refresh()
            End If
        Else
            Dim d As New CardMonitoringInvoker(AddressOf OnCardMonitoringChanged)
            Me.Invoke(d, New Object() {pActivateMonitoring, pCardReaderCount})
        End If
    End Sub
    Private Delegate Sub CardMonitoringInvoker(ByVal p0 As Boolean, ByVal p1 As Integer)

    ''' <summary>
    ''' Runs directly on the UI thread, or re-invokes itself there.
    ''' </summary>
    Private Sub OnVUMonitoringChanged(ByVal pActivateMonitoring As Boolean)
        If Not Me.InvokeRequired Then
            ' When active, this reuses OnDeviceRemoved to show the insert prompt. That call
            ' returns at once when the offline flag is set.
            If pActivateMonitoring Then
                OnDeviceRemoved()
            Else
                Me.Cursor = Cursors.Default
                ' Traced cases: online with VU downloads off shows monitor disabled. Offline with
                ' VU downloads on shows the insert prompt. Any other combination, such as online
                ' with downloads on, also shows monitor disabled.
                If Not mController.GetOfflineFlag() AndAlso Not mController.GetVuDownloads() Then
                    Me._uiVuDownloadSummaryControl.Heading = Library.Properties.Resources.PROMPT_VU_MONITOR_DISABLED
                ElseIf mController.GetOfflineFlag() And mController.GetVuDownloads() Then
                    Me._uiVuDownloadSummaryControl.Heading = Library.Properties.Resources.PROMPT_INSERT_DEVICE
                Else
                    Me._uiVuDownloadSummaryControl.Heading = Library.Properties.Resources.PROMPT_VU_MONITOR_DISABLED
                End If
                HideProgressBar()
                Me.Refresh()
            End If
        Else
            Dim d As New MonitoringChangedDelegate(AddressOf OnVUMonitoringChanged)
            Me.Invoke(d, New Object() {pActivateMonitoring})
        End If
    End Sub
    Private Delegate Sub MonitoringChangedDelegate(ByVal p0 As Boolean)

#End Region

    ''' <summary>
    ''' Runs directly on the UI thread, or re-invokes itself there. A Nothing FileRead, or an
    ''' unlisted file ID, changes nothing.
    ''' </summary>
    Private Sub UpdateScreenInfo(ByVal pFileReadProgressEventArgs As FileReadProgressEventArgs)

        If Not Me.InvokeRequired Then
            If Not pFileReadProgressEventArgs.FileRead Is Nothing Then
                ' Matches on the file's hex ID string. Generation 1 and 2 identification files get
                ' identical handling apart from their types.
                Select Case pFileReadProgressEventArgs.FileRead.FileIDHexString
                    Case IdentificationFile.FileIDString
                        Dim idFile As DriverCardIdentificationFile = CType(pFileReadProgressEventArgs.FileRead, DriverCardIdentificationFile)
                        ' A new DownloadInfo is built from the holder's first names, surname and
                        ' card number, replacing whatever the control held.
                        Me._uiDriverCardSummaryControl.DownloadInfo = Library.[ReadOnly].DriverCardDownloadInfo.NewCardDownloadInfo(idFile.DriverCardHolderIdentification.CardHolderName.HolderFirstnames.ToString, _
                                                                                                          idFile.DriverCardHolderIdentification.CardHolderName.HolderSurname.ToString, _
                                                                                                          idFile.DriverCardIdentification.CardNumber.ToString)

                        Dim cardDownloadInfo As Library.[ReadOnly].DriverCardDownloadInfo = Me._uiDriverCardSummaryControl.DownloadInfo
                        cardDownloadInfo.CreateCompleteFixedWeek = True

                        ' The controller is told about the driver using the card holder
                        ' identification value and the issuing member state as an integer.
                        mController.CheckNewDriver(idFile.DriverCardIdentification.CardNumber.CardHolderIdentification.Value.ToString,
                                           idFile.DriverCardIdentification.CardIssuingMemberState.IntValue)
                        Me._uiDriverCardSummaryControl.Refresh()
                    Case G2_IdentificationFile.FileIDString
                        Dim idFile As G2_DriverCardIdentificationFile = CType(pFileReadProgressEventArgs.FileRead, G2_DriverCardIdentificationFile)
                        Me._uiDriverCardSummaryControl.DownloadInfo = Library.[ReadOnly].DriverCardDownloadInfo.NewCardDownloadInfo(idFile.DriverCardHolderIdentification.CardHolderName.HolderFirstnames.ToString, _
                                                                                                          idFile.DriverCardHolderIdentification.CardHolderName.HolderSurname.ToString, _
                                                                                                          idFile.DriverCardIdentification.CardNumber.ToString)

                        Dim cardDownloadInfo As Library.[ReadOnly].DriverCardDownloadInfo = Me._uiDriverCardSummaryControl.DownloadInfo
                        cardDownloadInfo.CreateCompleteFixedWeek = True

                        mController.CheckNewDriver(idFile.DriverCardIdentification.CardNumber.CardHolderIdentification.Value.ToString,
                                           idFile.DriverCardIdentification.CardIssuingMemberState.IntValue)

                        Me._uiDriverCardSummaryControl.Refresh()
                    Case DriverActivityDataFile.FileIDString
                        ' Get Info and just refresh
                        Dim cardDownloadInfo As Library.[ReadOnly].DriverCardDownloadInfo = Me._uiDriverCardSummaryControl.DownloadInfo
                        ' The activity file stored on the summary is the result of Clone on the
                        ' read file, cast to DriverActivityDataFile.
                        cardDownloadInfo.DriverCardActivityFile = CType(pFileReadProgressEventArgs.FileRead.Clone, DriverActivityDataFile)
                        Me._uiDriverCardSummaryControl.Refresh()
                    Case Else

                End Select
            End If
        Else
            Me.Invoke(New ScreenInfoInvoker(AddressOf UpdateScreenInfo), New Object() {pFileReadProgressEventArgs})
        End If
    End Sub
    Private Delegate Sub ScreenInfoInvoker(ByVal p0 As FileReadProgressEventArgs)

    Private Sub OnLocationInfoChanged(pLocationInfo As Library.LocationChangedEventArgs)
        ' Invoke is used without an InvokeRequired check. Invoke runs the lambda synchronously
        ' from either thread.
        Me.Invoke(Sub()
                      Me.uiLblLocationName.Text = pLocationInfo.LocationName
                  End Sub)
    End Sub

    Private Sub _uiBtnAppSettings_Click(sender As Object, e As EventArgs) Handles _uiBtnAppSettings.Click
        mController.ShowSettings()
    End Sub

End Class
