' A Windows Forms user control that shows a driver's remaining driving and working availability
' for a downloaded driver card and can open a printable report of the same data. Assigning
' DriverCardInfo fills the labels, the message list and the summary through SetControls, which
' moves itself onto the UI thread when needed. Events from the summary control set the criteria
' week bounds and highlight dates in the message list. ShowReport uses those bounds to build shift
' and message lists in fields, and OnSubreportProcessing reads those fields while the modal viewer
' renders. CriteriaChanged should therefore have fired before ShowReport.
Imports Valvatec.SmartanalysisD.UploadClient.ReportData
Imports Valvatec.SmartanalysisD.UploadClient.Library.Utilities
Imports Valvatec.SmartanalysisD.UploadClient.Library.[ReadOnly]
Imports Valvatec.SmartanalysisD.UploadClient.Library
Imports Microsoft.Reporting.WinForms

Public Class PreShiftCheckControl

    ''' <summary>
    ''' Card data behind every label and report value; the property setter assigns it and repaints
    ''' the control in the same step.
    ''' </summary>
    Private _dciDriverCardDownloadInfo As [ReadOnly].DriverCardDownloadInfo
    ''' <summary>
    ''' Inclusive lower bound for the report's message filter, taken from the summary's fixed week
    ''' start in CriteriaChanged.
    ''' </summary>
    Private _dtmCriteriaDrivingDateFrom As Date
    ''' <summary>
    ''' Inclusive upper bound: the fixed week end minus one second, so a message stamped exactly at
    ''' the next week's start is excluded.
    ''' </summary>
    Private _dtmCriteriaDrivingDateTo As Date
    ''' <summary>
    ''' A new viewer is created for each ShowReport call and disposed once its dialog closes.
    ''' </summary>
    Private _reportViewerForm As frmReportViewer
    ''' <summary>
    ''' Rebuilt by each ShowReport call; OnSubreportProcessing searches it by shift id, so it must
    ''' stay unchanged while the dialog is open.
    ''' </summary>
    Private _r_shiftDataList As List(Of ReportShift)
    ''' <summary>
    ''' Filtered messages for the events and faults subreport, built once per ShowReport call.
    ''' </summary>
    Private _r_AnalysisMessageDataList As List(Of ReportAnalysisMessage)
    Dim BaseFont As System.Drawing.Font

    ''' <summary>
    ''' Every assignment repaints the control, even when the same instance is assigned again.
    ''' </summary>
    Public Property DriverCardInfo() As [ReadOnly].DriverCardDownloadInfo
        Get
            Return _dciDriverCardDownloadInfo
        End Get
        Set(ByVal value As [ReadOnly].DriverCardDownloadInfo)
            _dciDriverCardDownloadInfo = value
            SetControls()
        End Set
    End Property

    ''' <summary>
    ''' Message list content is refreshed when the control loads, separately from any card
    ''' assignment.
    ''' </summary>
    Private Sub PreShiftCheckControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.AnalysisMessageList.RefreshMessages()
    End Sub

    ''' <summary>
    ''' Fills the availability labels from the card's analysis data, or shows the not-available text
    ''' when the card or its analysis info is missing.
    ''' </summary>
    Private Sub SetControls()

        ' Off the UI thread, the else branch re-enters this method through Invoke, so the label
        ' updates below only run on the control's thread.
        If Not Me.InvokeRequired Then

            If Me.DriverCardInfo Is Nothing OrElse Me.DriverCardInfo.DriverCardAnalysisInfo Is Nothing Then

                ' Populate driver availability information
                Me.AvailabilityHeaderGroup.ValuesPrimary.Heading = String.Format(My.Resources.DRIVER_AVAILABILITY_INFO_FORMAT, Library.Properties.Resources.MSG_DRIVER_AVAILABILITY_INFO, Library.Properties.Resources.MSG_DATA_NOT_AVAILABLE)

                Me.AnalysisMessageList.Messages = Nothing
                Me.DriverCardSummary.DownloadInfo = Nothing
                Me.RemainingDailyDriveTimeLabel.Text = My.Resources.MSG_DATA_NOT_AVAILABLE
                Me.NextRestRequiredTimeLabel.Text = My.Resources.MSG_DATA_NOT_AVAILABLE
                Me.MinRestRequiredLabel.Text = My.Resources.MSG_DATA_NOT_AVAILABLE
                Me.DriveTimeIncreasesLabel.Text = My.Resources.MSG_DATA_NOT_AVAILABLE
                Me.RemainingWeeklyDriveLabel.Text = My.Resources.MSG_DATA_NOT_AVAILABLE
                Me.ReducedDailyRestsLabel.Text = My.Resources.MSG_DATA_NOT_AVAILABLE
                Me.RemainingWeeklyWorkingLabel.Text = My.Resources.MSG_DATA_NOT_AVAILABLE

            Else

                ' The week-commencing date comes from the current UTC time, not from the card
                ' data, so it shows the current fixed week whatever the card covers.
                Me.AvailabilityHeaderGroup.ValuesPrimary.Heading = String.Format(My.Resources.DRIVER_AVAILABILITY_INFO_WEEK_FORMAT, Library.Properties.Resources.MSG_DRIVER_AVAILABILITY_INFO, Library.Properties.Resources.MSG_WEEK_COMMENCING, Utilities.GetFixedWeekStart(DateTime.UtcNow).ToShortDateString())

                ' Populate analysis message information

                Me.AnalysisMessageList.Messages = Me._dciDriverCardDownloadInfo.AnalysisMessages

                Me.DriverCardSummary.DownloadInfo = _dciDriverCardDownloadInfo

                Me.RemainingDailyDriveTimeLabel.Text = String.Format(My.Resources.AVAILABILITY_HOURS_MINS_LEFT_FORMAT, Utilities.GetMinsAsHoursAndMins(Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.RemainingDailyDriveMins))
                Me.DriveTimeIncreasesLabel.Text = String.Format(My.Resources.AVAILABILITY_NUM_LEFT_FORMAT, Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.DrivingIncreasedThisWeekCount)
                Me.RemainingWeeklyDriveLabel.Text = String.Format(My.Resources.AVAILABILITY_HOURS_MINS_FORMAT, Utilities.GetMinsAsHoursAndMins(Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.RemainingWeeklyDriveTimeMins))
                Me.ReducedDailyRestsLabel.Text = String.Format(My.Resources.AVAILABILITY_NUM_LEFT_FORMAT, Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.ReducedDailyRestCount)
                Me.RemainingWeeklyWorkingLabel.Text = String.Format(My.Resources.AVAILABILITY_HOURS_MINS_FORMAT, Utilities.GetMinsAsHoursAndMins(Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.RemainingWeeklyWorkingTimeMins))

                ' Comparing with Nothing tests against the type's default value, so an unset
                ' next-rest time hides both its title and its value label.
                If Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.NextRestRequired = Nothing Then
                    Me.NextRestRequiredLabel.Visible = False
                    Me.NextRestRequiredTimeLabel.Visible = False
                Else
                    Me.NextRestRequiredLabel.Visible = True
                    Me.NextRestRequiredTimeLabel.Visible = True
                    Me.NextRestRequiredTimeLabel.Text = String.Format(My.Resources.AVAILABILITY_DATE_FORMAT, Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.NextRestRequired.ToString())
                End If

                ' A zero minimum rest hides both rest labels; any positive number of minutes is
                ' formatted as hours and minutes.
                If Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.MinRestRequiredMins = 0 Then
                    Me.MinRestRequiredTitleLabel.Visible = False
                    Me.MinRestRequiredLabel.Visible = False
                Else
                    Me.MinRestRequiredTitleLabel.Visible = True
                    Me.MinRestRequiredLabel.Visible = True
                    Me.MinRestRequiredLabel.Text = String.Format(My.Resources.AVAILABILITY_DATE_FORMAT, Utilities.GetMinsAsHoursAndMins(Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.MinRestRequiredMins))
                End If
            End If

        Else
            ' Invoke blocks until the UI thread has finished the update, so callers see the labels
            ' already set when this returns.
            Me.Invoke(New MethodInvoker(AddressOf SetControls))
        End If
    End Sub

    ''' <summary>
    ''' Keeps the message list and the report filter on the week chosen in the summary. A week
    ''' ending at 00:00:00 on a Monday gives an upper bound of 23:59:59 on the Sunday before.
    ''' </summary>
    Private Sub DriverCardSummary_CriteriaChanged(ByVal sender As Object, ByVal e As CriteriaChangedEventArgs) Handles DriverCardSummary.CriteriaChanged

        Me.AnalysisMessageList.SetFromDate(e.FixedWeekStartDate)
        Me.AnalysisMessageList.SetToDate(e.FixedWeekEndDate.AddSeconds(-1))

        Me._dtmCriteriaDrivingDateFrom = e.FixedWeekStartDate
        Me._dtmCriteriaDrivingDateTo = e.FixedWeekEndDate.AddSeconds(-1)

    End Sub
    ''' <summary>
    ''' Highlighting is skipped when there is no card or it has no messages, so the list is never
    ''' asked to mark dates it cannot hold.
    ''' </summary>
    Private Sub DriverCardSummary_TachoRecordSelected(ByVal sender As Object, ByVal e As TachoRecordSelectedEventArgs) Handles DriverCardSummary.TachoRecordSelected

        If Not Me._dciDriverCardDownloadInfo Is Nothing AndAlso Not Me._dciDriverCardDownloadInfo.AnalysisMessages Is Nothing Then
            Me.AnalysisMessageList.SetHighlightDate(e.DrivingDate)
        End If

    End Sub
    ''' <summary>
    ''' Builds the report data and shows it modally. It needs DriverCardInfo and its analysis info
    ''' to be set, because both are read without a null check.
    ''' </summary>
    Public Sub ShowReport()
        _r_shiftDataList = New List(Of ReportShift)

        ' Shifts use the summary's own week dates, with the end moved back one day, rather than
        ' the criteria fields used for messages.
        For Each _shift In Me.DriverCardInfo.DriverShifts.GetDriverShiftsForFixedWeek(Me.DriverCardSummary.WeekStartDate, Me.DriverCardSummary.WeekEndDate.AddDays(-1))
            _r_shiftDataList.Add(New ReportShift(_shift))
        Next

        ' Only messages inside the criteria bounds, inclusive at both ends, are kept. Messages
        ' of type 1005 are left out. Materialised once, so every subreport request gets the same
        ' list.
        _r_AnalysisMessageDataList = Me.DriverCardInfo.AnalysisMessages.Where(Function(n) (n.MessageDateTime >= Me._dtmCriteriaDrivingDateFrom) AndAlso (n.MessageDateTime <= Me._dtmCriteriaDrivingDateTo) AndAlso n.WorkingPeriodMessageTypeId <> 1005).[Select](Function(n) New ReportAnalysisMessage With {.DateTime = n.MessageDateTime.Value, .Description = n.FullText, .MessageType = Utilities.GetWorkingPeriodMessageType(n.WorkingPeriodMessageTypeId)}).ToList()

        ' Each call gets a fresh viewer, so the subreport handler attached below never piles up on
        ' a reused form.
        _reportViewerForm = New frmReportViewer

        ' VB array bounds are inclusive, so this holds seven parameters, indexes 0 to 6.
        Dim _reportParams(6) As Microsoft.Reporting.WinForms.ReportParameter

        _reportParams(0) = New ReportParameter(My.Resources.RPT_DRIVER_INFO_PARAM_NAME, String.Format(My.Resources.DRIVER_INFO_FORMAT, Me._dciDriverCardDownloadInfo.CardHolderSurname, Me._dciDriverCardDownloadInfo.CardHolderFirstNames, Me._dciDriverCardDownloadInfo.CardNumber))
        _reportParams(1) = New ReportParameter(My.Resources.RPT_REMAIN_DRIVE_DAY_PARAM_NAME, String.Format(My.Resources.AVAILABILITY_HOURS_MINS_LEFT_FORMAT, Utilities.GetMinsAsHoursAndMins(Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.RemainingDailyDriveMins)))
        _reportParams(2) = New ReportParameter(My.Resources.RPT_REMAIN_DRIVE_WEEK_PARAM_NAME, String.Format(My.Resources.AVAILABILITY_HOURS_MINS_FORMAT, Utilities.GetMinsAsHoursAndMins(Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.RemainingWeeklyDriveTimeMins)))
        _reportParams(3) = New ReportParameter(My.Resources.RPT_REMAIN_DUTY_WEEK_PARAM_NAME, String.Format(My.Resources.AVAILABILITY_HOURS_MINS_FORMAT, Utilities.GetMinsAsHoursAndMins(Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.RemainingWeeklyWorkingTimeMins)))
        _reportParams(4) = New ReportParameter(My.Resources.RPT_TIMES_DRIVE_EXT_WEEK_PARAM_NAME, String.Format(My.Resources.AVAILABILITY_NUM_LEFT_FORMAT, Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.DrivingIncreasedThisWeekCount.ToString))
        _reportParams(5) = New ReportParameter(My.Resources.RPT_TIMES_REDUCED_REST_DAY_PARAM_NAME, String.Format(My.Resources.AVAILABILITY_NUM_LEFT_FORMAT, Me._dciDriverCardDownloadInfo.DriverCardAnalysisInfo.ReducedDailyRestCount.ToString))
        ' Same current-week start as the on-screen heading, so the report and the control agree.
        _reportParams(6) = New ReportParameter(My.Resources.RPT_WEEK_COMMENCING, Utilities.GetFixedWeekStart(DateTime.UtcNow).ToShortDateString)

        _reportViewerForm.ReportViewer.LocalReport.SetParameters(_reportParams)
        ' Only the shift list is bound up front; nested reports fetch their data through the
        ' SubreportProcessing handler.
        _reportViewerForm.ReportViewer.LocalReport.DataSources(My.Resources.SHIFT_RPTDATASOURCE).Value = _r_shiftDataList
        _reportViewerForm.ReportViewer.LocalReport.DisplayName = String.Format(My.Resources.DRIVER_INFO_FORMAT, Me._dciDriverCardDownloadInfo.CardHolderSurname, Me._dciDriverCardDownloadInfo.CardHolderFirstNames, Me._dciDriverCardDownloadInfo.CardNumber)
        _reportViewerForm.ReportViewer.SetDisplayMode(DisplayMode.PrintLayout)

        ' Attached before ShowDialog because subreports are requested while the dialog renders;
        ' the dialog blocks until closed, then the form is disposed.
        AddHandler _reportViewerForm.ReportViewer.LocalReport.SubreportProcessing, AddressOf OnSubreportProcessing
        _reportViewerForm.ShowDialog()
        _reportViewerForm.Dispose()

    End Sub

    ''' <summary>
    ''' Supplies data to nested reports by matching the requested report path. Ids are matched as
    ''' strings against the first value of each parameter, and First throws
    ''' InvalidOperationException if no shift or record matches.
    ''' </summary>
    Public Sub OnSubreportProcessing(ByVal sender As Object, ByVal e As SubreportProcessingEventArgs)
        If e.ReportPath = My.Resources.RPT_SHIFT_TACHORECORDS Then
            Dim _shiftSelected As ReportShift = _r_shiftDataList.First(Function(n) n.Shiftid.ToString = e.Parameters(My.Resources.RPT_SHIFT_ID_PARAM_NAME).Values(0))
            e.DataSources.Add(New ReportDataSource(My.Resources.RPT_SHIFT_TACHORECORDS_RPTDATASOURCE, _shiftSelected.TachoRecords))
        ElseIf e.ReportPath = My.Resources.RPT_TCHORECORD_ACTIVITIES Then
            ' Looks up two levels: first the shift by shift id, then the tacho record inside that
            ' shift by record id.
            Dim _activitySelected As ReportTachoRecord = _r_shiftDataList.First(Function(n) n.Shiftid.ToString = e.Parameters(My.Resources.RPT_SHIFT_ID_PARAM_NAME).Values(0)).TachoRecords.First(Function(n) n.TachoRecordID.ToString = e.Parameters(My.Resources.RPT_TCHORECORD_ID_PARAM_NAME).Values(0))
            ' The same resource string serves as both the report path and the data source name
            ' here.
            e.DataSources.Add(New ReportDataSource(My.Resources.RPT_TCHORECORD_ACTIVITIES, _activitySelected.Activities))
        ElseIf e.ReportPath = My.Resources.RPT_EVENTS_FAULTS Then
            ' The events and faults subreport always gets the whole filtered message list,
            ' whatever its parameters.
            e.DataSources.Add(New ReportDataSource(My.Resources.RPT_EVENTS_FAULTS, _r_AnalysisMessageDataList))
        End If
    End Sub

    ''' <summary>
    ''' Designer initialisation only; the labels stay empty until DriverCardInfo is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
End Class
