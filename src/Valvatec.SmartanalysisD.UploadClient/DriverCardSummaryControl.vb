' Shows a driver-card download as a week-by-week grid in one of three layouts (daily records,
' detailed tacho records or driver shifts), and lets the user pick the date, the period and the
' layout. Setting DownloadInfo or calling Refresh runs RefreshForm. RefreshForm fills the header,
' the layout combo and the date picker, then calls SetFixedWeekDates, which asks the download for
' the records in the chosen window and binds them to the current layout. User changes to the date,
' period or layout pass through OnCriteriaChanged, which rebinds the grid and raises
' CriteriaChanged; selecting a tacho record row raises TachoRecordSelected. The shared
' m_IgnoreEvents flag silences the handlers while code changes controls itself, and the update
' methods re-invoke themselves on the control's thread when InvokeRequired.
Imports Valvatec.SmartanalysisD.UploadClient.Library

Public Class DriverCardSummaryControl
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Silences the combo, date, grid-row and selection handlers while code changes controls
    ''' itself, so one programmatic change does not cause a rebind for each control. It is a plain
    ''' Boolean, not a counter. A nested method that sets and clears it, such as UpdateDisplayCombos
    ''' or SetCurrentLayout, therefore leaves it False on return even when its caller had set it
    ''' True.
    ''' </summary>
    Private m_IgnoreEvents As Boolean = False

    ''' <summary>
    ''' The download being shown. Nothing means there is no card, and RefreshForm then shows the
    ''' insert-card prompt. SetFixedWeekDates reads its collections directly, so this field must be
    ''' set before that method runs.
    ''' </summary>
    Private m_DriverCardDownloadInfo As Library.[ReadOnly].DriverCardDownloadInfo = Nothing

    ''' <summary>
    ''' Each holds the week's subset last produced by SetFixedWeekDates for one layout, as bound to
    ''' the matching binding source. ShowInsertCardPrompt sets all three back to Nothing.
    ''' </summary>
    Private m_DriverShifts As Smartanalysis.Dtco.BusinessObjects.DriverShifts = Nothing
    Private m_TachoRecords As Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecords = Nothing
    Private m_DailyRecords As Smartanalysis.Dtco.BusinessObjects.[ReadOnly].DailyRecords = Nothing

    ''' <summary>
    ''' Raised by OnCriteriaChanged after the grid has been rebound. It carries the selected date,
    ''' the fixed week window and the current layout key as DataType.
    ''' </summary>
    Friend Delegate Sub CriteriaChangedHandler(ByVal sender As Object, ByVal e As CriteriaChangedEventArgs)
    Friend Event CriteriaChanged As CriteriaChangedHandler

    ''' <summary>
    ''' Raised through OnTachoRecordSelected when the first selected grid row is a TachoRecord
    ''' record.
    ''' </summary>
    Friend Delegate Sub TachoRecordSelectedHandler(ByVal sender As Object, ByVal e As TachoRecordSelectedEventArgs)
    Friend Event TachoRecordSelected As TachoRecordSelectedHandler

