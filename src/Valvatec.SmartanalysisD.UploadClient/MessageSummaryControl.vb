' Shows the controller's messages in a grid and sets each row's status and export icons. On
' double-click it opens a modal message form, pausing the parent DownloadForm's message timer
' while the form is open. RefreshMessages rebinds the grid to a fresh list from the controller and
' selects the first row.
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf
Imports Janus.Windows.GridEX

Public Class MessageSummaryControl


    Public Property Messages As List(Of MessageInfo) = Nothing

    Private _currentMessageForm As New MessagesForm


    Private Sub MessageSummaryControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The grid is bound here only if a caller set Messages before the control loaded.
        ' Otherwise the grid stays empty until RefreshMessages runs.
        If Messages IsNot Nothing Then
            MessageBindingSource.DataSource = UploadClientApp.Controller.GetMessages()
        End If
    End Sub

    Public Sub RefreshMessages()
        MessageBindingSource.DataSource = UploadClientApp.Controller.GetMessages()

        MessageGrid.Refresh()
        ' Row 0 is selected only when the grid has rows. Refetch then reloads that row's data.
        If MessageGrid.RowCount > 0 Then
            MessageGrid.Row = 0
            MessageGrid.Refetch()
        End If
    End Sub

    Private Sub MessageGrid_LoadingRow(sender As Object, e As RowLoadEventArgs) Handles MessageGrid.LoadingRow

        Dim row = CType(e.Row.DataRow, MessageInfo)

        Dim s As New GridEXFormatStyle
        ' The Status value is used directly as an image index, so status 2 shows the third image.
        e.Row.Cells("Status").ImageIndex = CInt(e.Row.Cells("Status").Value)

        If Not UploadClientApp.Controller.UserMessageIdExported.Contains(row.UserMessageId) Then
            ' Index 4 is the fifth image in MessageIcons, the not-exported one. Rows that were
            ' exported keep the default image.
            e.Row.Cells("FileExportStatus").ImageIndex = 4
        End If

    End Sub

    Private Sub MessageGrid_RowDoubleClick(sender As Object, e As Janus.Windows.GridEX.RowActionEventArgs) Handles MessageGrid.RowDoubleClick

        ' The parent form must be a DownloadForm. Its timer stays stopped until ShowDialog
        ' returns.
        CType(FindForm(), DownloadForm)._messageTimer.Stop()
        If Not _currentMessageForm.Visible Then

            ' Each showing gets a newly created form, so nothing carries over from the previous
            ' dialog.
            If (_currentMessageForm IsNot Nothing) Then
                _currentMessageForm.Dispose()
                _currentMessageForm = New MessagesForm
                _currentMessageForm.Messages = New List(Of MessageInfo)()
            End If


            _currentMessageForm.Messages = UploadClientApp.Controller.GetMessages()
            _currentMessageForm.SelectedMessage = CType(e.Row.DataRow, MessageInfo)
            _currentMessageForm.ShowDialog()

            CType(FindForm(), DownloadForm)._messageTimer.Start()
        End If

    End Sub
End Class
