<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VuDownloadSummaryControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VuDownloadSummaryControl))
        Dim GridEX_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Me._uiHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me._uiKryptonSplitContainer = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
        Me._uiGrdFileList = New Janus.Windows.GridEX.GridEX()
        Me._uiDownloadsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me._uiHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._uiHeaderGroup1.Panel.SuspendLayout()
        Me._uiHeaderGroup1.SuspendLayout()
        CType(Me._uiKryptonSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._uiKryptonSplitContainer.Panel1.SuspendLayout()
        Me._uiKryptonSplitContainer.SuspendLayout()
        CType(Me._uiGrdFileList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._uiDownloadsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_uiHeaderGroup1
        '
        resources.ApplyResources(Me._uiHeaderGroup1, "_uiHeaderGroup1")
        Me._uiHeaderGroup1.HeaderVisibleSecondary = False
        Me._uiHeaderGroup1.Name = "_uiHeaderGroup1"
        Me._uiHeaderGroup1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me._uiHeaderGroup1.Panel.Controls.Add(Me._uiKryptonSplitContainer)
        Me._uiHeaderGroup1.ValuesPrimary.Heading = resources.GetString("_uiHeaderGroup1.ValuesPrimary.Heading")
        Me._uiHeaderGroup1.ValuesPrimary.Image = CType(resources.GetObject("_uiHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        '
        '_uiKryptonSplitContainer
        '
        Me._uiKryptonSplitContainer.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me._uiKryptonSplitContainer, "_uiKryptonSplitContainer")
        Me._uiKryptonSplitContainer.Name = "_uiKryptonSplitContainer"
        '
        '_uiKryptonSplitContainer.Panel1
        '
        Me._uiKryptonSplitContainer.Panel1.Controls.Add(Me._uiGrdFileList)
        Me._uiKryptonSplitContainer.Panel2Collapsed = True
        '
        '_uiGrdFileList
        '
        Me._uiGrdFileList.DataSource = Me._uiDownloadsBindingSource
        resources.ApplyResources(GridEX_DesignTimeLayout, "GridEX_DesignTimeLayout")
        Me._uiGrdFileList.DesignTimeLayout = GridEX_DesignTimeLayout
        resources.ApplyResources(Me._uiGrdFileList, "_uiGrdFileList")
        Me._uiGrdFileList.GroupByBoxVisible = False
        Me._uiGrdFileList.Name = "_uiGrdFileList"
        '
        'VuDownloadSummaryControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._uiHeaderGroup1)
        Me.Name = "VuDownloadSummaryControl"
        Me._uiHeaderGroup1.Panel.ResumeLayout(False)
        CType(Me._uiHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._uiHeaderGroup1.ResumeLayout(False)
        Me._uiKryptonSplitContainer.Panel1.ResumeLayout(False)
        CType(Me._uiKryptonSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me._uiKryptonSplitContainer.ResumeLayout(False)
        CType(Me._uiGrdFileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._uiDownloadsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _uiHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents _uiKryptonSplitContainer As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Friend WithEvents _uiGrdFileList As Janus.Windows.GridEX.GridEX
    Friend WithEvents _uiDownloadsBindingSource As System.Windows.Forms.BindingSource
End Class