#Region "Ctor."
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    Public Sub Reset()
    End Sub

    ''' <summary>
    ''' Reading gives the key of the grid's current layout, or "CardAndManual" when the grid or its
    ''' layout does not exist yet. Writing goes through SetCurrentLayout, which throws
    ''' ApplicationException for a key the grid has no layout for; it also moves the Show-data-as
    ''' combo to the matching id.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.Browsable(True)> _
    Public Property LayoutKey() As String
        Get
            If Me.uiGridDriverActivities Is Nothing OrElse Me.uiGridDriverActivities.CurrentLayout Is Nothing Then
                Return "CardAndManual"
            End If
            Return Me.uiGridDriverActivities.CurrentLayout.Key
        End Get
        Set(ByVal value As String)
            SetCurrentLayout(value)
        End Set
    End Property

    Public ReadOnly Property SelectedDate() As DateTime
        Get
            Return Me.uiDateDrivingDate.Value
        End Get
    End Property

    Public ReadOnly Property WeekStartDate() As DateTime
        Get
            ' The start of the fixed week that holds the picked date, as computed by
            ' Utilities.GetFixedWeekStart. The window that OnCriteriaChanged passes on begins
            ' here, not on the picked date itself.
            Return Utilities.GetFixedWeekStart(Me.SelectedDate)
        End Get
    End Property

    Public ReadOnly Property WeekEndDate() As DateTime
        Get
            ' Ids 1, 2 and 4 add 7, 14 and 28 days, and id 5 adds one calendar month. Any other
            ' value, including 0 from CInt of an empty selection, falls back to one week. The
            ' result is an exclusive end: SetFixedWeekDates subtracts a day, so id 2 from week
            ' start S covers S through S+13.
            Select Case CInt(Me.uiComboBoxDisplayPeriod.SelectedValue)
                Case 1
                    Return Me.WeekStartDate.AddDays(7)
                Case 2
                    Return Me.WeekStartDate.AddDays(14)
                Case 4
                    Return Me.WeekStartDate.AddDays(28)
                Case 5
                    Return Me.WeekStartDate.AddMonths(1)
                Case Else
                    Return Me.WeekStartDate.AddDays(7)
            End Select
        End Get
    End Property

    Public Property DownloadInfo() As Library.[ReadOnly].DriverCardDownloadInfo
        Get
            Return m_DriverCardDownloadInfo
        End Get
        Set(ByVal value As Library.[ReadOnly].DriverCardDownloadInfo)
            ' The setter hands off to SetDriverCardDownloadInfo_Delegate, so both the field write
            ' and the full RefreshForm happen on the control's thread.
            SetDriverCardDownloadInfo_Delegate(value)
        End Set
    End Property

#Region "SetDriverCardDownloadInfo"

    Private Delegate Sub DriverCardInfoHandler(ByVal value As Library.[ReadOnly].DriverCardDownloadInfo)
    Private Sub SetDriverCardDownloadInfo_Delegate(ByVal value As Library.[ReadOnly].DriverCardDownloadInfo)
        ' Invoke is synchronous, so a caller on another thread returns only after the control has
        ' been refreshed with the new value.
        If Me.InvokeRequired = True Then
            Me.Invoke(New DriverCardInfoHandler(AddressOf SetDriverCardDownloadInfo_Delegate), New Object() {value})
        Else
            m_DriverCardDownloadInfo = value
            RefreshForm()
        End If
    End Sub

#End Region

    Private Delegate Sub CardHolderHandler(ByVal firstNames As String, ByVal surname As String, ByVal cardNum As String)
    Public Sub SetCardHolder(ByVal firstNames As String, ByVal surname As String, ByVal cardNum As String)
        If Me.InvokeRequired = True Then
            Me.Invoke(New CardHolderHandler(AddressOf SetCardHolder), New Object() {firstNames, surname, cardNum})
        Else
            ' The resource format receives the surname as {0}, the first names as {1} and the card
            ' number as {2}.
            Me.HeaderGroup.ValuesPrimary.Heading = String.Format(My.Resources.LABEL_DRIVER_SUMMARY, surname, firstNames, cardNum)
            Me.HeaderGroup.ValuesPrimary.Description = Library.Properties.Resources.MSG_CARD_HOLDER_NAME_AND_NUMBER
        End If
    End Sub

#Region "UpdateDisplayCombos"

    ''' <summary>
    ''' Rebuilds the Show-data-as combo so it offers only views the download has data for. Id 1
    ''' needs TachoRecords and id 3 needs DriverShifts. Id 2 is offered when DailyRecords is present
    ''' or when there is no download at all. It then selects the id for the grid's current layout
    ''' key, so the combo and the grid agree.
    ''' </summary>
    Private Sub UpdateDisplayCombos()
        If Me.InvokeRequired = True Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf UpdateDisplayCombos))
        Else
            ' Temporarily ignore control events so that we don't re-fetch data each time the combo values change.
            Me.m_IgnoreEvents = True

            Me.uiComboBoxShowDataAs.Items.Clear()

            If Me.DownloadInfo IsNot Nothing AndAlso Me.DownloadInfo.TachoRecords IsNot Nothing Then
                Me.uiComboBoxShowDataAs.Items.Add(Library.Properties.Resources.LABEL_TACHO_RECORDS, 1)
            End If
            If Me.DownloadInfo Is Nothing OrElse Me.DownloadInfo.DailyRecords IsNot Nothing Then
                Me.uiComboBoxShowDataAs.Items.Add(Library.Properties.Resources.LABEL_DAILY_RECORDS, 2)
            End If
            If Me.DownloadInfo IsNot Nothing AndAlso Me.DownloadInfo.DriverShifts IsNot Nothing Then
                Me.uiComboBoxShowDataAs.Items.Add(Library.Properties.Resources.LABEL_SHIFTS, 3)
            End If

            Me.uiComboBoxShowDataAs.SelectedValue = DisplayDataTypeStringToId(Me.LayoutKey)

            ' This clears the flag even when RefreshForm had set it, so the rest of RefreshForm
            ' runs with the handlers live.
            Me.m_IgnoreEvents = False
        End If
    End Sub

#End Region

#Region "OnCriteriaChanged"

    ''' <summary>
    ''' All user changes of date, period or layout come through here. With no download it only
    ''' refreshes, which ends in the insert-card prompt. Otherwise it rebinds the grid for the
    ''' window WeekStartDate to WeekEndDate and raises CriteriaChanged with the same values.
    ''' </summary>
    Private Sub OnCriteriaChanged()
        If Me.InvokeRequired = True Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf OnCriteriaChanged))
        Else
            If Me.DownloadInfo Is Nothing Then
                RefreshForm()
            Else
                ' The grid is rebound before the event is raised, so CriteriaChanged handlers
                ' already see the grid holding the new window.
                SetFixedWeekDates(WeekStartDate, WeekEndDate)
                Dim eventArgs As New CriteriaChangedEventArgs()
                eventArgs.SelectedDate = SelectedDate
                eventArgs.FixedWeekStartDate = WeekStartDate
                eventArgs.FixedWeekEndDate = WeekEndDate
                eventArgs.DataType = Me.LayoutKey
                RaiseEvent CriteriaChanged(Me, eventArgs)
            End If
        End If
    End Sub

