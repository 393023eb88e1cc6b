Imports Owf.Controls

Public Class frmSplashSystemCheck
    Public Property UseNotShowAgain() As Boolean
        Get
            Return Me.uiChkNotShowAgain.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Setting this property only shows or hides the checkbox, while reading it returns
            ' whether the box is checked.
            Me.uiChkNotShowAgain.Visible = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        Me.label1.Text = String.Format(My.Resources.System_Check_Form_Text, UploadClientApp.Copyright, Application.ProductVersion.ToString)
    End Sub

    Private Sub label3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles label3.Click
        System.Diagnostics.Process.Start(label3.Text.ToString)
    End Sub
   
End Class
