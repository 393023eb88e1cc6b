' Shows each message in Messages on its own tab, built at load with the header text, a category
' icon and a MessageDisplayControl, and closes the form once no tabs remain. Messages must be set
' before the form loads, and SelectedMessage can optionally pick the tab that starts selected.
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf

Public Class MessagesForm
    Friend Property Messages As List(Of MessageInfo)
    Friend Property SelectedMessage As MessageInfo

    Private Sub MessagesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each msg In Me.Messages
            Dim newTabPage As New Janus.Windows.UI.Tab.UITabPage
            newTabPage.Text = msg.HeaderText
            ' The category's integer value is the image list index, so each category needs an
            ' image at that index.
            newTabPage.Image = Me._uiImageList.Images.Item(CInt(msg.MessageCategory))
            Dim ctrl As New MessageDisplayControl(msg)
            ctrl.Dock = DockStyle.Fill
            newTabPage.Controls.Add(ctrl)
            If Not SelectedMessage Is Nothing Then
                If SelectedMessage.Equals(msg) Then
                    newTabPage.Selected = True
                Else
                    newTabPage.Selected = False
                End If
            End If
            Me.UiTab1.TabPages.Add(newTabPage)
        Next
    End Sub

#Region "Events"
    Private Sub UiTab1_ControlRemoved(sender As System.Object, e As System.Windows.Forms.ControlEventArgs) Handles UiTab1.ControlRemoved
        ' ControlRemoved fires for each removed tab, but only removing the last one closes the
        ' form.
        If Me.UiTab1.TabPages.Count = 0 Then
            Me.Close()
        End If
    End Sub
#End Region

End Class
