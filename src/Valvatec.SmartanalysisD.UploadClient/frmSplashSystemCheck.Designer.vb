Partial Class frmSplashSystemCheck
    Inherits System.Windows.Forms.Form

    'Form-Überschreibungen bereinigen nicht verwendete Komponenten.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents A1Panel1 As Owf.Controls.A1Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents uiChkNotShowAgain As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents VisualStyleManager1 As Janus.Windows.Common.VisualStyleManager
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As Janus.Windows.EditControls.UIButton
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplashSystemCheck))
        Dim JanusColorScheme1 As Janus.Windows.Common.JanusColorScheme = New Janus.Windows.Common.JanusColorScheme()
        Me.A1Panel1 = New Owf.Controls.A1Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.uiChkNotShowAgain = New Janus.Windows.EditControls.UICheckBox()
        Me.VisualStyleManager1 = New Janus.Windows.Common.VisualStyleManager(Me.components)
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnOK = New Janus.Windows.EditControls.UIButton()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.LinkLabel()
        Me.A1Panel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'A1Panel1
        '
        Me.A1Panel1.BackColor = System.Drawing.Color.Transparent
        Me.A1Panel1.BorderColor = System.Drawing.Color.Transparent
        Me.A1Panel1.BorderWidth = 0
        Me.A1Panel1.Controls.Add(Me.PictureBox2)
        Me.A1Panel1.Controls.Add(Me.uiChkNotShowAgain)
        Me.A1Panel1.Controls.Add(Me.label1)
        Me.A1Panel1.Controls.Add(Me.btnOK)
        Me.A1Panel1.Controls.Add(Me.label2)
        Me.A1Panel1.Controls.Add(Me.label3)
        resources.ApplyResources(Me.A1Panel1, "A1Panel1")
        Me.A1Panel1.GradientEndColor = System.Drawing.Color.Orange
        Me.A1Panel1.GradientStartColor = System.Drawing.Color.OldLace
        Me.A1Panel1.Image = Nothing
        Me.A1Panel1.ImageLocation = New System.Drawing.Point(4, 4)
        Me.A1Panel1.Name = "A1Panel1"
        Me.A1Panel1.RoundCornerRadius = 15
        Me.A1Panel1.ShadowOffSet = 0
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'uiChkNotShowAgain
        '
        Me.uiChkNotShowAgain.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.uiChkNotShowAgain, "uiChkNotShowAgain")
        Me.uiChkNotShowAgain.Name = "uiChkNotShowAgain"
        Me.uiChkNotShowAgain.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        Me.uiChkNotShowAgain.VisualStyleManager = Me.VisualStyleManager1
        '
        'VisualStyleManager1
        '
        JanusColorScheme1.HighlightTextColor = System.Drawing.SystemColors.HighlightText
        JanusColorScheme1.Name = "DefaultColorScheme"
        JanusColorScheme1.OfficeCustomColor = System.Drawing.Color.Empty
        JanusColorScheme1.VisualStyle = Janus.Windows.Common.VisualStyle.Office2007
        Me.VisualStyleManager1.ColorSchemes.Add(JanusColorScheme1)
        '
        'label1
        '
        Me.label1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.ForeColor = System.Drawing.Color.White
        Me.label1.Name = "label1"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        Me.btnOK.VisualStyleManager = Me.VisualStyleManager1
        '
        'label2
        '
        Me.label2.BackColor = System.Drawing.Color.Transparent
        Me.label2.CausesValidation = False
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'label3
        '
        Me.label3.BackColor = System.Drawing.Color.Transparent
        Me.label3.CausesValidation = False
        resources.ApplyResources(Me.label3, "label3")
        Me.label3.Name = "label3"
        '
        'frmSplashSystemCheck
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.SeaShell
        Me.CancelButton = Me.btnOK
        Me.ControlBox = False
        Me.Controls.Add(Me.A1Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplashSystemCheck"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TransparencyKey = System.Drawing.Color.SeaShell
        Me.A1Panel1.ResumeLayout(False)
        Me.A1Panel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
