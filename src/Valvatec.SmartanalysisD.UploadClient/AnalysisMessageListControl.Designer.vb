<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalysisMessageListControl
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
        Me.components = New System.ComponentModel.Container
        Dim Layout_Level1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnalysisMessageListControl))
        Me.MessageGrid = New Janus.Windows.GridEX.GridEX
        Me.MessageBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.MessageGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MessageBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MessageGrid
        '
        Me.MessageGrid.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.MessageGrid.DataSource = Me.MessageBindingSource
        resources.ApplyResources(Layout_Level1, "Layout_Level1")
        Me.MessageGrid.DesignTimeLayout = Layout_Level1
        resources.ApplyResources(Me.MessageGrid, "uiGrdAnalysisMessageList")
        Me.MessageGrid.GroupByBoxVisible = False
        Me.MessageGrid.Name = "uiGrdAnalysisMessageList"
        '
        'AnalysisMessageListControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MessageGrid)
        Me.Name = "AnalysisMessageListControl"
        CType(Me.MessageGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MessageBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MessageGrid As Janus.Windows.GridEX.GridEX
    Friend WithEvents MessageBindingSource As System.Windows.Forms.BindingSource
End Class
