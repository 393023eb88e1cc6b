<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessagesForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessagesForm))
        Me.UiTab1 = New Janus.Windows.UI.Tab.UITab()
        Me._uiImageList = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.UiTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UiTab1
        '
        Me.UiTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiTab1.FirstTabOffset = 3
        Me.UiTab1.ImageSize = New System.Drawing.Size(32, 32)
        Me.UiTab1.ItemSize = New System.Drawing.Size(32, 32)
        Me.UiTab1.Location = New System.Drawing.Point(0, 0)
        Me.UiTab1.Name = "UiTab1"
        Me.UiTab1.Size = New System.Drawing.Size(616, 551)
        Me.UiTab1.TabIndex = 1
        Me.UiTab1.VisualStyle = Janus.Windows.UI.Tab.TabVisualStyle.Office2007
        '
        '_uiImageList
        '
        Me._uiImageList.ImageStream = CType(resources.GetObject("_uiImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._uiImageList.TransparentColor = System.Drawing.Color.Transparent
        Me._uiImageList.Images.SetKeyName(0, "ChatRequest_48.png")
        Me._uiImageList.Images.SetKeyName(1, "KeyWarning_48.png")
        Me._uiImageList.Images.SetKeyName(2, "MessageWarning_48.png")
        Me._uiImageList.Images.SetKeyName(3, "MessageError_32.png")
        '
        'MessagesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 551)
        Me.Controls.Add(Me.UiTab1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MessagesForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Messages"
        CType(Me.UiTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UiTab1 As Janus.Windows.UI.Tab.UITab
    Friend WithEvents _uiImageList As System.Windows.Forms.ImageList
End Class
