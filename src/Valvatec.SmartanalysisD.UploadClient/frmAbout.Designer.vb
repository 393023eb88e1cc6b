Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.OkButton = New Janus.Windows.EditControls.UIButton()
        Me.BannerPanel = New Owf.Controls.A1Panel()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.BannerPanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VersionLabel
        '
        resources.ApplyResources(Me.VersionLabel, "lblVersion")
        Me.VersionLabel.Name = "lblVersion"
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "UiButton1")
        Me.OkButton.Name = "UiButton1"
        Me.OkButton.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.Color.Transparent
        Me.BannerPanel.BorderColor = System.Drawing.Color.Transparent
        Me.BannerPanel.BorderWidth = 0
        Me.BannerPanel.Controls.Add(Me.OkButton)
        Me.BannerPanel.Controls.Add(Me.LogoPictureBox)
        Me.BannerPanel.Controls.Add(Me.VersionLabel)
        Me.BannerPanel.Controls.Add(Me.HeaderLabel)
        resources.ApplyResources(Me.BannerPanel, "A1Panel1")
        Me.BannerPanel.GradientEndColor = System.Drawing.Color.DarkOrange
        Me.BannerPanel.GradientStartColor = System.Drawing.Color.OldLace
        Me.BannerPanel.Image = Nothing
        Me.BannerPanel.ImageLocation = New System.Drawing.Point(4, 4)
        Me.BannerPanel.Name = "A1Panel1"
        Me.BannerPanel.RoundCornerRadius = 1
        Me.BannerPanel.ShadowOffSet = 0
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LogoPictureBox, "PictureBox2")
        Me.LogoPictureBox.Name = "PictureBox2"
        Me.LogoPictureBox.TabStop = False
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.HeaderLabel, "label1")
        Me.HeaderLabel.ForeColor = System.Drawing.Color.White
        Me.HeaderLabel.Name = "label1"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.OkButton
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ControlBox = False
        Me.Controls.Add(Me.BannerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.BannerPanel.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerPanel As Owf.Controls.A1Panel
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As Janus.Windows.EditControls.UIButton
End Class
