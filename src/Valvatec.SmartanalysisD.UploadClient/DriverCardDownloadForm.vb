' Drives a two-page dialog that hands a downloaded driver card file to the upload queue. Page 0
' shows a pre-shift check report and page 1 lets the user pick shifts. The tab strip is hidden, so
' only the Download and Back buttons move between pages. Controller flags decide which page opens
' and whether page 0 leads on to page 1 or uploads at once. The two info properties can be set
' from any thread: their setters move onto the UI thread, pass the data to the page controls and
' refresh the page and buttons. The Download click builds a QueueUploadRequest, queues it through
' the services manager, records that it did so and closes the dialog with OK.
Imports Valvatec.SmartanalysisD.UploadClient.Library
Imports Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly
Imports Valvatec.SmartanalysisD.UploadClient.Library.ReadOnly.Mappers
Imports System.Linq
Imports Valvatec.DigitalTachograph.Entities

Partial Class DriverCardDownloadForm

  Private mController As Global.Controllers.MainController
  ''' <summary>
  ''' Set only after a request is queued; FormClosing reads it so that the close following a
  ''' successful queue does not ask about discarding.
  ''' </summary>
  Private mUploadQueued As Boolean = False

  ''' <summary>
  ''' These delegate signatures let each setter call itself again with its argument through Invoke
  ''' when it is called off the UI thread.
  ''' </summary>
  Private Delegate Sub SelectedInfoHandler(ByVal value As Library.ReadOnly.DriverCardDownloadInfo)
  Private Delegate Sub AnalysedInfoHandler(ByVal value As Library.ReadOnly.DriverCardDownloadInfo)

  Public Sub New(ByVal pController As Global.Controllers.MainController)
    MyBase.New()

    InitializeComponent()

    mController = pController

    mUploadQueued = False

  End Sub

