Imports ComponentFactory.Krypton.Toolkit
Imports App.Strings

Partial Class SettingsForm
	Inherits System.Windows.Forms.Form

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents uiCommandManager As Janus.Windows.UI.CommandBars.UICommandManager
	Friend WithEvents TopRebar1 As Janus.Windows.UI.CommandBars.UIRebar
	Friend WithEvents uiMainMenu As Janus.Windows.UI.CommandBars.UICommandBar
	Friend WithEvents uiCmdFile As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiCmdExit As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiCmdHelp As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiCmdAbout As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiCmdExit1 As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiCmdAbout1 As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiPanelManager As Janus.Windows.UI.Dock.UIPanelManager
	Friend WithEvents uipContent As Janus.Windows.UI.Dock.UIPanel
	Friend WithEvents uipContentContainer As Janus.Windows.UI.Dock.UIPanelInnerContainer
	Friend WithEvents BottomRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents LeftRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents RightRebar1 As Janus.Windows.UI.CommandBars.UIRebar
	Friend WithEvents uiImageList As System.Windows.Forms.ImageList
	Friend WithEvents uiTabContent As Janus.Windows.UI.Tab.UITab
    Friend WithEvents uiTabPageLocationInfo As Janus.Windows.UI.Tab.UITabPage
	Friend WithEvents uiTabPageRoot As Janus.Windows.UI.Tab.UITabPage
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents pictureBox2 As System.Windows.Forms.PictureBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents uiTabPageDownload As Janus.Windows.UI.Tab.UITabPage
	Friend WithEvents uiCmdOpen As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiTabPageConnection As Janus.Windows.UI.Tab.UITabPage
	Friend WithEvents uiCmdCheckUpdate As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents uiCmdCheckUpdate1 As Janus.Windows.UI.CommandBars.UICommand
	Friend WithEvents UpdateClient1 As Valvatec.SmartanalysisD.UpdateService.UpdateClient.UpdateClient
	Friend WithEvents uiTabPageDevices As Janus.Windows.UI.Tab.UITabPage
	Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
	Friend WithEvents uiLblSelectedLocation As System.Windows.Forms.Label
	Friend WithEvents uiLblSelectedLocationTitle As System.Windows.Forms.Label
	Friend WithEvents KryptonHeaderGroup2 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
	Friend WithEvents uiChkDoVUDownloads As Janus.Windows.EditControls.UICheckBox
	Friend WithEvents uiChkDoDriverCardDownloads As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents uiChkEnableOpenFile As Janus.Windows.EditControls.UICheckBox
	Friend WithEvents KryptonHeaderGroup3 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
	Friend WithEvents uiChkShowConnectionDiagnostics As Janus.Windows.EditControls.UICheckBox
	Friend WithEvents uiLblConnectionDiagnosticsPrompt As System.Windows.Forms.Label
	Friend WithEvents uiBtnConnectionTest As Janus.Windows.EditControls.UIButton
	Friend WithEvents KryptonHeaderGroup4 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
	Friend WithEvents KryptonHeaderGroup5 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
	Friend WithEvents uiChkAllowSelectShifts As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents uiChkAskDriverType As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents _uiGrpDigiVuFirmware As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents uibtnFirmware As Janus.Windows.EditControls.UIButton
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBuildDate As System.Windows.Forms.Label
    Friend WithEvents lblBuild As System.Windows.Forms.Label
    Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents lblVersionNumber As System.Windows.Forms.Label
    Friend WithEvents _uiGrpDigiVuSettings As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents uibtnApplySettings As Janus.Windows.EditControls.UIButton
    Friend WithEvents chkVDOAdditionalData As System.Windows.Forms.CheckBox
    Friend WithEvents chkDriverCard As System.Windows.Forms.CheckBox
    Friend WithEvents chkTechnicalData As System.Windows.Forms.CheckBox
    Friend WithEvents chkDetailedSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents chkEventsAndFaults As System.Windows.Forms.CheckBox
    Friend WithEvents chkActivities As System.Windows.Forms.CheckBox
    Friend WithEvents chkOverView As System.Windows.Forms.CheckBox
    Friend WithEvents uigrpActivities As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents rdbAllActivities As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSinceLastDownload As System.Windows.Forms.RadioButton
    Friend WithEvents rdbLastDays As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents nudDayToDownLoad As System.Windows.Forms.NumericUpDown
    Friend WithEvents _uiAcceptButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents VisualStyleManager1 As Janus.Windows.Common.VisualStyleManager
    Friend WithEvents uiBtnSelectLocation As Janus.Windows.EditControls.UIButton
    Friend WithEvents uiChkClearDriverData As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents lblProductVersion As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ofdFirmware As OpenFileDialog

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
		Dim JanusColorScheme1 As Janus.Windows.Common.JanusColorScheme = New Janus.Windows.Common.JanusColorScheme()
		Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
		Me.uiBtnSelectLocation = New Janus.Windows.EditControls.UIButton()
		Me.VisualStyleManager1 = New Janus.Windows.Common.VisualStyleManager(Me.components)
		Me.uiLblSelectedLocation = New System.Windows.Forms.Label()
		Me.uiLblSelectedLocationTitle = New System.Windows.Forms.Label()
		Me.KryptonHeaderGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
		Me.uiChkClearDriverData = New Janus.Windows.EditControls.UICheckBox()
		Me.uiChkAllowSelectShifts = New Janus.Windows.EditControls.UICheckBox()
		Me.uiChkAskDriverType = New Janus.Windows.EditControls.UICheckBox()
		Me.uiChkDoVUDownloads = New Janus.Windows.EditControls.UICheckBox()
		Me.uiChkDoDriverCardDownloads = New Janus.Windows.EditControls.UICheckBox()
		Me.uiChkEnableOpenFile = New Janus.Windows.EditControls.UICheckBox()
		Me.KryptonHeaderGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
		Me.uiChkShowConnectionDiagnostics = New Janus.Windows.EditControls.UICheckBox()
		Me.uiLblConnectionDiagnosticsPrompt = New System.Windows.Forms.Label()
		Me.uiBtnConnectionTest = New Janus.Windows.EditControls.UIButton()
		Me.KryptonHeaderGroup5 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
		Me._uiGrpDigiVuFirmware = New Janus.Windows.EditControls.UIGroupBox()
		Me.uibtnFirmware = New Janus.Windows.EditControls.UIButton()
		Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
		Me.lblBuildDate = New System.Windows.Forms.Label()
		Me.lblBuild = New System.Windows.Forms.Label()
		Me.lblSerialNumber = New System.Windows.Forms.Label()
		Me.lblSerial = New System.Windows.Forms.Label()
		Me.lblVersionNumber = New System.Windows.Forms.Label()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me._uiGrpDigiVuSettings = New Janus.Windows.EditControls.UIGroupBox()
		Me.uibtnApplySettings = New Janus.Windows.EditControls.UIButton()
		Me.chkVDOAdditionalData = New System.Windows.Forms.CheckBox()
		Me.chkDriverCard = New System.Windows.Forms.CheckBox()
		Me.chkTechnicalData = New System.Windows.Forms.CheckBox()
		Me.chkDetailedSpeed = New System.Windows.Forms.CheckBox()
		Me.chkEventsAndFaults = New System.Windows.Forms.CheckBox()
		Me.chkActivities = New System.Windows.Forms.CheckBox()
		Me.chkOverView = New System.Windows.Forms.CheckBox()
		Me.uigrpActivities = New Janus.Windows.EditControls.UIGroupBox()
		Me.rdbAllActivities = New System.Windows.Forms.RadioButton()
		Me.rdbSinceLastDownload = New System.Windows.Forms.RadioButton()
		Me.rdbLastDays = New System.Windows.Forms.RadioButton()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.nudDayToDownLoad = New System.Windows.Forms.NumericUpDown()
		Me.KryptonHeaderGroup4 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
		Me.uiCommandManager = New Janus.Windows.UI.CommandBars.UICommandManager(Me.components)
		Me.BottomRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
		Me.uiCmdFile = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString333())
		Me.uiCmdExit1 = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString334())
		Me.uiCmdExit = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString334())
		Me.uiCmdHelp = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString335())
		Me.uiCmdAbout1 = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString336())
		Me.uiCmdCheckUpdate1 = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString337())
		Me.uiCmdAbout = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString336())
		Me.uiCmdOpen = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString338())
		Me.uiCmdCheckUpdate = New Janus.Windows.UI.CommandBars.UICommand(StringTable.CachedString337())
		Me.LeftRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
		Me.RightRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
		Me.TopRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
		Me.uiMainMenu = New Janus.Windows.UI.CommandBars.UICommandBar()
		Me.uiPanelManager = New Janus.Windows.UI.Dock.UIPanelManager(Me.components)
		Me.uipContent = New Janus.Windows.UI.Dock.UIPanel()
		Me.uipContentContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
		Me.uiTabContent = New Janus.Windows.UI.Tab.UITab()
		Me.uiTabPageLocationInfo = New Janus.Windows.UI.Tab.UITabPage()
		Me.uiTabPageDownload = New Janus.Windows.UI.Tab.UITabPage()
		Me.uiTabPageConnection = New Janus.Windows.UI.Tab.UITabPage()
		Me.uiTabPageDevices = New Janus.Windows.UI.Tab.UITabPage()
		Me.uiTabPageRoot = New Janus.Windows.UI.Tab.UITabPage()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lblProductVersion = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.pictureBox2 = New System.Windows.Forms.PictureBox()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me._uiAcceptButton = New Janus.Windows.EditControls.UIButton()
		Me.uiImageList = New System.Windows.Forms.ImageList(Me.components)
		Me.UpdateClient1 = New Valvatec.SmartanalysisD.UpdateService.UpdateClient.UpdateClient()
		Me.ofdFirmware = New System.Windows.Forms.OpenFileDialog()
		CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonHeaderGroup1.Panel.SuspendLayout()
		Me.KryptonHeaderGroup1.SuspendLayout()
		CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonHeaderGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonHeaderGroup2.Panel.SuspendLayout()
		Me.KryptonHeaderGroup2.SuspendLayout()
		CType(Me.KryptonHeaderGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonHeaderGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonHeaderGroup3.Panel.SuspendLayout()
		Me.KryptonHeaderGroup3.SuspendLayout()
		CType(Me.KryptonHeaderGroup5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonHeaderGroup5.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonHeaderGroup5.Panel.SuspendLayout()
		Me.KryptonHeaderGroup5.SuspendLayout()
		CType(Me._uiGrpDigiVuFirmware, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._uiGrpDigiVuFirmware.SuspendLayout()
		CType(Me._uiGrpDigiVuSettings, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._uiGrpDigiVuSettings.SuspendLayout()
		CType(Me.uigrpActivities, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.uigrpActivities.SuspendLayout()
		CType(Me.nudDayToDownLoad, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonHeaderGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonHeaderGroup4.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonHeaderGroup4.SuspendLayout()
		CType(Me.uiCommandManager, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.uiPanelManager, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.uipContent, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.uipContent.SuspendLayout()
		Me.uipContentContainer.SuspendLayout()
		CType(Me.uiTabContent, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.uiTabContent.SuspendLayout()
		Me.uiTabPageLocationInfo.SuspendLayout()
		Me.uiTabPageDownload.SuspendLayout()
		Me.uiTabPageConnection.SuspendLayout()
		Me.uiTabPageDevices.SuspendLayout()
		Me.uiTabPageRoot.SuspendLayout()
		Me.Panel1.SuspendLayout()
		CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel2.SuspendLayout()
		Me.SuspendLayout()
		'
		'KryptonHeaderGroup1
		'
		resources.ApplyResources(Me.KryptonHeaderGroup1, StringTable.CachedString102())
		Me.KryptonHeaderGroup1.Name = StringTable.CachedString102()
		'
		'KryptonHeaderGroup1.Panel
		'
		Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.uiBtnSelectLocation)
		Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.uiLblSelectedLocation)
		Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.uiLblSelectedLocationTitle)
		Me.KryptonHeaderGroup1.ValuesPrimary.Heading = resources.GetString(StringTable.CachedString105())
		Me.KryptonHeaderGroup1.ValuesPrimary.Image = CType(resources.GetObject(StringTable.CachedString106()), System.Drawing.Image)
		Me.KryptonHeaderGroup1.ValuesSecondary.Heading = resources.GetString(StringTable.CachedString107())
		'
		'uiBtnSelectLocation
		'
		resources.ApplyResources(Me.uiBtnSelectLocation, StringTable.CachedString339())
		Me.uiBtnSelectLocation.Name = StringTable.CachedString339()
		Me.uiBtnSelectLocation.VisualStyleManager = Me.VisualStyleManager1
		'
		'VisualStyleManager1
		'
		JanusColorScheme1.HighlightTextColor = System.Drawing.SystemColors.HighlightText
		JanusColorScheme1.Name = StringTable.CachedString205()
		JanusColorScheme1.OfficeCustomColor = System.Drawing.Color.Empty
		JanusColorScheme1.VisualStyle = CType(5, Janus.Windows.Common.VisualStyle)
		Me.VisualStyleManager1.ColorSchemes.Add(JanusColorScheme1)
		Me.VisualStyleManager1.DefaultColorScheme = StringTable.CachedString205()
		'
		'uiLblSelectedLocation
		'
		Me.uiLblSelectedLocation.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.uiLblSelectedLocation, StringTable.CachedString340())
		Me.uiLblSelectedLocation.Name = StringTable.CachedString340()
		'
		'uiLblSelectedLocationTitle
		'
		Me.uiLblSelectedLocationTitle.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.uiLblSelectedLocationTitle, StringTable.CachedString341())
		Me.uiLblSelectedLocationTitle.Name = StringTable.CachedString341()
		'
		'KryptonHeaderGroup2
		'
		resources.ApplyResources(Me.KryptonHeaderGroup2, StringTable.CachedString231())
		Me.KryptonHeaderGroup2.Name = StringTable.CachedString231()
		'
		'KryptonHeaderGroup2.Panel
		'
		Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.uiChkClearDriverData)
		Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.uiChkAllowSelectShifts)
		Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.uiChkAskDriverType)
		Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.uiChkDoVUDownloads)
		Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.uiChkDoDriverCardDownloads)
		Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.uiChkEnableOpenFile)
		Me.KryptonHeaderGroup2.ValuesPrimary.Heading = resources.GetString(StringTable.CachedString232())
		Me.KryptonHeaderGroup2.ValuesPrimary.Image = CType(resources.GetObject(StringTable.CachedString233()), System.Drawing.Image)
		Me.KryptonHeaderGroup2.ValuesSecondary.Heading = resources.GetString(StringTable.CachedString342())
		'
		'uiChkClearDriverData
		'
		Me.uiChkClearDriverData.BackColor = System.Drawing.Color.Transparent
		Me.uiChkClearDriverData.Checked = Global.Valvatec.SmartanalysisD.UploadClient.My.MySettings.Default.blankGridOnCardRemoval
		Me.uiChkClearDriverData.DataBindings.Add(New System.Windows.Forms.Binding(StringTable.CachedString343(), Global.Valvatec.SmartanalysisD.UploadClient.My.MySettings.Default, StringTable.CachedString344(), True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
		resources.ApplyResources(Me.uiChkClearDriverData, StringTable.CachedString345())
		Me.uiChkClearDriverData.Name = StringTable.CachedString345()
		Me.uiChkClearDriverData.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiChkClearDriverData.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiChkAllowSelectShifts
		'
		Me.uiChkAllowSelectShifts.BackColor = System.Drawing.Color.Transparent
		Me.uiChkAllowSelectShifts.Checked = True
		Me.uiChkAllowSelectShifts.CheckState = System.Windows.Forms.CheckState.Checked
		resources.ApplyResources(Me.uiChkAllowSelectShifts, StringTable.CachedString346())
		Me.uiChkAllowSelectShifts.Name = StringTable.CachedString346()
		Me.uiChkAllowSelectShifts.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiChkAllowSelectShifts.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiChkAskDriverType
		'
		Me.uiChkAskDriverType.BackColor = System.Drawing.Color.Transparent
		Me.uiChkAskDriverType.Checked = True
		Me.uiChkAskDriverType.CheckState = System.Windows.Forms.CheckState.Checked
		resources.ApplyResources(Me.uiChkAskDriverType, StringTable.CachedString347())
		Me.uiChkAskDriverType.Name = StringTable.CachedString347()
		Me.uiChkAskDriverType.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiChkAskDriverType.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiChkDoVUDownloads
		'
		Me.uiChkDoVUDownloads.BackColor = System.Drawing.Color.Transparent
		Me.uiChkDoVUDownloads.Checked = True
		Me.uiChkDoVUDownloads.CheckState = System.Windows.Forms.CheckState.Checked
		resources.ApplyResources(Me.uiChkDoVUDownloads, StringTable.CachedString348())
		Me.uiChkDoVUDownloads.Name = StringTable.CachedString348()
		Me.uiChkDoVUDownloads.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiChkDoVUDownloads.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiChkDoDriverCardDownloads
		'
		Me.uiChkDoDriverCardDownloads.BackColor = System.Drawing.Color.Transparent
		Me.uiChkDoDriverCardDownloads.Checked = True
		Me.uiChkDoDriverCardDownloads.CheckState = System.Windows.Forms.CheckState.Checked
		resources.ApplyResources(Me.uiChkDoDriverCardDownloads, StringTable.CachedString349())
		Me.uiChkDoDriverCardDownloads.Name = StringTable.CachedString349()
		Me.uiChkDoDriverCardDownloads.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiChkDoDriverCardDownloads.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiChkEnableOpenFile
		'
		Me.uiChkEnableOpenFile.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.uiChkEnableOpenFile, StringTable.CachedString350())
		Me.uiChkEnableOpenFile.Name = StringTable.CachedString350()
		Me.uiChkEnableOpenFile.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiChkEnableOpenFile.VisualStyleManager = Me.VisualStyleManager1
		'
		'KryptonHeaderGroup3
		'
		resources.ApplyResources(Me.KryptonHeaderGroup3, StringTable.CachedString237())
		Me.KryptonHeaderGroup3.Name = StringTable.CachedString237()
		'
		'KryptonHeaderGroup3.Panel
		'
		Me.KryptonHeaderGroup3.Panel.Controls.Add(Me.uiChkShowConnectionDiagnostics)
		Me.KryptonHeaderGroup3.Panel.Controls.Add(Me.uiLblConnectionDiagnosticsPrompt)
		Me.KryptonHeaderGroup3.Panel.Controls.Add(Me.uiBtnConnectionTest)
		Me.KryptonHeaderGroup3.ValuesPrimary.Heading = resources.GetString(StringTable.CachedString238())
		Me.KryptonHeaderGroup3.ValuesPrimary.Image = CType(resources.GetObject(StringTable.CachedString239()), System.Drawing.Image)
		Me.KryptonHeaderGroup3.ValuesSecondary.Heading = resources.GetString(StringTable.CachedString351())
		'
		'uiChkShowConnectionDiagnostics
		'
		Me.uiChkShowConnectionDiagnostics.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.uiChkShowConnectionDiagnostics, StringTable.CachedString313())
		Me.uiChkShowConnectionDiagnostics.Name = StringTable.CachedString313()
		Me.uiChkShowConnectionDiagnostics.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiChkShowConnectionDiagnostics.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiLblConnectionDiagnosticsPrompt
		'
		Me.uiLblConnectionDiagnosticsPrompt.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.uiLblConnectionDiagnosticsPrompt, StringTable.CachedString352())
		Me.uiLblConnectionDiagnosticsPrompt.Name = StringTable.CachedString352()
		'
		'uiBtnConnectionTest
		'
		resources.ApplyResources(Me.uiBtnConnectionTest, StringTable.CachedString353())
		Me.uiBtnConnectionTest.Name = StringTable.CachedString353()
		Me.uiBtnConnectionTest.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uiBtnConnectionTest.VisualStyleManager = Me.VisualStyleManager1
		'
		'KryptonHeaderGroup5
		'
		resources.ApplyResources(Me.KryptonHeaderGroup5, StringTable.CachedString354())
		Me.KryptonHeaderGroup5.Name = StringTable.CachedString354()
		'
		'KryptonHeaderGroup5.Panel
		'
		Me.KryptonHeaderGroup5.Panel.Controls.Add(Me._uiGrpDigiVuFirmware)
		Me.KryptonHeaderGroup5.Panel.Controls.Add(Me._uiGrpDigiVuSettings)
		Me.KryptonHeaderGroup5.ValuesPrimary.Heading = resources.GetString(StringTable.CachedString355())
		Me.KryptonHeaderGroup5.ValuesPrimary.Image = CType(resources.GetObject(StringTable.CachedString356()), System.Drawing.Image)
		Me.KryptonHeaderGroup5.ValuesSecondary.Heading = resources.GetString(StringTable.CachedString357())
		'
		'_uiGrpDigiVuFirmware
		'
		Me._uiGrpDigiVuFirmware.BackColor = System.Drawing.Color.Transparent
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.uibtnFirmware)
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.LinkLabel1)
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.lblBuildDate)
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.lblBuild)
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.lblSerialNumber)
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.lblSerial)
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.lblVersionNumber)
		Me._uiGrpDigiVuFirmware.Controls.Add(Me.lblVersion)
		resources.ApplyResources(Me._uiGrpDigiVuFirmware, StringTable.CachedString358())
		Me._uiGrpDigiVuFirmware.Name = StringTable.CachedString358()
		Me._uiGrpDigiVuFirmware.VisualStyleManager = Me.VisualStyleManager1
		'
		'uibtnFirmware
		'
		resources.ApplyResources(Me.uibtnFirmware, StringTable.CachedString359())
		Me.uibtnFirmware.Name = StringTable.CachedString359()
		Me.uibtnFirmware.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uibtnFirmware.VisualStyleManager = Me.VisualStyleManager1
		'
		'LinkLabel1
		'
		Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
		resources.ApplyResources(Me.LinkLabel1, StringTable.CachedString360())
		Me.LinkLabel1.Name = StringTable.CachedString360()
		Me.LinkLabel1.TabStop = True
		'
		'lblBuildDate
		'
		resources.ApplyResources(Me.lblBuildDate, StringTable.CachedString361())
		Me.lblBuildDate.BackColor = System.Drawing.Color.Transparent
		Me.lblBuildDate.Name = StringTable.CachedString361()
		'
		'lblBuild
		'
		resources.ApplyResources(Me.lblBuild, StringTable.CachedString362())
		Me.lblBuild.BackColor = System.Drawing.Color.Transparent
		Me.lblBuild.Name = StringTable.CachedString362()
		'
		'lblSerialNumber
		'
		resources.ApplyResources(Me.lblSerialNumber, StringTable.CachedString363())
		Me.lblSerialNumber.BackColor = System.Drawing.Color.Transparent
		Me.lblSerialNumber.Name = StringTable.CachedString363()
		'
		'lblSerial
		'
		resources.ApplyResources(Me.lblSerial, StringTable.CachedString364())
		Me.lblSerial.BackColor = System.Drawing.Color.Transparent
		Me.lblSerial.Name = StringTable.CachedString364()
		'
		'lblVersionNumber
		'
		resources.ApplyResources(Me.lblVersionNumber, StringTable.CachedString365())
		Me.lblVersionNumber.BackColor = System.Drawing.Color.Transparent
		Me.lblVersionNumber.Name = StringTable.CachedString365()
		'
		'lblVersion
		'
		resources.ApplyResources(Me.lblVersion, StringTable.CachedString301())
		Me.lblVersion.BackColor = System.Drawing.Color.Transparent
		Me.lblVersion.Name = StringTable.CachedString301()
		'
		'_uiGrpDigiVuSettings
		'
		Me._uiGrpDigiVuSettings.BackColor = System.Drawing.Color.Transparent
		Me._uiGrpDigiVuSettings.Controls.Add(Me.uibtnApplySettings)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.chkVDOAdditionalData)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.chkDriverCard)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.chkTechnicalData)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.chkDetailedSpeed)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.chkEventsAndFaults)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.chkActivities)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.chkOverView)
		Me._uiGrpDigiVuSettings.Controls.Add(Me.uigrpActivities)
		resources.ApplyResources(Me._uiGrpDigiVuSettings, StringTable.CachedString366())
		Me._uiGrpDigiVuSettings.Name = StringTable.CachedString366()
		Me._uiGrpDigiVuSettings.VisualStyleManager = Me.VisualStyleManager1
		'
		'uibtnApplySettings
		'
		resources.ApplyResources(Me.uibtnApplySettings, StringTable.CachedString367())
		Me.uibtnApplySettings.Name = StringTable.CachedString367()
		Me.uibtnApplySettings.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me.uibtnApplySettings.VisualStyleManager = Me.VisualStyleManager1
		'
		'chkVDOAdditionalData
		'
		resources.ApplyResources(Me.chkVDOAdditionalData, StringTable.CachedString368())
		Me.chkVDOAdditionalData.BackColor = System.Drawing.Color.Transparent
		Me.chkVDOAdditionalData.Name = StringTable.CachedString368()
		Me.chkVDOAdditionalData.UseVisualStyleBackColor = False
		'
		'chkDriverCard
		'
		resources.ApplyResources(Me.chkDriverCard, StringTable.CachedString369())
		Me.chkDriverCard.BackColor = System.Drawing.Color.Transparent
		Me.chkDriverCard.Name = StringTable.CachedString369()
		Me.chkDriverCard.UseVisualStyleBackColor = False
		'
		'chkTechnicalData
		'
		resources.ApplyResources(Me.chkTechnicalData, StringTable.CachedString370())
		Me.chkTechnicalData.BackColor = System.Drawing.Color.Transparent
		Me.chkTechnicalData.Name = StringTable.CachedString370()
		Me.chkTechnicalData.UseVisualStyleBackColor = False
		'
		'chkDetailedSpeed
		'
		resources.ApplyResources(Me.chkDetailedSpeed, StringTable.CachedString371())
		Me.chkDetailedSpeed.BackColor = System.Drawing.Color.Transparent
		Me.chkDetailedSpeed.Name = StringTable.CachedString371()
		Me.chkDetailedSpeed.UseVisualStyleBackColor = False
		'
		'chkEventsAndFaults
		'
		resources.ApplyResources(Me.chkEventsAndFaults, StringTable.CachedString372())
		Me.chkEventsAndFaults.BackColor = System.Drawing.Color.Transparent
		Me.chkEventsAndFaults.Name = StringTable.CachedString372()
		Me.chkEventsAndFaults.UseVisualStyleBackColor = False
		'
		'chkActivities
		'
		resources.ApplyResources(Me.chkActivities, StringTable.CachedString373())
		Me.chkActivities.BackColor = System.Drawing.Color.Transparent
		Me.chkActivities.Name = StringTable.CachedString373()
		Me.chkActivities.UseVisualStyleBackColor = False
		'
		'chkOverView
		'
		resources.ApplyResources(Me.chkOverView, StringTable.CachedString374())
		Me.chkOverView.BackColor = System.Drawing.Color.Transparent
		Me.chkOverView.Checked = True
		Me.chkOverView.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkOverView.Name = StringTable.CachedString374()
		Me.chkOverView.UseVisualStyleBackColor = False
		'
		'uigrpActivities
		'
		Me.uigrpActivities.BackColor = System.Drawing.Color.Transparent
		Me.uigrpActivities.Controls.Add(Me.rdbAllActivities)
		Me.uigrpActivities.Controls.Add(Me.rdbSinceLastDownload)
		Me.uigrpActivities.Controls.Add(Me.rdbLastDays)
		Me.uigrpActivities.Controls.Add(Me.Label12)
		Me.uigrpActivities.Controls.Add(Me.nudDayToDownLoad)
		resources.ApplyResources(Me.uigrpActivities, StringTable.CachedString375())
		Me.uigrpActivities.Name = StringTable.CachedString375()
		Me.uigrpActivities.VisualStyle = CType(6, Janus.Windows.UI.Dock.PanelVisualStyle)
		Me.uigrpActivities.VisualStyleManager = Me.VisualStyleManager1
		'
		'rdbAllActivities
		'
		resources.ApplyResources(Me.rdbAllActivities, StringTable.CachedString376())
		Me.rdbAllActivities.Name = StringTable.CachedString376()
		Me.rdbAllActivities.TabStop = True
		Me.rdbAllActivities.UseVisualStyleBackColor = True
		'
		'rdbSinceLastDownload
		'
		resources.ApplyResources(Me.rdbSinceLastDownload, StringTable.CachedString377())
		Me.rdbSinceLastDownload.Name = StringTable.CachedString377()
		Me.rdbSinceLastDownload.TabStop = True
		Me.rdbSinceLastDownload.UseVisualStyleBackColor = True
		'
		'rdbLastDays
		'
		resources.ApplyResources(Me.rdbLastDays, StringTable.CachedString378())
		Me.rdbLastDays.Name = StringTable.CachedString378()
		Me.rdbLastDays.TabStop = True
		Me.rdbLastDays.UseVisualStyleBackColor = True
		'
		'Label12
		'
		resources.ApplyResources(Me.Label12, StringTable.CachedString379())
		Me.Label12.Name = StringTable.CachedString379()
		'
		'nudDayToDownLoad
		'
		Me.nudDayToDownLoad.Enabled = Me.rdbLastDays.Checked
		resources.ApplyResources(Me.nudDayToDownLoad, StringTable.CachedString380())
		Me.nudDayToDownLoad.Name = StringTable.CachedString380()
		Me.nudDayToDownLoad.Value = New Decimal(New Integer() {56, 0, 0, 0})
		'
		'KryptonHeaderGroup4
		'
		resources.ApplyResources(Me.KryptonHeaderGroup4, StringTable.CachedString381())
		Me.KryptonHeaderGroup4.Name = StringTable.CachedString381()
		'
		'uiCommandManager
		'
		Me.uiCommandManager.BottomRebar = Me.BottomRebar1
		Me.uiCommandManager.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.uiCmdFile, Me.uiCmdExit, Me.uiCmdHelp, Me.uiCmdAbout, Me.uiCmdOpen, Me.uiCmdCheckUpdate})
		Me.uiCommandManager.ContainerControl = Me
		Me.uiCommandManager.Id = New System.Guid(StringTable.CachedString382())
		Me.uiCommandManager.LeftRebar = Me.LeftRebar1
		Me.uiCommandManager.RightRebar = Me.RightRebar1
		Me.uiCommandManager.TopRebar = Me.TopRebar1
		Me.uiCommandManager.VisualStyleManager = Me.VisualStyleManager1
		'
		'BottomRebar1
		'
		Me.BottomRebar1.CommandManager = Me.uiCommandManager
		resources.ApplyResources(Me.BottomRebar1, StringTable.CachedString254())
		Me.BottomRebar1.Name = StringTable.CachedString254()
		'
		'uiCmdFile
		'
		Me.uiCmdFile.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.uiCmdExit1})
		resources.ApplyResources(Me.uiCmdFile, StringTable.CachedString333())
		Me.uiCmdFile.Name = StringTable.CachedString333()
		'
		'uiCmdExit1
		'
		resources.ApplyResources(Me.uiCmdExit1, StringTable.CachedString383())
		Me.uiCmdExit1.Name = StringTable.CachedString383()
		'
		'uiCmdExit
		'
		resources.ApplyResources(Me.uiCmdExit, StringTable.CachedString334())
		Me.uiCmdExit.Name = StringTable.CachedString334()
		'
		'uiCmdHelp
		'
		Me.uiCmdHelp.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.uiCmdAbout1, Me.uiCmdCheckUpdate1})
		resources.ApplyResources(Me.uiCmdHelp, StringTable.CachedString335())
		Me.uiCmdHelp.Name = StringTable.CachedString335()
		'
		'uiCmdAbout1
		'
		resources.ApplyResources(Me.uiCmdAbout1, StringTable.CachedString384())
		Me.uiCmdAbout1.Name = StringTable.CachedString384()
		'
		'uiCmdCheckUpdate1
		'
		resources.ApplyResources(Me.uiCmdCheckUpdate1, StringTable.CachedString385())
		Me.uiCmdCheckUpdate1.Name = StringTable.CachedString385()
		'
		'uiCmdAbout
		'
		resources.ApplyResources(Me.uiCmdAbout, StringTable.CachedString336())
		Me.uiCmdAbout.Name = StringTable.CachedString336()
		'
		'uiCmdOpen
		'
		resources.ApplyResources(Me.uiCmdOpen, StringTable.CachedString338())
		Me.uiCmdOpen.Name = StringTable.CachedString338()
		'
		'uiCmdCheckUpdate
		'
		resources.ApplyResources(Me.uiCmdCheckUpdate, StringTable.CachedString337())
		Me.uiCmdCheckUpdate.Name = StringTable.CachedString337()
		'
		'LeftRebar1
		'
		Me.LeftRebar1.CommandManager = Me.uiCommandManager
		resources.ApplyResources(Me.LeftRebar1, StringTable.CachedString258())
		Me.LeftRebar1.Name = StringTable.CachedString258()
		'
		'RightRebar1
		'
		Me.RightRebar1.CommandManager = Me.uiCommandManager
		resources.ApplyResources(Me.RightRebar1, StringTable.CachedString259())
		Me.RightRebar1.Name = StringTable.CachedString259()
		'
		'TopRebar1
		'
		Me.TopRebar1.CommandBars.AddRange(New Janus.Windows.UI.CommandBars.UICommandBar() {Me.uiMainMenu})
		Me.TopRebar1.CommandManager = Me.uiCommandManager
		Me.TopRebar1.Controls.Add(Me.uiMainMenu)
		resources.ApplyResources(Me.TopRebar1, StringTable.CachedString260())
		Me.TopRebar1.Name = StringTable.CachedString260()
		'
		'uiMainMenu
		'
		Me.uiMainMenu.CommandManager = Me.uiCommandManager
		Me.uiMainMenu.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.uiCmdFile, Me.uiCmdHelp})
		'
		'uiPanelManager
		'
		Me.uiPanelManager.BackColorGradientAutoHideStrip = System.Drawing.Color.FromArgb(196, 218, 250)
		Me.uiPanelManager.ContainerControl = Me
		Me.uiPanelManager.VisualStyleManager = Me.VisualStyleManager1
		Me.uipContent.Id = New System.Guid(StringTable.CachedString386())
		Me.uiPanelManager.Panels.Add(Me.uipContent)
		'
		'Design Time Panel Info:
		'
		Me.uiPanelManager.BeginPanelInfo()
		Me.uiPanelManager.AddDockPanelInfo(New System.Guid(StringTable.CachedString386()), CType(4, Janus.Windows.UI.Dock.PanelDockStyle), New System.Drawing.Size(530, 460), True)
		Me.uiPanelManager.AddFloatingPanelInfo(New System.Guid(StringTable.CachedString387()), CType(3, Janus.Windows.UI.Dock.PanelGroupStyle), True, New System.Drawing.Point(-1, -1), New System.Drawing.Size(-1, -1), False)
		Me.uiPanelManager.AddFloatingPanelInfo(New System.Guid(StringTable.CachedString388()), New System.Drawing.Point(-1, -1), New System.Drawing.Size(-1, -1), False)
		Me.uiPanelManager.AddFloatingPanelInfo(New System.Guid(StringTable.CachedString386()), New System.Drawing.Point(-1, -1), New System.Drawing.Size(-1, -1), False)
		Me.uiPanelManager.EndPanelInfo()
		'
		'uipContent
		'
		Me.uipContent.CaptionVisible = Janus.Windows.UI.InheritableBoolean.False
		Me.uipContent.InnerContainer = Me.uipContentContainer
		resources.ApplyResources(Me.uipContent, StringTable.CachedString389())
		Me.uipContent.Name = StringTable.CachedString389()
		'
		'uipContentContainer
		'
		Me.uipContentContainer.Controls.Add(Me.uiTabContent)
		Me.uipContentContainer.Controls.Add(Me.Panel2)
		resources.ApplyResources(Me.uipContentContainer, StringTable.CachedString390())
		Me.uipContentContainer.Name = StringTable.CachedString390()
		'
		'uiTabContent
		'
		resources.ApplyResources(Me.uiTabContent, StringTable.CachedString391())
		Me.uiTabContent.Name = StringTable.CachedString391()
		Me.uiTabContent.PageBorder = CType(2, Janus.Windows.UI.Tab.PageBorder)
		Me.uiTabContent.TabPages.AddRange(New Janus.Windows.UI.Tab.UITabPage() {Me.uiTabPageLocationInfo, Me.uiTabPageDownload, Me.uiTabPageConnection, Me.uiTabPageDevices, Me.uiTabPageRoot})
		Me.uiTabContent.VisualStyle = CType(7, Janus.Windows.UI.Tab.TabVisualStyle)
		Me.uiTabContent.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiTabPageLocationInfo
		'
		Me.uiTabPageLocationInfo.Controls.Add(Me.KryptonHeaderGroup1)
		Me.uiTabPageLocationInfo.Key = StringTable.CachedString392()
		resources.ApplyResources(Me.uiTabPageLocationInfo, StringTable.CachedString393())
		Me.uiTabPageLocationInfo.Name = StringTable.CachedString393()
		Me.uiTabPageLocationInfo.TabStop = True
		'
		'uiTabPageDownload
		'
		Me.uiTabPageDownload.Controls.Add(Me.KryptonHeaderGroup2)
		Me.uiTabPageDownload.Key = StringTable.CachedString394()
		resources.ApplyResources(Me.uiTabPageDownload, StringTable.CachedString395())
		Me.uiTabPageDownload.Name = StringTable.CachedString395()
		Me.uiTabPageDownload.TabStop = True
		'
		'uiTabPageConnection
		'
		Me.uiTabPageConnection.Controls.Add(Me.KryptonHeaderGroup3)
		Me.uiTabPageConnection.Key = StringTable.CachedString396()
		resources.ApplyResources(Me.uiTabPageConnection, StringTable.CachedString397())
		Me.uiTabPageConnection.Name = StringTable.CachedString397()
		Me.uiTabPageConnection.TabStop = True
		'
		'uiTabPageDevices
		'
		Me.uiTabPageDevices.Controls.Add(Me.KryptonHeaderGroup5)
		Me.uiTabPageDevices.Key = StringTable.CachedString398()
		resources.ApplyResources(Me.uiTabPageDevices, StringTable.CachedString399())
		Me.uiTabPageDevices.Name = StringTable.CachedString399()
		Me.uiTabPageDevices.TabStop = True
		'
		'uiTabPageRoot
		'
		Me.uiTabPageRoot.Controls.Add(Me.Panel1)
		Me.uiTabPageRoot.Key = StringTable.CachedString400()
		resources.ApplyResources(Me.uiTabPageRoot, StringTable.CachedString401())
		Me.uiTabPageRoot.Name = StringTable.CachedString401()
		Me.uiTabPageRoot.TabStop = True
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.Color.White
		Me.Panel1.Controls.Add(Me.Label1)
		Me.Panel1.Controls.Add(Me.lblProductVersion)
		Me.Panel1.Controls.Add(Me.Label5)
		Me.Panel1.Controls.Add(Me.Label4)
		Me.Panel1.Controls.Add(Me.Label3)
		Me.Panel1.Controls.Add(Me.pictureBox2)
		resources.ApplyResources(Me.Panel1, StringTable.CachedString206())
		Me.Panel1.Name = StringTable.CachedString206()
		'
		'Label1
		'
		resources.ApplyResources(Me.Label1, StringTable.CachedString77())
		Me.Label1.Name = StringTable.CachedString77()
		'
		'lblProductVersion
		'
		resources.ApplyResources(Me.lblProductVersion, StringTable.CachedString402())
		Me.lblProductVersion.Name = StringTable.CachedString402()
		'
		'Label5
		'
		resources.ApplyResources(Me.Label5, StringTable.CachedString403())
		Me.Label5.Name = StringTable.CachedString403()
		'
		'Label4
		'
		resources.ApplyResources(Me.Label4, StringTable.CachedString404())
		Me.Label4.Name = StringTable.CachedString404()
		'
		'Label3
		'
		resources.ApplyResources(Me.Label3, StringTable.CachedString405())
		Me.Label3.Name = StringTable.CachedString405()
		'
		'pictureBox2
		'
		resources.ApplyResources(Me.pictureBox2, StringTable.CachedString406())
		Me.pictureBox2.Name = StringTable.CachedString406()
		Me.pictureBox2.TabStop = False
		'
		'Panel2
		'
		Me.Panel2.BackColor = System.Drawing.Color.Transparent
		Me.Panel2.Controls.Add(Me._uiAcceptButton)
		resources.ApplyResources(Me.Panel2, StringTable.CachedString214())
		Me.Panel2.Name = StringTable.CachedString214()
		'
		'_uiAcceptButton
		'
		resources.ApplyResources(Me._uiAcceptButton, StringTable.CachedString407())
		Me._uiAcceptButton.Name = StringTable.CachedString407()
		Me._uiAcceptButton.VisualStyle = CType(7, Janus.Windows.UI.VisualStyle)
		Me._uiAcceptButton.VisualStyleManager = Me.VisualStyleManager1
		'
		'uiImageList
		'
		Me.uiImageList.ImageStream = CType(resources.GetObject(StringTable.CachedString408()), System.Windows.Forms.ImageListStreamer)
		Me.uiImageList.TransparentColor = System.Drawing.Color.Transparent
		Me.uiImageList.Images.SetKeyName(0, StringTable.CachedString409())
		'
		'UpdateClient1
		'
		Me.UpdateClient1.BodyColor = System.Drawing.Color.White
		Me.UpdateClient1.Company = StringTable.CachedString410()
		Me.UpdateClient1.ContentColor = System.Drawing.SystemColors.GradientActiveCaption
		Me.UpdateClient1.ContentFont = New System.Drawing.Font(StringTable.CachedString411(), 8.0!)
		Me.UpdateClient1.ContentText = Nothing
		Me.UpdateClient1.HeaderColor = System.Drawing.SystemColors.ActiveCaption
		Me.UpdateClient1.Image = CType(resources.GetObject(StringTable.CachedString412()), System.Drawing.Image)
		Me.UpdateClient1.ImagePosition = New System.Drawing.Point(12, 21)
		Me.UpdateClient1.ImageSize = New System.Drawing.Size(48, 48)
		Me.UpdateClient1.OptionsMenu = Nothing
		Me.UpdateClient1.Owner = Me
		Me.UpdateClient1.Product = StringTable.CachedString413()
		Me.UpdateClient1.ShowDelay = 10000
		Me.UpdateClient1.Size = New System.Drawing.Size(400, 100)
		Me.UpdateClient1.TextPadding = New System.Windows.Forms.Padding(0)
		Me.UpdateClient1.TitleFont = New System.Drawing.Font(StringTable.CachedString414(), 9.75!, System.Drawing.FontStyle.Bold)
		Me.UpdateClient1.TitleText = Nothing
		Me.UpdateClient1.Version = Nothing
		'
		'ofdFirmware
		'
		resources.ApplyResources(Me.ofdFirmware, StringTable.CachedString415())
		'
		'SettingsForm
		'
		Me.AcceptButton = Me._uiAcceptButton
		resources.ApplyResources(Me, StringTable.CachedString7())
		Me.Controls.Add(Me.uipContent)
		Me.Controls.Add(Me.TopRebar1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.Name = StringTable.CachedString416()
		CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
		CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup1.ResumeLayout(False)
		CType(Me.KryptonHeaderGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup2.Panel.ResumeLayout(False)
		CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup2.ResumeLayout(False)
		CType(Me.KryptonHeaderGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup3.Panel.ResumeLayout(False)
		CType(Me.KryptonHeaderGroup3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup3.ResumeLayout(False)
		CType(Me.KryptonHeaderGroup5.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup5.Panel.ResumeLayout(False)
		CType(Me.KryptonHeaderGroup5, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup5.ResumeLayout(False)
		CType(Me._uiGrpDigiVuFirmware, System.ComponentModel.ISupportInitialize).EndInit()
		Me._uiGrpDigiVuFirmware.ResumeLayout(False)
		Me._uiGrpDigiVuFirmware.PerformLayout()
		CType(Me._uiGrpDigiVuSettings, System.ComponentModel.ISupportInitialize).EndInit()
		Me._uiGrpDigiVuSettings.ResumeLayout(False)
		Me._uiGrpDigiVuSettings.PerformLayout()
		CType(Me.uigrpActivities, System.ComponentModel.ISupportInitialize).EndInit()
		Me.uigrpActivities.ResumeLayout(False)
		Me.uigrpActivities.PerformLayout()
		CType(Me.nudDayToDownLoad, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonHeaderGroup4.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonHeaderGroup4, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonHeaderGroup4.ResumeLayout(False)
		CType(Me.uiCommandManager, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.uiPanelManager, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.uipContent, System.ComponentModel.ISupportInitialize).EndInit()
		Me.uipContent.ResumeLayout(False)
		Me.uipContentContainer.ResumeLayout(False)
		CType(Me.uiTabContent, System.ComponentModel.ISupportInitialize).EndInit()
		Me.uiTabContent.ResumeLayout(False)
		Me.uiTabPageLocationInfo.ResumeLayout(False)
		Me.uiTabPageDownload.ResumeLayout(False)
		Me.uiTabPageConnection.ResumeLayout(False)
		Me.uiTabPageDevices.ResumeLayout(False)
		Me.uiTabPageRoot.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
