<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestMessageBoxForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MessageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MessagePanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents CloseButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents CopyButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestMessageBoxForm))
        Me.MessageTextBox = New System.Windows.Forms.TextBox
        Me.MessagePanel = New System.Windows.Forms.Panel
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.CopyButton = New Janus.Windows.EditControls.UIButton
        Me.CloseButton = New Janus.Windows.EditControls.UIButton
        Me.MessagePanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MessageTextBox
        '
        resources.ApplyResources(Me.MessageTextBox, "uiTxtMessage")
        Me.MessageTextBox.Name = "uiTxtMessage"
        Me.MessageTextBox.ReadOnly = True
        '
        'MessagePanel
        '
        Me.MessagePanel.Controls.Add(Me.MessageLabel)
        Me.MessagePanel.Controls.Add(Me.MessageTextBox)
        resources.ApplyResources(Me.MessagePanel, "Panel1")
        Me.MessagePanel.Name = "Panel1"
        '
        'MessageLabel
        '
        resources.ApplyResources(Me.MessageLabel, "uiLblMessage")
        Me.MessageLabel.Name = "uiLblMessage"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CopyButton)
        Me.ButtonPanel.Controls.Add(Me.CloseButton)
        resources.ApplyResources(Me.ButtonPanel, "Panel2")
        Me.ButtonPanel.Name = "Panel2"
        '
        'CopyButton
        '
        resources.ApplyResources(Me.CopyButton, "uiBtnCopyToClipboard")
        Me.CopyButton.Name = "uiBtnCopyToClipboard"
        Me.CopyButton.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CloseButton, "uiBtnClose")
        Me.CloseButton.Name = "uiBtnClose"
        Me.CloseButton.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'TestMessageBoxForm
        '
        Me.AcceptButton = Me.CloseButton
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.CloseButton
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.MessagePanel)
        Me.Name = "TestMessageBoxForm"
        Me.MessagePanel.ResumeLayout(False)
        Me.MessagePanel.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
