Partial Class frmSplashScreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel As Owf.Controls.A1Panel
    Friend WithEvents Logo As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplashScreen))
        Me.Panel = New Owf.Controls.A1Panel()
        Me.Logo = New System.Windows.Forms.PictureBox()
        Me.Panel.SuspendLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'A1Panel1
        '
        Me.Panel.BackColor = System.Drawing.Color.Transparent
        Me.Panel.BorderColor = System.Drawing.Color.Transparent
        Me.Panel.BorderWidth = 0
        Me.Panel.Controls.Add(Me.Logo)
        resources.ApplyResources(Me.Panel, "A1Panel1")
        Me.Panel.GradientEndColor = System.Drawing.Color.Orange
        Me.Panel.GradientStartColor = System.Drawing.Color.OldLace
        Me.Panel.Image = Nothing
        Me.Panel.ImageLocation = New System.Drawing.Point(4, 4)
        Me.Panel.Name = "A1Panel1"
        Me.Panel.RoundCornerRadius = 15
        Me.Panel.ShadowOffSet = 0
        '
        'PictureBox2
        '
        Me.Logo.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Logo, "PictureBox2")
        Me.Logo.Name = "PictureBox2"
        Me.Logo.TabStop = False
        '
        'frmSplashScreen
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.SeaShell
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.Name = "frmSplashScreen"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TransparencyKey = System.Drawing.Color.SeaShell
        Me.Panel.ResumeLayout(False)
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
