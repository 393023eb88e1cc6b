<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectShiftsControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectShiftsControl))
        Dim UiGridSelectTachoRecords_DesignTimeLayout As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        Me.MainHeaderGroup = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.uiHeaderGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.TachoRecordsGrid = New Janus.Windows.GridEX.GridEX()
        Me.uiBindingSourceTachoRecords = New System.Windows.Forms.BindingSource(Me.components)
        Me.SmallImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.uiHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.uiRadAgencyDriver = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.uiRadEmployedDriver = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        CType(Me.MainHeaderGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainHeaderGroup.Panel.SuspendLayout()
        Me.MainHeaderGroup.SuspendLayout()
        CType(Me.uiHeaderGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiHeaderGroup3.Panel.SuspendLayout()
        Me.uiHeaderGroup3.SuspendLayout()
        CType(Me.TachoRecordsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiBindingSourceTachoRecords, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiHeaderGroup1.Panel.SuspendLayout()
        Me.uiHeaderGroup1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainHeaderGroup
        '
        resources.ApplyResources(Me.MainHeaderGroup, "KryptonHeaderGroup1")
        Me.MainHeaderGroup.HeaderVisibleSecondary = False
        Me.MainHeaderGroup.Name = "KryptonHeaderGroup1"
        '
        'MainHeaderGroup.Panel
        '
        Me.MainHeaderGroup.Panel.Controls.Add(Me.uiHeaderGroup3)
        Me.MainHeaderGroup.Panel.Controls.Add(Me.uiHeaderGroup1)
        resources.ApplyResources(Me.MainHeaderGroup.Panel, "KryptonHeaderGroup1.Panel")
        Me.MainHeaderGroup.ValuesPrimary.Heading = resources.GetString("KryptonHeaderGroup1.ValuesPrimary.Heading")
        Me.MainHeaderGroup.ValuesPrimary.Image = CType(resources.GetObject("KryptonHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        Me.MainHeaderGroup.ValuesSecondary.Heading = resources.GetString("KryptonHeaderGroup1.ValuesSecondary.Heading")
        '
        'uiHeaderGroup3
        '
        resources.ApplyResources(Me.uiHeaderGroup3, "uiHeaderGroup3")
        Me.uiHeaderGroup3.HeaderPositionSecondary = ComponentFactory.Krypton.Toolkit.VisualOrientation.Top
        Me.uiHeaderGroup3.Name = "uiHeaderGroup3"
        Me.uiHeaderGroup3.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        '
        'uiHeaderGroup3.Panel
        '
        Me.uiHeaderGroup3.Panel.Controls.Add(Me.TachoRecordsGrid)
        Me.uiHeaderGroup3.ValuesPrimary.Heading = resources.GetString("uiHeaderGroup3.ValuesPrimary.Heading")
        Me.uiHeaderGroup3.ValuesPrimary.Image = CType(resources.GetObject("uiHeaderGroup3.ValuesPrimary.Image"), System.Drawing.Image)
        Me.uiHeaderGroup3.ValuesSecondary.Heading = resources.GetString("uiHeaderGroup3.ValuesSecondary.Heading")
        '
        'TachoRecordsGrid
        '
        Me.TachoRecordsGrid.AllowColumnDrag = False
        Me.TachoRecordsGrid.DataSource = Me.uiBindingSourceTachoRecords
        resources.ApplyResources(UiGridSelectTachoRecords_DesignTimeLayout, "UiGridSelectTachoRecords_DesignTimeLayout")
        Me.TachoRecordsGrid.DesignTimeLayout = UiGridSelectTachoRecords_DesignTimeLayout
        resources.ApplyResources(Me.TachoRecordsGrid, "uiGridSelectTachoRecords")
        Me.TachoRecordsGrid.GroupByBoxVisible = False
        Me.TachoRecordsGrid.ImageList = Me.SmallImageList
        Me.TachoRecordsGrid.Name = "uiGridSelectTachoRecords"
        '
        'SmallImageList
        '
        Me.SmallImageList.ImageStream = CType(resources.GetObject("_uiSmallImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SmallImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.SmallImageList.Images.SetKeyName(0, "control_pause_blue.png")
        '
        'uiHeaderGroup1
        '
        resources.ApplyResources(Me.uiHeaderGroup1, "uiHeaderGroup1")
        Me.uiHeaderGroup1.HeaderPositionSecondary = ComponentFactory.Krypton.Toolkit.VisualOrientation.Top
        Me.uiHeaderGroup1.Name = "uiHeaderGroup1"
        Me.uiHeaderGroup1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        '
        'uiHeaderGroup1.Panel
        '
        Me.uiHeaderGroup1.Panel.Controls.Add(Me.uiRadAgencyDriver)
        Me.uiHeaderGroup1.Panel.Controls.Add(Me.uiRadEmployedDriver)
        Me.uiHeaderGroup1.ValuesPrimary.Heading = resources.GetString("uiHeaderGroup1.ValuesPrimary.Heading")
        Me.uiHeaderGroup1.ValuesPrimary.Image = CType(resources.GetObject("uiHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        Me.uiHeaderGroup1.ValuesSecondary.Heading = resources.GetString("uiHeaderGroup1.ValuesSecondary.Heading")
        '
        'uiRadAgencyDriver
        '
        resources.ApplyResources(Me.uiRadAgencyDriver, "uiRadAgencyDriver")
        Me.uiRadAgencyDriver.Name = "uiRadAgencyDriver"
        Me.uiRadAgencyDriver.Values.Text = resources.GetString("uiRadAgencyDriver.Values.Text")
        '
        'uiRadEmployedDriver
        '
        Me.uiRadEmployedDriver.Checked = True
        resources.ApplyResources(Me.uiRadEmployedDriver, "uiRadEmployedDriver")
        Me.uiRadEmployedDriver.Name = "uiRadEmployedDriver"
        Me.uiRadEmployedDriver.Values.Text = resources.GetString("uiRadEmployedDriver.Values.Text")
        '
        'SelectShiftsControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainHeaderGroup)
        Me.Name = "SelectShiftsControl"
        Me.MainHeaderGroup.Panel.ResumeLayout(False)
        CType(Me.MainHeaderGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainHeaderGroup.ResumeLayout(False)
        Me.uiHeaderGroup3.Panel.ResumeLayout(False)
        CType(Me.uiHeaderGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiHeaderGroup3.ResumeLayout(False)
        CType(Me.TachoRecordsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiBindingSourceTachoRecords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiHeaderGroup1.Panel.ResumeLayout(False)
        Me.uiHeaderGroup1.Panel.PerformLayout()
        CType(Me.uiHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiHeaderGroup1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents uiBindingSourceTachoRecords As System.Windows.Forms.BindingSource
    Friend WithEvents MainHeaderGroup As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents uiHeaderGroup3 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents uiHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents uiRadAgencyDriver As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents uiRadEmployedDriver As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents SmallImageList As System.Windows.Forms.ImageList
    Friend WithEvents TachoRecordsGrid As Janus.Windows.GridEX.GridEX

End Class