#Region " Public Properties "

  Private _selectedShiftsDriverCardDownloadInfo As Library.ReadOnly.DriverCardDownloadInfo
  ''' <summary>
  ''' The setter does more than store the value: it also feeds the shift selection control and
  ''' refreshes the page and buttons on the UI thread.
  ''' </summary>
  Public Property SelectedShiftsDriverCardDownloadInfo() As Library.ReadOnly.DriverCardDownloadInfo
    Get
      Return _selectedShiftsDriverCardDownloadInfo
    End Get
    Set(ByVal value As Library.ReadOnly.DriverCardDownloadInfo)
      SetSelectedShiftsDriverCardDownloadInfo(value)
    End Set
  End Property

  Private _analysedDriverCardDownloadInfo As Library.ReadOnly.DriverCardDownloadInfo
  ''' <summary>
  ''' Setting this also feeds the pre-shift check control and can change which page is shown.
  ''' </summary>
  Public Property AnalysedDriverCardDownloadInfo() As Library.ReadOnly.DriverCardDownloadInfo
    Get
      Return _analysedDriverCardDownloadInfo
    End Get
    Set(ByVal value As Library.ReadOnly.DriverCardDownloadInfo)
      SetAnalysedDriverCardDownloadInfo(value)
    End Set
  End Property


#End Region

#Region "Init CallBacks"

  Private Sub DriverCardDownloadForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    mUploadQueued = False

    ' Hidden tabs stop the user switching pages directly, so every page change goes through the
    ' buttons.
    _uiTabControl.ShowTabs = False
    ' With mandatory selection the dialog opens on the first page, otherwise on the second;
    ' exactly one of these two lines sets Selected to True.
    UiTabPage1.Selected = mController.GetMandatorySelectShifts()
    UiTabPage2.Selected = IIf(Not mController.GetMandatorySelectShifts(), True, False)

    UpdateButtonStates()

    ' Called directly so the Download button's enabled state matches the opening page before any
    ' row event fires.
    SelectShiftsRowSelectionChanged()

  End Sub

#End Region

#Region " Private Methods "

  Private Sub UpdateDisplay()
    If Not Me.InvokeRequired Then
      _uiTabControl.ShowTabs = False
      ' The first page is shown only when selection is mandatory and analysed data is present, so
      ' setting only the selected-shifts info lands on the second page.
      If mController.GetMandatorySelectShifts() AndAlso _analysedDriverCardDownloadInfo IsNot Nothing Then
        UiTabPage1.Selected = True
      Else
        UiTabPage2.Selected = True
      End If
      UpdateButtonStates()
    Else
      ' Off the UI thread, the method runs itself again through Invoke, which blocks until the UI
      ' thread has run it.
      Me.Invoke(New Windows.Forms.MethodInvoker(AddressOf UpdateDisplay))
    End If
  End Sub

  Private Sub UpdateButtonStates()
    If Not Me.InvokeRequired Then

      Dim st As New Janus.Windows.Common.SuperTipSettings() 'Back Button
      st.HeaderText = My.Resources.LABEL_PRECHECK_SUPER_TIP_HEADER
      st.Text = My.Resources.LABEL_PRECHECK_SUPER_TIP_TEXT
      Dim stb As New Janus.Windows.Common.SuperTipSettings() 'Download Data Button
      stb.HeaderText = My.Resources.LABEL_DRIVER_CARD_DOWNLOAD_SUPER_TIP_HEADER
      stb.Text = My.Resources.LABEL_DRIVER_CARD_DOWNLOAD_SUPER_TIP_TEXT

      If _uiTabControl.SelectedIndex = 0 Then '0 = Cursor on preShiftCheck-Tab

        If mController.GetAgencyDriverMode() = True Or mController.GetMandateSelectShifts() = True Then 'Show Select Shifts tab
          _uiDownloadNowButton.Text = Library.Properties.Resources.LABEL_SELECT_SHIFTS
          _uiBackButton.Text = My.Resources.LABEL_PRECHECK_SUPER_TIP_HEADER
          _uiJanusSuperTip.SetSuperTip(Me._uiBackButton, st)

        Else 'Upload data immediately
          _uiDownloadNowButton.Text = Library.Properties.Resources.LABEL_DOWNLOAD_NOW
        End If

        ' This runs after the block above and, when GetMandatorySelectShifts is true, overwrites
        ' the Back text and super tip just set. With both agency mode and mandatory selection on,
        ' for example, Back ends up with the download header and tip.
        If mController.GetMandatorySelectShifts() Then
          _uiBackButton.Visible = True
          _uiBackButton.Enabled = True
          _uiBackButton.Text = My.Resources.LABEL_DRIVER_CARD_DOWNLOAD_SUPER_TIP_HEADER
          _uiJanusSuperTip.SetSuperTip(Me._uiBackButton, stb)
        Else 'there's nothing to go back to.
          _uiBackButton.Visible = False
          _uiBackButton.Enabled = False
        End If

      Else '1 = Selection-Tab
        _uiDownloadNowButton.Text = Library.Properties.Resources.LABEL_DOWNLOAD_NOW

        If mController.GetMandatorySelectShifts() Then
          _uiBackButton.Visible = True
          _uiBackButton.Enabled = True
          _uiBackButton.Text = My.Resources.LABEL_PRECHECK_SUPER_TIP_HEADER
          _uiJanusSuperTip.SetSuperTip(Me._uiBackButton, st)
        Else 'there's nothing to go back to.
          _uiBackButton.Visible = False
          _uiBackButton.Enabled = False
        End If

      End If


    Else
      Me.Invoke(New Windows.Forms.MethodInvoker(AddressOf UpdateButtonStates))
    End If
  End Sub

  Private Sub _uiDownloadNowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _uiDownloadNowButton.Click
    ' On the first page, in agency mode or when GetMandateSelectShifts is true, Download only
    ' moves to the selection page; in every other case it goes on to queue an upload.
    If (_uiTabControl.SelectedIndex = 0 AndAlso mController.GetAgencyDriverMode() = True) Or (_uiTabControl.SelectedIndex = 0 AndAlso mController.GetMandateSelectShifts() = True) Then
      _uiTabControl.SelectedIndex = 1
      UpdateButtonStates()

    Else

      Dim selectedTachoRecords As TachoRecords = _uiSelectShiftsControl.GetSelectedRecords()
      ' Counts selected records flagged as new vehicles. Any count above zero needs a Yes before
      ' queuing, and No leaves the dialog open with nothing queued. This check reads the selection
      ' control even while the first page is showing.
      Dim unknownVehiclesCount As Integer = (From item In selectedTachoRecords Where (item.IsNewVehicle) Select item).Count
      If unknownVehiclesCount > 0 Then
        If System.Windows.Forms.MessageBox.Show( _
            Library.Properties.Resources.MSG_WARNING_UNKOWN_VEHICLES_SELECTED, _
            UploadClientApp.MessageCaption, _
            MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation _
            ) = DialogResult.No Then
          Return
        End If
      End If

      Dim queuedUpload As DigitalSmartManagerWcf.QueueUploadRequest = Nothing
      ' There are three request shapes. The first page sends the whole card file. The second page
      ' also sends the whole file when every filtered record is selected and the control reports a
      ' single journey type. Otherwise the chosen records go as TachoRecordInfos with
      ' IsSelectedTachoRecordInfos set. For example, 12 filtered records with all 12 selected and
      ' one journey type send the whole file, while 11 selected send a list of 11.
      If _uiTabControl.SelectedIndex = 0 Then
        'Upload ALL shifts
        queuedUpload = New DigitalSmartManagerWcf.QueueUploadRequest() With { _
          .ClientDownloadTimestampUtc = Me._selectedShiftsDriverCardDownloadInfo.DownloadTimestampUtc, _
          .DepotId = Me._selectedShiftsDriverCardDownloadInfo.DownloadDepotId, _
          .DigitalFileContents = Me._selectedShiftsDriverCardDownloadInfo.DriverCardMasterFile.Contents, _
          .OriginalFilename = Me._selectedShiftsDriverCardDownloadInfo.OriginalFilename, _
          .SourceDeviceType = DigitalSmartManagerWcf.SourceDeviceType.Reader, _
          .UserId = mController.EnsureServicesManager().LoggedOnUserId, _
          .IsAgencyDriver = Me._uiSelectShiftsControl.DriverCardInfo.IsAgencyDriver _
        }
      ElseIf _uiTabControl.SelectedIndex = 1 AndAlso _
      Me._selectedShiftsDriverCardDownloadInfo.FilteredTachoRecords.Count = _uiSelectShiftsControl.GetSelectedRecords().Count AndAlso _
      _uiSelectShiftsControl.HasSingleJourneyType() Then
        'Upload all Selected shifts
        queuedUpload = New DigitalSmartManagerWcf.QueueUploadRequest() With { _
          .ClientDownloadTimestampUtc = Me._selectedShiftsDriverCardDownloadInfo.DownloadTimestampUtc, _
          .DepotId = Me._selectedShiftsDriverCardDownloadInfo.DownloadDepotId, _
          .DigitalFileContents = Me._selectedShiftsDriverCardDownloadInfo.DriverCardMasterFile.Contents, _
          .OriginalFilename = Me._selectedShiftsDriverCardDownloadInfo.OriginalFilename, _
          .SourceDeviceType = DigitalSmartManagerWcf.SourceDeviceType.Reader, _
          .UserId = mController.EnsureServicesManager().LoggedOnUserId, _
          .IsAgencyDriver = Me._uiSelectShiftsControl.DriverCardInfo.IsAgencyDriver _
        }
      ElseIf _uiTabControl.SelectedIndex = 1 Then
        'Upload some shifts
        queuedUpload = New DigitalSmartManagerWcf.QueueUploadRequest() With { _
          .ClientDownloadTimestampUtc = Me._selectedShiftsDriverCardDownloadInfo.DownloadTimestampUtc, _
          .DepotId = Me._selectedShiftsDriverCardDownloadInfo.DownloadDepotId, _
          .DigitalFileContents = Me._selectedShiftsDriverCardDownloadInfo.DriverCardMasterFile.Contents, _
          .OriginalFilename = Me._selectedShiftsDriverCardDownloadInfo.OriginalFilename, _
          .SourceDeviceType = DigitalSmartManagerWcf.SourceDeviceType.Reader, _
          .TachoRecordInfos = Utilities.GetTachoRecordInfoArray(Me._uiSelectShiftsControl.GetSelectedRecords()), _
          .UserId = mController.EnsureServicesManager().LoggedOnUserId, _
          .IsAgencyDriver = Me._uiSelectShiftsControl.DriverCardInfo.IsAgencyDriver, _
          .IsSelectedTachoRecordInfos = True _
        }
      End If

      mController.EnsureServicesManager().QueueSmartcardUpload(queuedUpload)
      ' The flag is set before Close so the FormClosing handler sees the upload as queued and
      ' skips the discard question.
      mUploadQueued = True
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
    End If
  End Sub

  Private Sub _uiBackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _uiBackButton.Click
    If _uiTabControl.SelectedIndex = 0 Then
      ' On the first page there is no earlier page, so Back shows the pre-shift check report
      ' instead of navigating.
      _uiPreShiftCheckControl.ShowReport()
    Else
      ' From the selection page, Back returns to the first page and relabels both buttons for it.
      _uiTabControl.SelectedIndex = 0
      UpdateButtonStates()

    End If
  End Sub

#Region " Control Callbacks "

  Private Sub SelectShiftsRowSelectionChanged() Handles _uiSelectShiftsControl.RowSelectionChanged
    ' The first page never needs a selection; on the second page Download is enabled only while at
    ' least one row is checked.
    If _uiTabControl.SelectedIndex = 0 Then
      _uiDownloadNowButton.Enabled = True

    Else
      If _uiSelectShiftsControl.CountCheckedRows() > 0 Then
        _uiDownloadNowButton.Enabled = True
      Else
        _uiDownloadNowButton.Enabled = False
      End If
    End If
  End Sub

#End Region

  Private Sub DriverCardDownloadForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' The question is asked only in agency mode, or when GetMandateSelectShifts is true, and
    ' nothing has been queued; any other close goes ahead without a prompt. A Yes answer sets
    ' e.Cancel, which keeps the form open.
    If (mController.GetAgencyDriverMode() AndAlso Not mUploadQueued) Or (mController.GetMandateSelectShifts() AndAlso Not mUploadQueued) Then
      Dim result = MessageBox.Show(String.Format(Library.Properties.Resources.MSG_ASK_DISCARD_DOWNLOAD, String.Empty), UploadClientApp.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
      If result = DialogResult.Yes Then
        e.Cancel = True
      End If
    End If
  End Sub

#End Region

#Region "Private Methods depending on UserInput"

  Private Sub SetSelectedShiftsDriverCardDownloadInfo(ByVal value As Library.ReadOnly.DriverCardDownloadInfo)
    If Not Me.InvokeRequired Then
      _selectedShiftsDriverCardDownloadInfo = value
      ' The field and the control are updated together, so the Download click builds its request
      ' from the same data the user selected from.
      _uiSelectShiftsControl.DriverCardInfo = _selectedShiftsDriverCardDownloadInfo
      UpdateDisplay()
    Else
      Me.Invoke(New SelectedInfoHandler(AddressOf SetSelectedShiftsDriverCardDownloadInfo), value)
    End If
  End Sub

  Private Sub SetAnalysedDriverCardDownloadInfo(ByVal value As Library.ReadOnly.DriverCardDownloadInfo)
    If Not Me.InvokeRequired Then
      _analysedDriverCardDownloadInfo = value
      ' UpdateDisplay shows the first page only while this field is non-null and selection is
      ' mandatory, so assigning it can switch the visible page.
      _uiPreShiftCheckControl.DriverCardInfo = _analysedDriverCardDownloadInfo
      UpdateDisplay()
    Else
      Me.Invoke(New AnalysedInfoHandler(AddressOf SetAnalysedDriverCardDownloadInfo), value)
    End If
  End Sub

#End Region
End Class
