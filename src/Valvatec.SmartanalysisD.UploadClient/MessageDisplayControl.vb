' Shows one message from a MessageInfo in a browser control and lets the user acknowledge it. The
' constructor binds the content and then checks the controller's list of acknowledged ids. The
' acknowledge handler calls the services manager, adds the id to that list and saves it. A control
' built later for the same message therefore opens already locked as read.
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf

Public Class MessageDisplayControl

    Private _msgInfo As MessageInfo

    Public Sub New(ByVal msgInfo As MessageInfo)
        Me.InitializeComponent()
        Me.ContentSplitter.SplitterDistance = Me.ContentSplitter.Height - 30
        _msgInfo = msgInfo
        Me.BindData()
        Me.ReadCheckBox.Text = Library.Properties.Resources.LABEL_HAVE_READ_MESSAGE
        Me.AcknowledgeButton.Text = Library.Properties.Resources.WORD_ACKNOWLEDGE

        ' An id already in the list locks the checkbox and button in the read state.
        If UploadClientApp.Controller.GetDeadLetterRequestIds().Contains(msgInfo.UserMessageId) Then
            Me.ReadCheckBox.Checked = True
            Me.ReadCheckBox.Enabled = False
            Me.AcknowledgeButton.Enabled = False
        End If
    End Sub

    Private Sub BindData()
        Select Case _msgInfo.ContentType
            Case ContentType.Text
                Me.MessageBrowser.Url = New Uri(_msgInfo.MessageText)
            Case ContentType.HTML
                ' Loading a blank page and writing empty text first clears any earlier document
                ' before the new HTML is set.
                Me.MessageBrowser.Navigate("about:blank")
                If Not Me.MessageBrowser.Document Is Nothing Then
                    Me.MessageBrowser.Document.Write(String.Empty)
                End If
                Me.MessageBrowser.DocumentText = _msgInfo.MessageText
        End Select
        ' Messages that need no acknowledgement get the second splitter panel disabled.
        If Not _msgInfo.AcknowledgementRequired Then
            Me.ContentSplitter.Panel2.Enabled = False
        End If
    End Sub

    Private Sub btnAcknowledge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcknowledgeButton.Click
        Dim iUserMessgeID = _msgInfo.UserMessageId
        Dim resp = UploadClientApp.Controller.EnsureServicesManager().AcknowledgeMessage(_msgInfo.UserMessageId)
        ' The controls lock only on a successful response, but the id is recorded and saved either
        ' way.
        If resp.Sucessfull Then
            Me.AcknowledgeButton.Enabled = False
            Me.ReadCheckBox.Enabled = False
        End If
        UploadClientApp.Controller.GetDeadLetterRequestIds().Add(_msgInfo.UserMessageId)
        UploadClientApp.Controller.SaveAcknowloedgedMessages()
    End Sub

    Private Sub chkboxReadMessage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadCheckBox.CheckedChanged
        ' Only a ticked box enables acknowledging.
        Me.AcknowledgeButton.Enabled = Me.ReadCheckBox.Checked
    End Sub

    Private Sub MessageDisplayControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Skipped at a height of 40 or less, for example when minimised.
        If Me.ContentSplitter.Height > 40 Then
            ' Resizing keeps the second panel 40 pixels tall, whereas the constructor sets it to
            ' 30.
            Me.ContentSplitter.SplitterDistance = Me.ContentSplitter.Height - 40
        End If
    End Sub
End Class
