<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChooseLocationDialog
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

    Friend WithEvents UiGroupBox As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents OkButton As Janus.Windows.EditControls.UIButton
    Friend Shadows WithEvents CancelButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents SelectLocationLabel As System.Windows.Forms.Label
    Friend WithEvents LocationComboBox As Janus.Windows.EditControls.UIComboBox
    Friend WithEvents DepotsBindingSource As System.Windows.Forms.BindingSource
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChooseLocationDialog))
        Me.UiGroupBox = New Janus.Windows.EditControls.UIGroupBox()
        Me.SelectLocationLabel = New System.Windows.Forms.Label()
        Me.LocationComboBox = New Janus.Windows.EditControls.UIComboBox()
        Me.DepotsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.CancelButton = New Janus.Windows.EditControls.UIButton()
        Me.OkButton = New Janus.Windows.EditControls.UIButton()
        CType(Me.UiGroupBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox.SuspendLayout()
        CType(Me.DepotsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UiGroupBox
        '
        Me.UiGroupBox.BackColor = System.Drawing.SystemColors.Window
        Me.UiGroupBox.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.Panel
        Me.UiGroupBox.Controls.Add(Me.SelectLocationLabel)
        Me.UiGroupBox.Controls.Add(Me.LocationComboBox)
        Me.UiGroupBox.Controls.Add(Me.CancelButton)
        Me.UiGroupBox.Controls.Add(Me.OkButton)
        resources.ApplyResources(Me.UiGroupBox, "UiGroupBox1")
        Me.UiGroupBox.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.UiGroupBox.Name = "UiGroupBox1"
        Me.UiGroupBox.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'SelectLocationLabel
        '
        Me.SelectLocationLabel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.SelectLocationLabel, "uiLblSelectLocation")
        Me.SelectLocationLabel.Name = "uiLblSelectLocation"
        '
        'LocationComboBox
        '
        Me.LocationComboBox.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Me.LocationComboBox.DataSource = Me.DepotsBindingSource
        Me.LocationComboBox.DisplayMember = "Name"
        resources.ApplyResources(Me.LocationComboBox, "uiCboLocationList")
        Me.LocationComboBox.Name = "uiCboLocationList"
        Me.LocationComboBox.ValueMember = "DepotId"
        Me.LocationComboBox.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'DepotsBindingSource
        '
        Me.DepotsBindingSource.AllowNew = False
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CancelButton, "uiBtnCancel")
        Me.CancelButton.Name = "uiBtnCancel"
        Me.CancelButton.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "uiBtnOk")
        Me.OkButton.Name = "uiBtnOk"
        Me.OkButton.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'ChooseLocationDialog
        '
        Me.AcceptButton = Me.OkButton
        resources.ApplyResources(Me, "$this")
        MyBase.CancelButton = Me.CancelButton
        Me.ControlBox = False
        Me.Controls.Add(Me.UiGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ChooseLocationDialog"
        CType(Me.UiGroupBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox.ResumeLayout(False)
        CType(Me.DepotsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
