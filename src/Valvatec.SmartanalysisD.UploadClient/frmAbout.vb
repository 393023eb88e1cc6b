' Dialog that shows the application version and closes when OK is clicked.
Imports System.Windows.Forms
Imports Valvatec.SmartanalysisD.UploadClient.Library.Properties

Public Class frmAbout


    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' The version text is the resource label followed by Application.ProductVersion.
        VersionLabel.Text = Resources.LABEL_VERSION_FULLTEXT + Application.ProductVersion

    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
