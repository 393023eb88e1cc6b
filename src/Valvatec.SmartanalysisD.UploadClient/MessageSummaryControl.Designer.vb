<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MessageSummaryControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GridEXLayout1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessageSummaryControl))
        Me.HeaderGroup = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.SplitContainer = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
        Me.MessageGrid = New Janus.Windows.GridEX.GridEX()
        Me.MessageBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.MessageIcons = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.HeaderGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderGroup.Panel.SuspendLayout()
        Me.HeaderGroup.SuspendLayout()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        CType(Me.MessageGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MessageBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HeaderGroup
        '
        Me.HeaderGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderGroup.HeaderVisibleSecondary = False
        Me.HeaderGroup.Location = New System.Drawing.Point(0, 0)
        Me.HeaderGroup.Name = "_uiHeaderGroup1"
        Me.HeaderGroup.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        '
        'HeaderGroup.Panel
        '
        Me.HeaderGroup.Panel.Controls.Add(Me.SplitContainer)
        Me.HeaderGroup.Size = New System.Drawing.Size(921, 430)
        Me.HeaderGroup.TabIndex = 1
        Me.HeaderGroup.ValuesPrimary.Heading = "All Messages"
        Me.HeaderGroup.ValuesPrimary.Image = Nothing
        '
        'SplitContainer
        '
        Me.SplitContainer.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer.Name = "_uiKryptonSplitContainer"
        Me.SplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.MessageGrid)
        Me.SplitContainer.Panel2Collapsed = True
        Me.SplitContainer.Size = New System.Drawing.Size(919, 400)
        Me.SplitContainer.SplitterDistance = 133
        Me.SplitContainer.TabIndex = 1
        '
        'MessageGrid
        '
        Me.MessageGrid.DataSource = Me.MessageBindingSource
        GridEXLayout1.LayoutString = resources.GetString("GridEXLayout1.LayoutString")
        Me.MessageGrid.DesignTimeLayout = GridEXLayout1
        Me.MessageGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageGrid.GroupByBoxVisible = False
        Me.MessageGrid.ImageList = Me.MessageIcons
        Me.MessageGrid.Location = New System.Drawing.Point(0, 0)
        Me.MessageGrid.Name = "_uiGrdMessageList"
        Me.MessageGrid.Size = New System.Drawing.Size(919, 400)
        Me.MessageGrid.TabIndex = 0
        '
        'MessageIcons
        '
        Me.MessageIcons.ImageStream = CType(resources.GetObject("_uiImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.MessageIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.MessageIcons.Images.SetKeyName(0, "MessageStatus_InProgress.png")
        Me.MessageIcons.Images.SetKeyName(1, "MessageStatus_Receitped.png")
        Me.MessageIcons.Images.SetKeyName(2, "MessageStatus_Read.png")
        Me.MessageIcons.Images.SetKeyName(3, "MessageStatus_Unread.png")
        Me.MessageIcons.Images.SetKeyName(4, "MessageStatus_UnreadNotExported.png")
        '
        'MessageSummaryControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.HeaderGroup)
        Me.Name = "MessageSummaryControl"
        Me.Size = New System.Drawing.Size(921, 430)
        Me.HeaderGroup.Panel.ResumeLayout(False)
        CType(Me.HeaderGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderGroup.ResumeLayout(False)
        Me.SplitContainer.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        CType(Me.MessageGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MessageBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HeaderGroup As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents SplitContainer As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Friend WithEvents MessageBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents MessageIcons As System.Windows.Forms.ImageList
    Friend WithEvents MessageGrid As Janus.Windows.GridEX.GridEX
End Class
