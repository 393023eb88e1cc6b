<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageDisplayControl
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ContentSplitter = New System.Windows.Forms.SplitContainer()
        Me.MessageBrowser = New System.Windows.Forms.WebBrowser()
        Me.ReadCheckBox = New System.Windows.Forms.CheckBox()
        Me.AcknowledgeButton = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.ContentSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentSplitter.Panel1.SuspendLayout()
        Me.ContentSplitter.Panel2.SuspendLayout()
        Me.ContentSplitter.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContentSplitter
        '
        Me.ContentSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentSplitter.Location = New System.Drawing.Point(0, 0)
        Me.ContentSplitter.Name = "SplitContainer1"
        Me.ContentSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ContentSplitter.Panel1
        '
        Me.ContentSplitter.Panel1.Controls.Add(Me.MessageBrowser)
        '
        'ContentSplitter.Panel2
        '
        Me.ContentSplitter.Panel2.Controls.Add(Me.ReadCheckBox)
        Me.ContentSplitter.Panel2.Controls.Add(Me.AcknowledgeButton)
        Me.ContentSplitter.Size = New System.Drawing.Size(574, 584)
        Me.ContentSplitter.SplitterDistance = 544
        Me.ContentSplitter.TabIndex = 0
        '
        'MessageBrowser
        '
        Me.MessageBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageBrowser.Location = New System.Drawing.Point(0, 0)
        Me.MessageBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.MessageBrowser.Name = "WebBrowser"
        Me.MessageBrowser.Size = New System.Drawing.Size(574, 544)
        Me.MessageBrowser.TabIndex = 0
        '
        'ReadCheckBox
        '
        Me.ReadCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReadCheckBox.AutoSize = True
        Me.ReadCheckBox.Location = New System.Drawing.Point(325, 11)
        Me.ReadCheckBox.Name = "chkboxReadMessage"
        Me.ReadCheckBox.Size = New System.Drawing.Size(144, 17)
        Me.ReadCheckBox.TabIndex = 1
        Me.ReadCheckBox.Text = "I have read the message"
        Me.ReadCheckBox.UseVisualStyleBackColor = True
        '
        'AcknowledgeButton
        '
        Me.AcknowledgeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcknowledgeButton.Enabled = False
        Me.AcknowledgeButton.Location = New System.Drawing.Point(475, 8)
        Me.AcknowledgeButton.Name = "btnAcknowledge"
        Me.AcknowledgeButton.Size = New System.Drawing.Size(90, 25)
        Me.AcknowledgeButton.TabIndex = 0
        Me.AcknowledgeButton.Values.Text = "Acknowledge"
        '
        'MessageDisplayControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentSplitter)
        Me.Name = "MessageDisplayControl"
        Me.Size = New System.Drawing.Size(574, 584)
        Me.ContentSplitter.Panel1.ResumeLayout(False)
        Me.ContentSplitter.Panel2.ResumeLayout(False)
        Me.ContentSplitter.Panel2.PerformLayout()
        CType(Me.ContentSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentSplitter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContentSplitter As System.Windows.Forms.SplitContainer
    Friend WithEvents MessageBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents AcknowledgeButton As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ReadCheckBox As System.Windows.Forms.CheckBox

End Class