#End Region

    Protected Sub OnTachoRecordSelected(ByVal e As TachoRecordSelectedEventArgs)
        RaiseEvent TachoRecordSelected(Me, e)
    End Sub

#Region "RefreshForm"

    ''' <summary>
    ''' Rebuilds the whole control from m_DriverCardDownloadInfo. With no download, or with
    ''' IsValidActivityData False, it shows the insert-card prompt and stops. Otherwise it enables
    ''' the date and period pickers, chooses the layout, refills the combo and the header, sets the
    ''' picker's range and value from AllDates, and binds the first week through SetFixedWeekDates.
    ''' </summary>
    Private Sub RefreshForm()
        If Me.InvokeRequired = True Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf RefreshForm))
        Else
            ' Temporarily ignore control events so that we don't re-fetch data each time the combo values change.
            Me.m_IgnoreEvents = True

            Me.m_DriverCardDownloadInfo = Me.DownloadInfo
            If Me.m_DriverCardDownloadInfo Is Nothing OrElse Me.m_DriverCardDownloadInfo.IsValidActivityData = False Then
                ShowInsertCardPrompt()
                ' The early exit must clear the flag itself, because the normal path only clears
                ' it at the end.
                Me.m_IgnoreEvents = False
                Exit Sub
            End If
            Me.uiDateDrivingDate.Enabled = True
            Me.uiComboBoxDisplayPeriod.Enabled = True

            ' Without tacho records, the daily-record layout is forced through SetCurrentLayout
            ' and the layout combo is locked.
            If Me.DownloadInfo.TachoRecords Is Nothing Then
                Me.LayoutKey = "CardAndManual"
                Me.uiComboBoxShowDataAs.Enabled = False
            Else
                Me.uiComboBoxShowDataAs.Enabled = True
            End If
            UpdateDisplayCombos()


            SetCardHolder(Me.m_DriverCardDownloadInfo.CardHolderFirstNames, Me.m_DriverCardDownloadInfo.CardHolderSurname, Me.m_DriverCardDownloadInfo.CardNumber)

            Dim startDate As DateTime
            Dim endDate As DateTime
            ' AllDates is read as sorted ascending. Index 0 becomes the picker minimum, and the
            ' last index becomes the maximum and the source of the week shown first.
            If Me.m_DriverCardDownloadInfo.AllDates IsNot Nothing AndAlso Me.m_DriverCardDownloadInfo.AllDates.Length > 0 Then
                ' The first window is the fixed week holding the latest recorded date, so the
                ' newest data shows first. endDate lies seven days on and is an exclusive bound.
                startDate = Utilities.GetFixedWeekStart(Me.m_DriverCardDownloadInfo.AllDates(Me.m_DriverCardDownloadInfo.AllDates.Length - 1))
                endDate = startDate.AddDays(7)

                Me.uiDateDrivingDate.DropDownCalendar.BoldedDates = Me.m_DriverCardDownloadInfo.AllDates
                Me.uiDateDrivingDate.MaxDate = Date.Today
                Me.uiDateDrivingDate.MinDate = Me.m_DriverCardDownloadInfo.AllDates(0)
                Me.uiDateDrivingDate.MaxDate = Me.m_DriverCardDownloadInfo.AllDates(Me.m_DriverCardDownloadInfo.AllDates.Length - 1)
                ' Comparing Ticks keeps the later of the week start and MinDate, so the picker is
                ' clamped when the week start falls before the first recorded date. For example,
                ' if AllDates(0) is two days after the computed week start, the picker shows
                ' AllDates(0) while the grid still binds from the week start.
                Me.uiDateDrivingDate.Value = New DateTime(Math.Max(startDate.Ticks, Me.uiDateDrivingDate.MinDate.Ticks))
            Else
                ' With no recorded dates, the window is the fixed week of today and the picker is
                ' pinned to today.
                startDate = Utilities.GetFixedWeekStart(Date.Today)
                endDate = startDate.AddDays(7)

                ' The bolded-dates list gets a one-element array that holds the default DateTime.
                Dim specialDates(0) As DateTime
                Me.uiDateDrivingDate.MaxDate = Date.Today
                Me.uiDateDrivingDate.MinDate = Date.Today
                Me.uiDateDrivingDate.DropDownCalendar.BoldedDates = specialDates
            End If

            ' Binds the grid for the window computed above, using whichever layout is current now.
            SetFixedWeekDates(startDate, endDate)

            m_IgnoreEvents = False
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Maps an activity change to an image index for the activity column: 0 for drive, 1 for
    ''' availability, 3 for work, and 2 for rest, assumed rest and any other activity. An Unknown
    ''' driving status overrides the activity, so a Drive change with Unknown status gets 2, not 0.
    ''' </summary>
    Private Function GetDrivingStatusIndex(ByVal activity As DigitalTachograph.Entities.ActivityChangeInfo.ActivityType, ByVal drivingStatus As DigitalTachograph.Entities.ActivityChangeInfo.DrivingStatusInfo) As Integer
        If drivingStatus = DigitalTachograph.Entities.ActivityChangeInfo.DrivingStatusInfo.Unknown Then
            Return 2
        End If
        Select Case activity
            Case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.Drive
                Return 0
            Case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.Availability
                Return 1
            Case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.Rest
                Return 2
            Case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.RestAssumed
                Return 2
            Case DigitalTachograph.Entities.ActivityChangeInfo.ActivityType.Work
                Return 3
        End Select
        Return 2
    End Function

    Private Sub DriverCardSummaryControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts the picker a week back and the period combo on its first item. If ValueChanged
        ' fires here while there is no download, OnCriteriaChanged falls through to RefreshForm
        ' and so to the insert-card prompt.
        uiDateDrivingDate.Value = Date.Now.AddDays(-7)
        uiComboBoxDisplayPeriod.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Formats minute counts as hours and minutes as each grid row loads. Group footers of the
    ''' Detailed and CardAndManual layouts hold summed minute values, which are parsed and
    ''' reformatted. Record rows take their minutes from the bound object, with the branch chosen by
    ''' current layout and object type. ActivityChangeInfo rows get an activity image instead.
    ''' </summary>
    Private Sub uiGridDriverActivities_LoadingRow(ByVal sender As Object, ByVal e As Janus.Windows.GridEX.RowLoadEventArgs) Handles uiGridDriverActivities.LoadingRow
        If m_IgnoreEvents Then
            Exit Sub
        End If

        ' When a cell value is not a number, TryParse leaves that total at 0, so the column counts
        ' as zero in the derived totals below.
        If e.Row.RowType = Janus.Windows.GridEX.RowType.GroupFooter Then
            Select Case uiGridDriverActivities.CurrentLayout.Key
                Case "Detailed"
                    Dim totalDriveMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALDRIVETIME).Value.ToString(), totalDriveMinutes) Then
                        e.Row.Cells.Item(COL_TOTALDRIVETIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalDriveMinutes))
                    End If

                    Dim totalWorkMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALWORKTIME).Value.ToString(), totalWorkMinutes) Then
                        e.Row.Cells.Item(COL_TOTALWORKTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalWorkMinutes))
                    End If

                    Dim totalBreakTime As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALPOATIME).Value.ToString(), totalBreakTime) Then
                        e.Row.Cells.Item(COL_TOTALPOATIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalBreakTime))
                    End If

                    Dim totalRestMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALRESTTIME).Value.ToString(), totalRestMinutes) Then
                        e.Row.Cells.Item(COL_TOTALRESTTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalRestMinutes))
                    End If

                    ' Non-rest is drive plus work, and overall activity adds rest and break (POA)
                    ' minutes to that. For example, drive 90, work 30, POA 15 and rest 600 give
                    ' 120 and 735.
                    e.Row.Cells.Item(COL_TOTALNONRESTTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalDriveMinutes + totalWorkMinutes))
                    e.Row.Cells.Item(COL_TOTALACTIVITYTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalRestMinutes + totalDriveMinutes + totalBreakTime + totalWorkMinutes))
                    Exit Sub

                Case "CardAndManual"
                    Dim totalDriveMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALDRIVETIME).Value.ToString(), totalDriveMinutes) Then
                        e.Row.Cells.Item(COL_TOTALDRIVETIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalDriveMinutes))
                    End If

                    Dim totalRestMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALRESTTIME).Value.ToString(), totalRestMinutes) Then
                        e.Row.Cells.Item(COL_TOTALRESTTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalRestMinutes))
                    End If

                    Dim totalBreakMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALPOATIME).Value.ToString(), totalBreakMinutes) Then
                        e.Row.Cells.Item(COL_TOTALPOATIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalBreakMinutes))
                    End If

                    Dim totalWorkMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALWORKTIME).Value.ToString(), totalWorkMinutes) Then
                        e.Row.Cells.Item(COL_TOTALWORKTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalWorkMinutes))
                    End If

                    Dim totalAvailabilityMinutes As Decimal
                    If Decimal.TryParse(e.Row.Cells.Item(COL_TOTALAVAILABILITYTIME).Value.ToString(), totalAvailabilityMinutes) Then
                        e.Row.Cells.Item(COL_TOTALAVAILABILITYTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalAvailabilityMinutes))
                    End If

                    ' Availability minutes are shown but left out of both derived totals.
                    e.Row.Cells.Item(COL_TOTALNONRESTTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalDriveMinutes + totalWorkMinutes))
                    e.Row.Cells.Item(COL_TOTALACTIVITYTIME).Text = Utilities.GetMinsAsHoursAndMins(CInt(totalRestMinutes + totalDriveMinutes + totalBreakMinutes + totalWorkMinutes))
                    Exit Sub
            End Select

        ElseIf uiGridDriverActivities.CurrentLayout.Equals(uiGridDriverActivities.Layouts("Detailed")) AndAlso e.Row.DataRow.GetType() Is GetType(Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord) Then
            ' Detailed layout rows are bound to TachoRecord. Each cell is checked for Nothing, so
            ' a column is filled only if the layout has it.
            Dim dataRecord As Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord = TryCast(e.Row.DataRow, Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord)
            If dataRecord IsNot Nothing Then
                Dim cell As Janus.Windows.GridEX.GridEXCell = Nothing

                cell = e.Row.Cells.Item(COL_TOTALWORKTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalWorkMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALPOATIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalPoaMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALDRIVETIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALRESTTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalRestMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALNONRESTTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALACTIVITYTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes + dataRecord.TotalPoaMinutes + dataRecord.TotalRestMinutes)
                End If
            End If

        ElseIf uiGridDriverActivities.CurrentLayout.Equals(uiGridDriverActivities.Layouts("CardAndManual")) AndAlso e.Row.DataRow.GetType() Is GetType(Smartanalysis.Dtco.BusinessObjects.[ReadOnly].DailyRecord) Then
            ' CardAndManual record rows are DailyRecord objects.
            Dim dataRecord As Smartanalysis.Dtco.BusinessObjects.[ReadOnly].DailyRecord = TryCast(e.Row.DataRow, Smartanalysis.Dtco.BusinessObjects.[ReadOnly].DailyRecord)
            If dataRecord IsNot Nothing Then
                Dim cell As Janus.Windows.GridEX.GridEXCell = Nothing
                ' A day with no card record keeps only its date; every other cell is blanked
                ' instead of showing zero durations.
                If dataRecord.CardDailyRecord Is Nothing Then
                    For Each cell In e.Row.Cells
                        If cell IsNot e.Row.Cells.Item(COL_ACTIVITYDATE) Then
                            cell.Text = String.Empty
                        End If
                    Next
                Else
                    cell = e.Row.Cells.Item(COL_TOTALWORKTIME)
                    If cell IsNot Nothing Then
                        cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalWorkMinutes)
                    End If

                    cell = e.Row.Cells.Item(COL_TOTALPOATIME)
                    If cell IsNot Nothing Then
                        cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalPoaMinutes)
                    End If

                    cell = e.Row.Cells.Item(COL_TOTALDRIVETIME)
                    If cell IsNot Nothing Then
                        cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes)
                    End If

                    cell = e.Row.Cells.Item(COL_TOTALRESTTIME)
                    If cell IsNot Nothing Then
                        cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalRestMinutes)
                    End If

                    cell = e.Row.Cells.Item(COL_TOTALAVAILABILITYTIME)
                    If cell IsNot Nothing Then
                        ' The availability column is filled from TotalUnknownMinutes.
                        cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalUnknownMinutes)
                    End If

                    cell = e.Row.Cells.Item(COL_TOTALNONRESTTIME)
                    If cell IsNot Nothing Then
                        cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes)
                    End If

                    cell = e.Row.Cells.Item(COL_TOTALACTIVITYTIME)
                    If cell IsNot Nothing Then
                        cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes + dataRecord.TotalPoaMinutes + dataRecord.TotalRestMinutes)
                    End If
                End If
            End If

        ElseIf uiGridDriverActivities.CurrentLayout.Equals(uiGridDriverActivities.Layouts("DriverShifts")) AndAlso e.Row.DataRow.GetType() Is GetType(Smartanalysis.Dtco.BusinessObjects.DriverShift) Then
            ' Shift rows in the DriverShifts layout use DriverShift, whose POA property is spelled
            ' TotalPOAMinutes.
            Dim dataRecord As Smartanalysis.Dtco.BusinessObjects.DriverShift = TryCast(e.Row.DataRow, Smartanalysis.Dtco.BusinessObjects.DriverShift)
            If dataRecord IsNot Nothing Then
                Dim cell As Janus.Windows.GridEX.GridEXCell = Nothing

                cell = e.Row.Cells.Item(COL_TOTALWORKTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalWorkMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALPOATIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalPOAMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALDRIVETIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALRESTTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalRestMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALNONRESTTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALACTIVITYTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes + dataRecord.TotalPOAMinutes + dataRecord.TotalRestMinutes)
                End If
            End If

        ElseIf uiGridDriverActivities.CurrentLayout.Equals(uiGridDriverActivities.Layouts("DriverShifts")) AndAlso e.Row.DataRow.GetType() Is GetType(Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord) Then
            ' TachoRecord rows can also appear under the DriverShifts layout, and they get the
            ' same formatting as in Detailed.
            Dim dataRecord As Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord = TryCast(e.Row.DataRow, Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord)
            If dataRecord IsNot Nothing Then
                Dim cell As Janus.Windows.GridEX.GridEXCell = Nothing

                cell = e.Row.Cells.Item(COL_TOTALWORKTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalWorkMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALPOATIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalPoaMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALDRIVETIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALRESTTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalRestMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALNONRESTTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes)
                End If

                cell = e.Row.Cells.Item(COL_TOTALACTIVITYTIME)
                If cell IsNot Nothing Then
                    cell.Text = Utilities.GetMinsAsHoursAndMins(dataRecord.TotalDriveMinutes + dataRecord.TotalWorkMinutes + dataRecord.TotalPoaMinutes + dataRecord.TotalRestMinutes)
                End If
            End If

        ElseIf e.Row.DataRow.GetType() Is GetType(Smartanalysis.Dtco.BusinessObjects.ActivityChangeInfo) Then
            ' Activity change rows get only an image, using the index from GetDrivingStatusIndex.
            Dim changeInfo As Smartanalysis.Dtco.BusinessObjects.ActivityChangeInfo = TryCast(e.Row.DataRow, Smartanalysis.Dtco.BusinessObjects.ActivityChangeInfo)
            e.Row.Cells.Item(COL_ACTIVITY).ImageIndex = GetDrivingStatusIndex(changeInfo.Activity, changeInfo.DrivingStatus)
        End If
    End Sub

    ''' <summary>
    ''' Switches the grid to the layout for the chosen id (1 Detailed, 2 CardAndManual, 3
    ''' DriverShifts), then rebinds through OnCriteriaChanged. The layout's DataSource is cleared
    ''' before it becomes current. The switch must come before OnCriteriaChanged, because
    ''' SetFixedWeekDates picks its collection from LayoutKey, which reads the current layout.
    ''' </summary>
    Private Sub OnShowDataAsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiComboBoxShowDataAs.SelectedIndexChanged
        If m_IgnoreEvents Then
            Exit Sub
        End If

        Select Case CInt(Me.uiComboBoxShowDataAs.SelectedValue)
            Case 1
                uiGridDriverActivities.Layouts("Detailed").DataSource = Nothing
                uiGridDriverActivities.Layouts("Detailed").IsCurrentLayout = True

            Case 2
                uiGridDriverActivities.Layouts("CardAndManual").DataSource = Nothing
                uiGridDriverActivities.Layouts("CardAndManual").IsCurrentLayout = True

            Case 3
                uiGridDriverActivities.Layouts("DriverShifts").DataSource = Nothing
                uiGridDriverActivities.Layouts("DriverShifts").IsCurrentLayout = True
        End Select
        OnCriteriaChanged()
    End Sub

    ''' <summary>
    ''' Period and date changes need no layout work; they only recompute the window and rebind.
    ''' </summary>
    Private Sub OnComboBoxDisplayPeriodChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiComboBoxDisplayPeriod.SelectedIndexChanged
        If Not m_IgnoreEvents Then
            OnCriteriaChanged()
        End If
    End Sub

    Private Sub OnCriteriaDateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiDateDrivingDate.ValueChanged
        If Not m_IgnoreEvents Then
            OnCriteriaChanged()
        End If
    End Sub

    ''' <summary>
    ''' Only the first selected item counts, and only a record row whose object is a TachoRecord
    ''' raises TachoRecordSelected. Group rows, daily records, shifts and activity changes are
    ''' ignored.
    ''' </summary>
    Private Sub uiGridDriverActivities_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uiGridDriverActivities.SelectionChanged
        If m_IgnoreEvents Then
            Exit Sub
        End If

        Dim selectedItems As Janus.Windows.GridEX.GridEXSelectedItemCollection = Me.uiGridDriverActivities.SelectedItems
        If selectedItems Is Nothing OrElse selectedItems.Count = 0 Then
            Exit Sub
        Else
            Dim selectedRow As Janus.Windows.GridEX.GridEXRow = selectedItems.Item(0).GetRow()
            If selectedRow.RowType = Janus.Windows.GridEX.RowType.Record AndAlso selectedRow.DataRow.GetType() Is GetType(Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord) Then
                Dim selectedRecord As Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord = TryCast(selectedRow.DataRow, Smartanalysis.Dtco.BusinessObjects.[ReadOnly].TachoRecord)
                Dim tachoRecordSelectedEventArgs As New TachoRecordSelectedEventArgs

                tachoRecordSelectedEventArgs.Cnum = selectedRecord.Cnum
                tachoRecordSelectedEventArgs.DrivingDate = selectedRecord.DrivingDateTime
                OnTachoRecordSelected(tachoRecordSelectedEventArgs)
            End If
        End If
    End Sub

    ' Convert from our layout names to the selected item Id's used by the DisplayDataTypeComboxBax.
    Private Function DisplayDataTypeStringToId(ByVal displayDataType As String) As Integer
        ' "Detailed" gives 1, the key in LAYOUT_DRIVERSHIFTS gives 3, and any other key gives 2.
        Select Case displayDataType
            ' These ids match the values UpdateDisplayCombos gives the combo items and the cases
            ' OnShowDataAsChanged switches on.
            Case "Detailed"
                Return 1
            Case LAYOUT_DRIVERSHIFTS
                Return 3
            Case Else
                Return 2
        End Select

    End Function

    ''' <summary>
    ''' Makes the named layout current and moves the combo to its id. An unknown key throws before
    ''' anything is changed.
    ''' </summary>
    Private Sub SetCurrentLayout(ByVal layout As String)
        If Me.InvokeRequired = True Then
            Me.Invoke(New LayoutKeyHandler(AddressOf SetCurrentLayout), New Object() {layout})
        Else
            ' Check that the layout is one of our accepted values.
            If Me.uiGridDriverActivities.Layouts.Contains(layout) = False Then
                Throw New ApplicationException(String.Format("{0} is not a valid layout for DriverCardSummaryControl", layout))
            End If

            ' Don't alter the layout if it's already the required value - changing the current layout makes the grid flicker.
            Dim selectedLayout As Janus.Windows.GridEX.GridEXLayout = Me.uiGridDriverActivities.CurrentLayout
            If selectedLayout Is Nothing OrElse selectedLayout.Key.Equals(layout) = False Then
                ' Forcing an update of the combo to keep it in sync with the
                ' current layout has raised an event to change the layout. 
                ' - This causes flicker and updates to the data every time combo window
                ' is activated. 
                ' - Setting the selected layout manually is a workaround until
                ' we find the root cause and if necessary fix it later.
                m_IgnoreEvents = True
                Me.uiGridDriverActivities.CurrentLayout = Me.uiGridDriverActivities.Layouts.Item(layout)
                m_IgnoreEvents = False
            End If
            ' The combo is set even when the layout was already current, so it matches the layout
            ' in either case.
            Me.uiComboBoxShowDataAs.SelectedValue = DisplayDataTypeStringToId(layout)
        End If
    End Sub

    Private Delegate Sub LayoutKeyHandler(ByVal layout As String)

    ''' <summary>
    ''' Puts the control in its no-card state. It sets the default heading with the insert-card
    ''' subheading and empties the cached collections and all three binding sources. It unbinds
    ''' every layout, disables the date and period pickers, and refetches the grid so no old rows
    ''' remain.
    ''' </summary>
    Public Sub ShowInsertCardPrompt()
        If Me.InvokeRequired = True Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ShowInsertCardPrompt))
        Else
            m_IgnoreEvents = True

            Me.HeaderGroup.ValuesPrimary.Heading = String.Empty ' Default heading will be displayed
            Me.HeaderGroup.ValuesPrimary.Description = Library.Properties.Resources.MSG_INSERT_DRIVER_CARD_SUBHEAD

            m_DailyRecords = Nothing
            m_DriverShifts = Nothing
            m_TachoRecords = Nothing

            Me.uiBindingSourceDailyRecords.Clear()
            Me.uiBindingSourceTachoRecords.Clear()
            Me.uiBindingSourceShifts.Clear()

            ' This is a workaround.
            Me.uiGridDriverActivities.Layouts.Item("DriverShifts").DataSource = Nothing
            Me.uiGridDriverActivities.Layouts.Item("CardAndManual").DataSource = Nothing
            Me.uiGridDriverActivities.Layouts.Item("Detailed").DataSource = Nothing

            uiDateDrivingDate.Enabled = False
            uiComboBoxDisplayPeriod.Enabled = False

            ' Refetch makes the grid reload from its now empty sources.
            uiGridDriverActivities.Refetch()

            m_IgnoreEvents = False
        End If
    End Sub

    ''' <summary>
    ''' After the base repaint, it rebuilds everything through RefreshForm, so Refresh also rebinds
    ''' the current week.
    ''' </summary>
    Public Overrides Sub Refresh()
        If Me.InvokeRequired = True Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf Refresh))
            Exit Sub
        Else
            MyBase.Refresh()
            RefreshForm()
        End If


    End Sub

    ''' <summary>
    ''' Asks the download for the records of the current layout's kind from startDate to the day
    ''' before endDate. It stores them in the matching field and binds the layout to the result.
    ''' endDate is exclusive: for a one-week window S to S+7, the query runs S through S+6. The
    ''' download must be set; RefreshForm and OnCriteriaChanged check it before calling here.
    ''' </summary>
    Private Sub SetFixedWeekDates(ByVal startDate As DateTime, ByVal endDate As DateTime)
        If Me.InvokeRequired = True Then
            Me.Invoke(New WeekRangeHandler(AddressOf SetFixedWeekDates), New Object() {startDate, endDate})
            Exit Sub
        End If

        Select Case Me.LayoutKey
            Case "CardAndManual"
                m_DailyRecords = Me.m_DriverCardDownloadInfo.DailyRecords.GetDailyRecordsForFixedWeek(startDate, endDate.AddDays(-1))
                Me.uiBindingSourceDailyRecords.DataSource = m_DailyRecords
                ' The data member names a property of the returned collection, which the layout
                ' binds to through the binding source.
                Me.uiGridDriverActivities.Layouts("CardAndManual").SetDataBinding(Me.uiBindingSourceDailyRecords, "DailyRecordsForFixedWeek")

            Case "DriverShifts"
                m_DriverShifts = Me.m_DriverCardDownloadInfo.DriverShifts.GetDriverShiftsForFixedWeek(startDate, endDate.AddDays(-1))
                Me.uiBindingSourceShifts.DataSource = m_DriverShifts
                Me.uiGridDriverActivities.Layouts("DriverShifts").SetDataBinding(Me.uiBindingSourceShifts, "DriverShiftsForFixedWeek")

            Case "Detailed"
                m_TachoRecords = Me.m_DriverCardDownloadInfo.TachoRecords.GetTachoRecordsForFixedWeek(startDate, endDate.AddDays(-1))

                Me.uiBindingSourceTachoRecords.DataSource = m_TachoRecords
                Me.uiGridDriverActivities.Layouts("Detailed").SetDataBinding(Me.uiBindingSourceTachoRecords, "TachoRecordsForFixedWeek")
        End Select

        ' Refetch reloads the rows, so the LoadingRow formatting runs on the new data.
        Me.uiGridDriverActivities.Refetch()
    End Sub

    Private Delegate Sub WeekRangeHandler(ByVal startDate As DateTime, ByVal endDate As DateTime)

End Class
