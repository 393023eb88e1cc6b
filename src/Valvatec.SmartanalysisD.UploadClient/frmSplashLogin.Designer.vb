Partial Class frmSplashLogin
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
    Friend WithEvents ShowDiagnosticsCheckBox As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents StyleManager As Janus.Windows.Common.VisualStyleManager
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend Shadows WithEvents CancelButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents LoginButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents PasswordBox As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents UsernameBox As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplashLogin))
        Dim UiColorScheme2 As Janus.Windows.Common.JanusColorScheme = New Janus.Windows.Common.JanusColorScheme()
        Me.Panel = New Owf.Controls.A1Panel()
        Me.Logo = New System.Windows.Forms.PictureBox()
        Me.ShowDiagnosticsCheckBox = New Janus.Windows.EditControls.UICheckBox()
        Me.StyleManager = New Janus.Windows.Common.VisualStyleManager(Me.components)
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.CancelButton = New Janus.Windows.EditControls.UIButton()
        Me.LoginButton = New Janus.Windows.EditControls.UIButton()
        Me.PasswordBox = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.UsernameBox = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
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
        Me.Panel.Controls.Add(Me.ShowDiagnosticsCheckBox)
        Me.Panel.Controls.Add(Me.HeaderLabel)
        Me.Panel.Controls.Add(Me.CancelButton)
        Me.Panel.Controls.Add(Me.LoginButton)
        Me.Panel.Controls.Add(Me.PasswordBox)
        Me.Panel.Controls.Add(Me.UsernameBox)
        Me.Panel.Controls.Add(Me.UsernameLabel)
        Me.Panel.Controls.Add(Me.PasswordLabel)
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
        'uiChkShowConnectionDiagnostics
        '
        Me.ShowDiagnosticsCheckBox.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ShowDiagnosticsCheckBox, "uiChkShowConnectionDiagnostics")
        Me.ShowDiagnosticsCheckBox.Name = "uiChkShowConnectionDiagnostics"
        Me.ShowDiagnosticsCheckBox.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.ShowDiagnosticsCheckBox.VisualStyleManager = Me.StyleManager
        '
        'VisualStyleManager1
        '
        UiColorScheme2.HighlightTextColor = System.Drawing.SystemColors.HighlightText
        UiColorScheme2.Name = "Valvatec"
        UiColorScheme2.OfficeCustomColor = System.Drawing.Color.Empty
        UiColorScheme2.VisualStyle = Janus.Windows.Common.VisualStyle.Office2000
        Me.StyleManager.ColorSchemes.Add(UiColorScheme2)
        '
        'label1
        '
        Me.HeaderLabel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.HeaderLabel, "label1")
        Me.HeaderLabel.ForeColor = System.Drawing.Color.White
        Me.HeaderLabel.Name = "label1"
        '
        'btnCancel
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CancelButton, "btnCancel")
        Me.CancelButton.Name = "btnCancel"
        Me.CancelButton.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.CancelButton.VisualStyleManager = Me.StyleManager
        '
        'btnLogin
        '
        resources.ApplyResources(Me.LoginButton, "btnLogin")
        Me.LoginButton.Name = "btnLogin"
        Me.LoginButton.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.LoginButton.VisualStyleManager = Me.StyleManager
        '
        'editPassword
        '
        Me.PasswordBox.BackColor = System.Drawing.Color.OldLace
        resources.ApplyResources(Me.PasswordBox, "editPassword")
        Me.PasswordBox.MaxLength = 30
        Me.PasswordBox.Name = "editPassword"
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.TextAlignment = Janus.Windows.GridEX.TextAlignment.Center
        Me.PasswordBox.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.PasswordBox.VisualStyleManager = Me.StyleManager
        '
        'editUsername
        '
        Me.UsernameBox.BackColor = System.Drawing.Color.OldLace
        resources.ApplyResources(Me.UsernameBox, "editUsername")
        Me.UsernameBox.MaxLength = 30
        Me.UsernameBox.Name = "editUsername"
        Me.UsernameBox.TextAlignment = Janus.Windows.GridEX.TextAlignment.Center
        Me.UsernameBox.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.UsernameBox.VisualStyleManager = Me.StyleManager
        '
        'label2
        '
        Me.UsernameLabel.BackColor = System.Drawing.Color.Transparent
        Me.UsernameLabel.CausesValidation = False
        resources.ApplyResources(Me.UsernameLabel, "label2")
        Me.UsernameLabel.Name = "label2"
        '
        'label3
        '
        Me.PasswordLabel.BackColor = System.Drawing.Color.Transparent
        Me.PasswordLabel.CausesValidation = False
        resources.ApplyResources(Me.PasswordLabel, "label3")
        Me.PasswordLabel.Name = "label3"
        '
        'frmSplashLogin
        '
        Me.AcceptButton = Me.LoginButton
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.SeaShell
        MyBase.CancelButton = Me.CancelButton
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplashLogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TransparencyKey = System.Drawing.Color.SeaShell
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
