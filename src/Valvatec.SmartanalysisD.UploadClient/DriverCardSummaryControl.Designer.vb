Partial Class DriverCardSummaryControl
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DriverCardSummaryControl))
        Dim Layout1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim Layout2 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim Layout3 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout
        Dim UiComboBoxItem1 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem2 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem3 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim SuperTipSettings1 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings
        Dim JanusColorScheme1 As Janus.Windows.Common.JanusColorScheme = New Janus.Windows.Common.JanusColorScheme
        Dim JanusColorScheme2 As Janus.Windows.Common.JanusColorScheme = New Janus.Windows.Common.JanusColorScheme
        Dim UiComboBoxItem4 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem5 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem6 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem7 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim SuperTipSettings2 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings
        Dim SuperTipSettings3 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings
        Me.HeaderGroup = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.panel2 = New System.Windows.Forms.Panel()
        Me.uiGridDriverActivities = New Janus.Windows.GridEX.GridEX()
        Me.uiImageListTachoSymbols16 = New System.Windows.Forms.ImageList(Me.components)
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.uiLabelShowDataAs = New System.Windows.Forms.Label()
        Me.uiComboBoxShowDataAs = New Janus.Windows.EditControls.UIComboBox()
        Me.StyleManager = New Janus.Windows.Common.VisualStyleManager(Me.components)
        Me.uiLblDisplayPeriod = New System.Windows.Forms.Label()
        Me.uiComboBoxDisplayPeriod = New Janus.Windows.EditControls.UIComboBox()
        Me.uiDateDrivingDate = New Janus.Windows.CalendarCombo.CalendarCombo()
        Me.uiBindingSourceTachoRecords = New System.Windows.Forms.BindingSource(Me.components)
        Me.uiBindingSourceShifts = New System.Windows.Forms.BindingSource(Me.components)
        Me.uiBindingSourceDailyRecords = New System.Windows.Forms.BindingSource(Me.components)
        Me.SuperTip = New Janus.Windows.Common.JanusSuperTip(Me.components)
        CType(Me.HeaderGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderGroup.Panel.SuspendLayout()
        Me.HeaderGroup.SuspendLayout()
        Me.panel2.SuspendLayout()
        CType(Me.uiGridDriverActivities, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel1.SuspendLayout()
        CType(Me.uiBindingSourceTachoRecords, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiBindingSourceShifts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uiBindingSourceDailyRecords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HeaderGroup
        '
        resources.ApplyResources(Me.HeaderGroup, "uiHeaderGroup1")
        Me.HeaderGroup.HeaderVisibleSecondary = False
        Me.HeaderGroup.Name = "uiHeaderGroup1"
        Me.HeaderGroup.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        '
        'HeaderGroup.Panel
        '
        Me.HeaderGroup.Panel.Controls.Add(Me.panel2)
        Me.HeaderGroup.Panel.Controls.Add(Me.panel1)
        Me.HeaderGroup.ValuesPrimary.Description = resources.GetString("uiHeaderGroup1.ValuesPrimary.Description")
        Me.HeaderGroup.ValuesPrimary.Heading = resources.GetString("uiHeaderGroup1.ValuesPrimary.Heading")
        Me.HeaderGroup.ValuesPrimary.Image = CType(resources.GetObject("uiHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        Me.HeaderGroup.ValuesSecondary.Heading = resources.GetString("uiHeaderGroup1.ValuesSecondary.Heading")
        '
        'panel2
        '
        Me.panel2.Controls.Add(Me.uiGridDriverActivities)
        resources.ApplyResources(Me.panel2, "panel2")
        Me.panel2.Name = "panel2"
        '
        'uiGridDriverActivities
        '
        Me.uiGridDriverActivities.AllowColumnDrag = False
        Me.uiGridDriverActivities.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        resources.ApplyResources(Me.uiGridDriverActivities, "uiGridDriverActivities")
        Me.uiGridDriverActivities.GroupByBoxVisible = False
        Me.uiGridDriverActivities.Hierarchical = True
        Me.uiGridDriverActivities.ImageList = Me.uiImageListTachoSymbols16
        Layout1.IsCurrentLayout = True
        Layout1.Key = "CardAndManual"
        resources.ApplyResources(Layout1, "Layout1")
        Layout1.Tag = "CardAndManual"
        Layout2.Key = "Detailed"
        resources.ApplyResources(Layout2, "Layout2")
        Layout2.Tag = "Detailed"
        Layout3.Key = "DriverShifts"
        resources.ApplyResources(Layout3, "Layout3")
        Layout3.Tag = "DriverShifts"
        Me.uiGridDriverActivities.Layouts.AddRange(New Janus.Windows.GridEX.GridEXLayout() {Layout1, Layout2, Layout3})
        Me.uiGridDriverActivities.Name = "uiGridDriverActivities"
        '
        'uiImageListTachoSymbols16
        '
        Me.uiImageListTachoSymbols16.ImageStream = CType(resources.GetObject("uiImageListTachoSymbols16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.uiImageListTachoSymbols16.TransparentColor = System.Drawing.Color.Transparent
        Me.uiImageListTachoSymbols16.Images.SetKeyName(0, "Drive_016x16.png")
        Me.uiImageListTachoSymbols16.Images.SetKeyName(1, "Available_016x16.png")
        Me.uiImageListTachoSymbols16.Images.SetKeyName(2, "Rest_016x16.png")
        Me.uiImageListTachoSymbols16.Images.SetKeyName(3, "Work_016x16.png")
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.uiLabelShowDataAs)
        Me.panel1.Controls.Add(Me.uiComboBoxShowDataAs)
        Me.panel1.Controls.Add(Me.uiLblDisplayPeriod)
        Me.panel1.Controls.Add(Me.uiComboBoxDisplayPeriod)
        Me.panel1.Controls.Add(Me.uiDateDrivingDate)
        resources.ApplyResources(Me.panel1, "panel1")
        Me.panel1.Name = "panel1"
        '
        'uiLabelShowDataAs
        '
        resources.ApplyResources(Me.uiLabelShowDataAs, "uiLabelShowDataAs")
        Me.uiLabelShowDataAs.Name = "uiLabelShowDataAs"
        '
        'uiComboBoxShowDataAs
        '
        Me.uiComboBoxShowDataAs.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        UiComboBoxItem1.FormatStyle.Alpha = 0
        UiComboBoxItem1.IsSeparator = False
        resources.ApplyResources(UiComboBoxItem1, "UiComboBoxItem1")
        UiComboBoxItem2.FormatStyle.Alpha = 0
        UiComboBoxItem2.IsSeparator = False
        resources.ApplyResources(UiComboBoxItem2, "UiComboBoxItem2")
        UiComboBoxItem3.FormatStyle.Alpha = 0
        UiComboBoxItem3.IsSeparator = False
        resources.ApplyResources(UiComboBoxItem3, "UiComboBoxItem3")
        Me.uiComboBoxShowDataAs.Items.AddRange(New Janus.Windows.EditControls.UIComboBoxItem() {UiComboBoxItem1, UiComboBoxItem2, UiComboBoxItem3})
        resources.ApplyResources(Me.uiComboBoxShowDataAs, "uiComboBoxShowDataAs")
        Me.uiComboBoxShowDataAs.Name = "uiComboBoxShowDataAs"
        SuperTipSettings1.HeaderImage = CType(resources.GetObject("SuperTipSettings1.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings1, "SuperTipSettings1")
        SuperTipSettings1.ImageListProvider = Nothing
        Me.SuperTip.SetSuperTip(Me.uiComboBoxShowDataAs, SuperTipSettings1)
        Me.uiComboBoxShowDataAs.VisualStyle = Janus.Windows.UI.VisualStyle.Office2010
        Me.uiComboBoxShowDataAs.VisualStyleManager = Me.StyleManager
        JanusColorScheme1.HighlightTextColor = System.Drawing.SystemColors.HighlightText
        JanusColorScheme1.Name = "Office2007"
        JanusColorScheme1.OfficeCustomColor = System.Drawing.Color.Empty
        JanusColorScheme1.VisualStyle = Janus.Windows.Common.VisualStyle.Office2007
        JanusColorScheme2.HighlightTextColor = System.Drawing.SystemColors.HighlightText
        JanusColorScheme2.Name = "Office2010"
        JanusColorScheme2.OfficeCustomColor = System.Drawing.Color.Empty
        JanusColorScheme2.VisualStyle = Janus.Windows.Common.VisualStyle.Office2010
        Me.StyleManager.ColorSchemes.Add(JanusColorScheme1)
        Me.StyleManager.ColorSchemes.Add(JanusColorScheme2)
        Me.StyleManager.DefaultColorScheme = "Office2010"
        '
        'uiLblDisplayPeriod
        '
        resources.ApplyResources(Me.uiLblDisplayPeriod, "uiLblDisplayPeriod")
        Me.uiLblDisplayPeriod.Name = "uiLblDisplayPeriod"
        '
        'uiComboBoxDisplayPeriod
        '
        Me.uiComboBoxDisplayPeriod.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        UiComboBoxItem4.FormatStyle.Alpha = 0
        UiComboBoxItem4.IsSeparator = False
        resources.ApplyResources(UiComboBoxItem4, "UiComboBoxItem4")
        UiComboBoxItem5.FormatStyle.Alpha = 0
        UiComboBoxItem5.IsSeparator = False
        resources.ApplyResources(UiComboBoxItem5, "UiComboBoxItem5")
        UiComboBoxItem6.FormatStyle.Alpha = 0
        UiComboBoxItem6.IsSeparator = False
        resources.ApplyResources(UiComboBoxItem6, "UiComboBoxItem6")
        UiComboBoxItem7.FormatStyle.Alpha = 0
        UiComboBoxItem7.IsSeparator = False
        resources.ApplyResources(UiComboBoxItem7, "UiComboBoxItem7")
        Me.uiComboBoxDisplayPeriod.Items.AddRange(New Janus.Windows.EditControls.UIComboBoxItem() {UiComboBoxItem4, UiComboBoxItem5, UiComboBoxItem6, UiComboBoxItem7})
        resources.ApplyResources(Me.uiComboBoxDisplayPeriod, "uiComboBoxDisplayPeriod")
        Me.uiComboBoxDisplayPeriod.Name = "uiComboBoxDisplayPeriod"
        SuperTipSettings2.HeaderImage = CType(resources.GetObject("SuperTipSettings2.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings2, "SuperTipSettings2")
        SuperTipSettings2.ImageListProvider = Nothing
        Me.SuperTip.SetSuperTip(Me.uiComboBoxDisplayPeriod, SuperTipSettings2)
        Me.uiComboBoxDisplayPeriod.VisualStyle = Janus.Windows.UI.VisualStyle.Office2010
        Me.uiComboBoxDisplayPeriod.VisualStyleManager = Me.StyleManager
        '
        'uiDateDrivingDate
        '
        Me.uiDateDrivingDate.DropDownCalendar.VisualStyle = Janus.Windows.CalendarCombo.VisualStyle.Office2010
        resources.ApplyResources(Me.uiDateDrivingDate, "uiDateDrivingDate")
        Me.uiDateDrivingDate.Name = "uiDateDrivingDate"
        SuperTipSettings3.HeaderImage = CType(resources.GetObject("SuperTipSettings3.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings3, "SuperTipSettings3")
        SuperTipSettings3.ImageListProvider = Nothing
        Me.SuperTip.SetSuperTip(Me.uiDateDrivingDate, SuperTipSettings3)
        Me.uiDateDrivingDate.Value = New Date(1, 2, 1, 0, 0, 0, 0)
        Me.uiDateDrivingDate.VisualStyle = Janus.Windows.CalendarCombo.VisualStyle.Office2010
        Me.uiDateDrivingDate.VisualStyleManager = Me.StyleManager
        '
        'uiBindingSourceTachoRecords
        '
        Me.uiBindingSourceTachoRecords.AllowNew = False
        Me.uiBindingSourceTachoRecords.DataMember = "GetTachoRecordsForFixedWeek"
        '
        'uiBindingSourceShifts
        '
        Me.uiBindingSourceShifts.AllowNew = False
        Me.uiBindingSourceShifts.DataMember = "GetDriverShiftsForFixedWeek"
        '
        'uiBindingSourceDailyRecords
        '
        Me.uiBindingSourceDailyRecords.AllowNew = False
        Me.uiBindingSourceDailyRecords.DataMember = "GetDailyRecordsForFixedWeek"
        '
        'SuperTip
        '
        Me.SuperTip.AutoPopDelay = 10000
        Me.SuperTip.ImageList = Nothing
        '
        'DriverCardSummaryControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.HeaderGroup)
        Me.Name = "DriverCardSummaryControl"
        Me.HeaderGroup.Panel.ResumeLayout(False)
        CType(Me.HeaderGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderGroup.ResumeLayout(False)
        Me.panel2.ResumeLayout(False)
        CType(Me.uiGridDriverActivities, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        CType(Me.uiBindingSourceTachoRecords, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiBindingSourceShifts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uiBindingSourceDailyRecords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderGroup As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents panel2 As System.Windows.Forms.Panel
    Private WithEvents uiGridDriverActivities As Janus.Windows.GridEX.GridEX
    Private WithEvents panel1 As System.Windows.Forms.Panel
    Private WithEvents uiLabelShowDataAs As System.Windows.Forms.Label
    Private WithEvents uiComboBoxShowDataAs As Janus.Windows.EditControls.UIComboBox
    Private WithEvents uiLblDisplayPeriod As System.Windows.Forms.Label
    Private WithEvents uiComboBoxDisplayPeriod As Janus.Windows.EditControls.UIComboBox
    Private WithEvents uiDateDrivingDate As Janus.Windows.CalendarCombo.CalendarCombo
    Private WithEvents uiImageListTachoSymbols16 As System.Windows.Forms.ImageList
    Private WithEvents uiBindingSourceTachoRecords As System.Windows.Forms.BindingSource
    Private WithEvents uiBindingSourceShifts As System.Windows.Forms.BindingSource
    Private WithEvents uiBindingSourceDailyRecords As System.Windows.Forms.BindingSource
    Friend WithEvents SuperTip As Janus.Windows.Common.JanusSuperTip
    Friend WithEvents StyleManager As Janus.Windows.Common.VisualStyleManager

End Class
