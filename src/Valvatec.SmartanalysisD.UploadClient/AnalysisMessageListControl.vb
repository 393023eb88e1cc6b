' Shows analysis messages in a Janus GridEX grid, filtered to a date range and sorted by time, and
' restyles the rows that fall on a chosen day. Setting the from or to date, or calling
' RefreshMessages, rebuilds the list. Setting the highlight date only restyles the rows already
' bound. Rebinding runs on the UI thread and happens only once the control exists. Each row's
' message-type and date cells are rewritten as the row loads.
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf

Public Class AnalysisMessageListControl

    Private _Messages As AnalysisMessage()
    Private _FromDate As Nullable(Of DateTime)
    Private _ToDate As Nullable(Of DateTime)
    Private _highlightDate As Nullable(Of DateTime)

    ''' <summary>
    ''' Setting this does not rebind, so call RefreshMessages or a date setter afterwards.
    ''' </summary>
    Public Property Messages() As AnalysisMessage()
        Get
            Return _Messages
        End Get
        Set(ByVal value As AnalysisMessage())
            _Messages = value
        End Set
    End Property

    Public Sub SetFromDate(ByVal value As Nullable(Of DateTime))
        _FromDate = value
        ReBindData()
    End Sub

    Public Sub SetToDate(ByVal value As Nullable(Of DateTime))
        _ToDate = value
        ReBindData()
    End Sub

    Public Sub SetHighlightDate(ByVal value As Nullable(Of DateTime))
        _highlightDate = value
        ReBindData_Calenderchanged()
    End Sub

    Friend Sub RefreshMessages()
        ReBindData()
    End Sub

    ''' <summary>
    ''' Before the control is created the call is dropped, so dates set earlier take effect only on
    ''' a later rebind. Invoke blocks until the UI thread has finished rebinding.
    ''' </summary>
    Private Sub ReBindData()

        If Me.Created Then
            MessageGrid.Invoke(New MethodInvoker(AddressOf ReBindDataInUIThread))
        End If

    End Sub

    Private Sub ReBindDataInUIThread()
        Dim fromDatetmp As DateTime
        Dim toDatetmp As DateTime

        ' A missing from date means no lower bound, and a missing to date means today. Both ends
        ' are inclusive and compared by calendar day. With from 2 March and to 5 March, a message
        ' at 5 March 23:59 is kept and one at 6 March 00:01 is dropped.
        If _FromDate.HasValue Then
            fromDatetmp = _FromDate.Value
        Else
            fromDatetmp = DateTime.MinValue
        End If

        If _ToDate.HasValue Then
            toDatetmp = _ToDate.Value
        Else
            toDatetmp = DateTime.Now
        End If

        If _Messages IsNot Nothing Then
            ' Detaching first makes the grid drop its old rows before the filtered list is
            ' attached.
            Me.MessageBindingSource.DataSource = Nothing
            Me.MessageBindingSource.DataSource = (From msg In _Messages
                                                 Where msg.MessageDateTime.Value.Date >= fromDatetmp.Date And msg.MessageDateTime.Value.Date <= toDatetmp.Date
                                                 Order By msg.MessageDateTime.Value Ascending
                                                 Select msg).ToList()
        Else
            Me.MessageBindingSource.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Marshals itself onto the UI thread. Rows whose message falls on the highlight day get style
    ''' 1. Other rows revert to style 0 only if they already carry a style.
    ''' </summary>
    Private Sub ReBindData_Calenderchanged()
        If Me.InvokeRequired = False Then
            If _highlightDate.HasValue Then
                Dim analysisMsg As AnalysisMessage = Nothing
                For Each gridExRow As Janus.Windows.GridEX.GridEXRow In MessageGrid.GetDataRows()
                    analysisMsg = TryCast(gridExRow.DataRow, AnalysisMessage)
                    If analysisMsg IsNot Nothing Then
                        If analysisMsg.MessageDateTime.HasValue AndAlso _highlightDate.HasValue Then
                            If analysisMsg.MessageDateTime.Value.Date.Equals(_highlightDate.Value.Date) Then
                                gridExRow.RowStyle = MessageGrid.FormatStyles(1)
                                Continue For
                            End If
                        End If
                        If gridExRow.RowStyle IsNot Nothing Then
                            gridExRow.RowStyle = MessageGrid.FormatStyles(0)
                        End If
                    End If
                Next
            End If
        Else
            Me.Invoke(New MethodInvoker(AddressOf ReBindData_Calenderchanged))
        End If
    End Sub

    Private Sub AnalysisMessageListControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub uiGrdAnalysisMessageList_LoadingRow(ByVal sender As Object, ByVal e As Janus.Windows.GridEX.RowLoadEventArgs) Handles MessageGrid.LoadingRow
        ' The exact-type check also skips subclasses of AnalysisMessage.
        If e.Row IsNot Nothing AndAlso e.Row.DataRow IsNot Nothing AndAlso e.Row.DataRow.GetType() Is GetType(AnalysisMessage) Then
            Dim analysisMsg As AnalysisMessage = TryCast(e.Row.DataRow, AnalysisMessage)
            e.Row.Cells(My.Resources.Resources.GRIDEX_WORKING_PERIOD_MESSAGE_TYPE).Text = Library.Utilities.GetWorkingPeriodMessageType(analysisMsg.WorkingPeriodMessageTypeId)
            ' Type ids 1000 and 1004 keep the grid's own date text; every other id shows
            ' MessageDate in the resource format.
            If analysisMsg.WorkingPeriodMessageTypeId <> 1000 AndAlso analysisMsg.WorkingPeriodMessageTypeId <> 1004 Then
                e.Row.Cells(My.Resources.Resources.GRIDEX_MESSAGE_DATETIME).Text = analysisMsg.MessageDate.Value.ToString(My.Resources.Resources.DATE_TIME_FORMAT)
            End If
        End If
    End Sub
End Class
