<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DownloadForm))
        Dim UIStatusBarPanel1 As Janus.Windows.UI.StatusBar.UIStatusBarPanel = New Janus.Windows.UI.StatusBar.UIStatusBarPanel()
        Dim UIStatusBarPanel2 As Janus.Windows.UI.StatusBar.UIStatusBarPanel = New Janus.Windows.UI.StatusBar.UIStatusBarPanel()
        Dim JanusColorScheme1 As Janus.Windows.Common.JanusColorScheme = New Janus.Windows.Common.JanusColorScheme()
        Dim SuperTipSettings1 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings2 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings3 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings4 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings5 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings6 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings7 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Me.uiStbStatus = New Janus.Windows.UI.StatusBar.UIStatusBar()
        Me.VisualStyleManager1 = New Janus.Windows.Common.VisualStyleManager(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._uiMainNavigator = New Janus.Windows.UI.Tab.UITab()
        Me._uiNavigatorCardDownloadPage = New Janus.Windows.UI.Tab.UITabPage()
        Me._uiCardDownloadHeaderGroup = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me._uiDriverCardSummaryControl = New Valvatec.SmartanalysisD.UploadClient.DriverCardSummaryControl()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._uiBtnSelectShifts = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me._uiBtnPreShiftCheck = New ComponentFactory.Krypton.Toolkit.KryptonCheckButton()
        Me._uiNavigatorVuDownloadPage = New Janus.Windows.UI.Tab.UITabPage()
        Me.KryptonHeaderGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me._uiVuDownloadSummaryControl = New Valvatec.SmartanalysisD.UploadClient.VuDownloadSummaryControl()
        Me._uiNavigationMessagesPage = New Janus.Windows.UI.Tab.UITabPage()
        Me.KryptonHeaderGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me._uiMessageSummaryControl = New Valvatec.SmartanalysisD.UploadClient.MessageSummaryControl()
        Me._uiLocationPanel = New System.Windows.Forms.Panel()
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.uiLblLocationName = New System.Windows.Forms.Label()
        Me._uiProductLogoPanel = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me._uiProgressBar = New Valvatec.SmartanalysisD.UploadClient.TextProgressBar()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.uiBtnOpenFile = New Janus.Windows.EditControls.UIButton()
        Me.mFileContextMenu = New Janus.Windows.UI.CommandBars.UIContextMenu()
        Me.mCommandManager = New Janus.Windows.UI.CommandBars.UICommandManager(Me.components)
        Me.BottomRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.mCmdOpenSingleFile = New Janus.Windows.UI.CommandBars.UICommand("mCmdOpenSingleFile")
        Me.mCmdOpenMultipleFiles = New Janus.Windows.UI.CommandBars.UICommand("mCmdOpenMultipleFiles")
        Me.mCmdSelectShifts = New Janus.Windows.UI.CommandBars.UICommand("mCmdSelectShifts")
        Me.mCmdAppSettings = New Janus.Windows.UI.CommandBars.UICommand("mCmdAppSettings")
        Me.mCmdDoPreShiftCheck = New Janus.Windows.UI.CommandBars.UICommand("mCmdDoPreShiftCheck")
        Me.mDownloadContextMenu = New Janus.Windows.UI.CommandBars.UIContextMenu()
        Me.mCmdSelectShifts1 = New Janus.Windows.UI.CommandBars.UICommand("mCmdSelectShifts")
        Me.mCmdDoPreShiftCheck1 = New Janus.Windows.UI.CommandBars.UICommand("mCmdDoPreShiftCheck")
        Me.LeftRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.RightRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.TopRebar1 = New Janus.Windows.UI.CommandBars.UIRebar()
        Me.mCmdOpenSingleFile1 = New Janus.Windows.UI.CommandBars.UICommand("mCmdOpenSingleFile")
        Me.mCmdOpenMultipleFiles1 = New Janus.Windows.UI.CommandBars.UICommand("mCmdOpenMultipleFiles")
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me._uiBtnAppSettings = New Janus.Windows.EditControls.UIButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me._uiJanusSuperTip = New Janus.Windows.Common.JanusSuperTip(Me.components)
        Me._uiImageList = New System.Windows.Forms.ImageList(Me.components)
        Me._messageTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me._uiMainNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._uiMainNavigator.SuspendLayout()
        Me._uiNavigatorCardDownloadPage.SuspendLayout()
        CType(Me._uiCardDownloadHeaderGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._uiCardDownloadHeaderGroup.Panel.SuspendLayout()
        Me._uiCardDownloadHeaderGroup.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me._uiNavigatorVuDownloadPage.SuspendLayout()
        CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup2.Panel.SuspendLayout()
        Me.KryptonHeaderGroup2.SuspendLayout()
        Me._uiNavigationMessagesPage.SuspendLayout()
        CType(Me.KryptonHeaderGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup3.Panel.SuspendLayout()
        Me.KryptonHeaderGroup3.SuspendLayout()
        Me._uiLocationPanel.SuspendLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        Me._uiProductLogoPanel.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.mFileContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mCommandManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mDownloadContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'uiStbStatus
        '
        resources.ApplyResources(Me.uiStbStatus, "uiStbStatus")
        Me.uiStbStatus.Name = "uiStbStatus"
        UIStatusBarPanel1.BorderColor = System.Drawing.Color.Empty
        UIStatusBarPanel1.Key = "statusMessage"
        resources.ApplyResources(UIStatusBarPanel1, "UIStatusBarPanel1")
        UIStatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        UIStatusBarPanel2.BorderColor = System.Drawing.Color.Empty
        UIStatusBarPanel2.Key = "statusQueues"
        resources.ApplyResources(UIStatusBarPanel2, "UIStatusBarPanel2")
        Me.uiStbStatus.Panels.AddRange(New Janus.Windows.UI.StatusBar.UIStatusBarPanel() {UIStatusBarPanel1, UIStatusBarPanel2})
        Me.uiStbStatus.VisualStyleManager = Me.VisualStyleManager1
        '
        'VisualStyleManager1
        '
        JanusColorScheme1.HighlightTextColor = System.Drawing.SystemColors.HighlightText
        JanusColorScheme1.Name = "DBMANIA"
        JanusColorScheme1.OfficeCustomColor = System.Drawing.Color.Empty
        JanusColorScheme1.VisualStyle = Janus.Windows.Common.VisualStyle.Office2010
        Me.VisualStyleManager1.ColorSchemes.Add(JanusColorScheme1)
        Me.VisualStyleManager1.DefaultColorScheme = "DBMANIA"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._uiMainNavigator)
        Me.Panel1.Controls.Add(Me._uiLocationPanel)
        Me.Panel1.Controls.Add(Me._uiProductLogoPanel)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        '_uiMainNavigator
        '
        resources.ApplyResources(Me._uiMainNavigator, "_uiMainNavigator")
        Me._uiMainNavigator.Name = "_uiMainNavigator"
        resources.ApplyResources(SuperTipSettings1, "_uiMainNavigatorSetting")
        SuperTipSettings1.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiMainNavigator, SuperTipSettings1)
        Me._uiMainNavigator.TabPages.AddRange(New Janus.Windows.UI.Tab.UITabPage() {Me._uiNavigatorCardDownloadPage, Me._uiNavigatorVuDownloadPage, Me._uiNavigationMessagesPage})
        Me._uiMainNavigator.VisualStyleManager = Me.VisualStyleManager1
        '
        '_uiNavigatorCardDownloadPage
        '
        Me._uiNavigatorCardDownloadPage.Controls.Add(Me._uiCardDownloadHeaderGroup)
        resources.ApplyResources(Me._uiNavigatorCardDownloadPage, "_uiNavigatorCardDownloadPage")
        Me._uiNavigatorCardDownloadPage.Key = "_uiNavigatorCardDownloadPage"
        Me._uiNavigatorCardDownloadPage.Name = "_uiNavigatorCardDownloadPage"
        SuperTipSettings2.HeaderImage = CType(resources.GetObject("_uiNavigatorCardDownloadPageSetting.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings2, "_uiNavigatorCardDownloadPageSetting")
        SuperTipSettings2.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiNavigatorCardDownloadPage, SuperTipSettings2)
        Me._uiNavigatorCardDownloadPage.TabStop = True
        '
        '_uiCardDownloadHeaderGroup
        '
        resources.ApplyResources(Me._uiCardDownloadHeaderGroup, "_uiCardDownloadHeaderGroup")
        Me._uiCardDownloadHeaderGroup.HeaderVisibleSecondary = False
        Me._uiCardDownloadHeaderGroup.Name = "_uiCardDownloadHeaderGroup"
        '
        '_uiCardDownloadHeaderGroup.Panel
        '
        Me._uiCardDownloadHeaderGroup.Panel.Controls.Add(Me._uiDriverCardSummaryControl)
        Me._uiCardDownloadHeaderGroup.Panel.Controls.Add(Me.Panel2)
        Me._uiCardDownloadHeaderGroup.ValuesPrimary.Heading = resources.GetString("_uiCardDownloadHeaderGroup.ValuesPrimary.Heading")
        Me._uiCardDownloadHeaderGroup.ValuesPrimary.Image = CType(resources.GetObject("_uiCardDownloadHeaderGroup.ValuesPrimary.Image"), System.Drawing.Image)
        '
        '_uiDriverCardSummaryControl
        '
        Me._uiDriverCardSummaryControl.DownloadInfo = Nothing
        Me._uiDriverCardSummaryControl.LayoutKey = "CardAndManual"
        resources.ApplyResources(Me._uiDriverCardSummaryControl, "_uiDriverCardSummaryControl")
        Me._uiDriverCardSummaryControl.Name = "_uiDriverCardSummaryControl"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._uiBtnSelectShifts)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me._uiBtnPreShiftCheck)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        '_uiBtnSelectShifts
        '
        resources.ApplyResources(Me._uiBtnSelectShifts, "_uiBtnSelectShifts")
        Me._uiBtnSelectShifts.Name = "_uiBtnSelectShifts"
        Me._uiBtnSelectShifts.StateCheckedNormal.Back.Image = CType(resources.GetObject("resource.Image"), System.Drawing.Image)
        Me._uiBtnSelectShifts.StateCheckedTracking.Back.Image = CType(resources.GetObject("resource.Image1"), System.Drawing.Image)
        Me._uiBtnSelectShifts.StateCommon.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle
        Me._uiBtnSelectShifts.StateNormal.Back.Image = CType(resources.GetObject("resource.Image2"), System.Drawing.Image)
        Me._uiBtnSelectShifts.StateTracking.Back.Image = CType(resources.GetObject("resource.Image3"), System.Drawing.Image)
        SuperTipSettings3.HeaderImage = CType(resources.GetObject("_uiBtnSelectShiftsSetting.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings3, "_uiBtnSelectShiftsSetting")
        SuperTipSettings3.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiBtnSelectShifts, SuperTipSettings3)
        Me._uiBtnSelectShifts.Values.Text = resources.GetString("_uiBtnSelectShifts.Values.Text")
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        '_uiBtnPreShiftCheck
        '
        resources.ApplyResources(Me._uiBtnPreShiftCheck, "_uiBtnPreShiftCheck")
        Me._uiBtnPreShiftCheck.Name = "_uiBtnPreShiftCheck"
        Me._uiBtnPreShiftCheck.StateCheckedNormal.Back.Image = CType(resources.GetObject("resource.Image4"), System.Drawing.Image)
        Me._uiBtnPreShiftCheck.StateCheckedTracking.Back.Image = CType(resources.GetObject("resource.Image5"), System.Drawing.Image)
        Me._uiBtnPreShiftCheck.StateCommon.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle
        Me._uiBtnPreShiftCheck.StateNormal.Back.Image = CType(resources.GetObject("resource.Image6"), System.Drawing.Image)
        Me._uiBtnPreShiftCheck.StateTracking.Back.Image = CType(resources.GetObject("resource.Image7"), System.Drawing.Image)
        SuperTipSettings4.HeaderImage = CType(resources.GetObject("_uiBtnPreShiftCheckSetting.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings4, "_uiBtnPreShiftCheckSetting")
        SuperTipSettings4.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiBtnPreShiftCheck, SuperTipSettings4)
        Me._uiBtnPreShiftCheck.Values.Text = resources.GetString("_uiBtnPreShiftCheck.Values.Text")
        '
        '_uiNavigatorVuDownloadPage
        '
        Me._uiNavigatorVuDownloadPage.Controls.Add(Me.KryptonHeaderGroup2)
        resources.ApplyResources(Me._uiNavigatorVuDownloadPage, "_uiNavigatorVuDownloadPage")
        Me._uiNavigatorVuDownloadPage.Key = "_uiNavigatorVuDownloadPage"
        Me._uiNavigatorVuDownloadPage.Name = "_uiNavigatorVuDownloadPage"
        SuperTipSettings5.HeaderImage = CType(resources.GetObject("_uiNavigatorVuDownloadPageSetting.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings5, "_uiNavigatorVuDownloadPageSetting")
        SuperTipSettings5.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiNavigatorVuDownloadPage, SuperTipSettings5)
        Me._uiNavigatorVuDownloadPage.TabStop = True
        '
        'KryptonHeaderGroup2
        '
        resources.ApplyResources(Me.KryptonHeaderGroup2, "KryptonHeaderGroup2")
        Me.KryptonHeaderGroup2.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup2.Name = "KryptonHeaderGroup2"
        '
        'KryptonHeaderGroup2.Panel
        '
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me._uiVuDownloadSummaryControl)
        Me.KryptonHeaderGroup2.ValuesPrimary.Heading = resources.GetString("KryptonHeaderGroup2.ValuesPrimary.Heading")
        Me.KryptonHeaderGroup2.ValuesPrimary.Image = CType(resources.GetObject("KryptonHeaderGroup2.ValuesPrimary.Image"), System.Drawing.Image)
        '
        '_uiVuDownloadSummaryControl
        '
        resources.ApplyResources(Me._uiVuDownloadSummaryControl, "_uiVuDownloadSummaryControl")
        Me._uiVuDownloadSummaryControl.Description = ""
        Me._uiVuDownloadSummaryControl.Heading = ""
        Me._uiVuDownloadSummaryControl.Name = "_uiVuDownloadSummaryControl"
        '
        '_uiNavigationMessagesPage
        '
        Me._uiNavigationMessagesPage.Controls.Add(Me.KryptonHeaderGroup3)
        resources.ApplyResources(Me._uiNavigationMessagesPage, "_uiNavigationMessagesPage")
        Me._uiNavigationMessagesPage.Key = "_uiNavigationMessagesPage"
        Me._uiNavigationMessagesPage.Name = "_uiNavigationMessagesPage"
        Me._uiNavigationMessagesPage.TabStop = True
        '
        'KryptonHeaderGroup3
        '
        resources.ApplyResources(Me.KryptonHeaderGroup3, "KryptonHeaderGroup3")
        Me.KryptonHeaderGroup3.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup3.Name = "KryptonHeaderGroup3"
        '
        'KryptonHeaderGroup3.Panel
        '
        Me.KryptonHeaderGroup3.Panel.Controls.Add(Me._uiMessageSummaryControl)
        Me.KryptonHeaderGroup3.ValuesPrimary.Heading = resources.GetString("KryptonHeaderGroup3.ValuesPrimary.Heading")
        Me.KryptonHeaderGroup3.ValuesPrimary.Image = CType(resources.GetObject("KryptonHeaderGroup3.ValuesPrimary.Image"), System.Drawing.Image)
        '
        '_uiMessageSummaryControl
        '
        resources.ApplyResources(Me._uiMessageSummaryControl, "_uiMessageSummaryControl")
        Me._uiMessageSummaryControl.Messages = CType(Nothing, System.Collections.Generic.List(Of Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.MessageInfo))
        Me._uiMessageSummaryControl.Name = "_uiMessageSummaryControl"
        '
        '_uiLocationPanel
        '
        Me._uiLocationPanel.Controls.Add(Me.KryptonHeaderGroup1)
        resources.ApplyResources(Me._uiLocationPanel, "_uiLocationPanel")
        Me._uiLocationPanel.Name = "_uiLocationPanel"
        '
        'KryptonHeaderGroup1
        '
        resources.ApplyResources(Me.KryptonHeaderGroup1, "KryptonHeaderGroup1")
        Me.KryptonHeaderGroup1.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.uiLblLocationName)
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = resources.GetString("KryptonHeaderGroup1.ValuesPrimary.Heading")
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = CType(resources.GetObject("KryptonHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'uiLblLocationName
        '
        resources.ApplyResources(Me.uiLblLocationName, "uiLblLocationName")
        Me.uiLblLocationName.BackColor = System.Drawing.Color.Transparent
        Me.uiLblLocationName.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.uiLblLocationName.Name = "uiLblLocationName"
        '
        '_uiProductLogoPanel
        '
        Me._uiProductLogoPanel.Controls.Add(Me.Panel4)
        Me._uiProductLogoPanel.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me._uiProductLogoPanel, "_uiProductLogoPanel")
        Me._uiProductLogoPanel.Name = "_uiProductLogoPanel"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me._uiProgressBar)
        Me.Panel4.Controls.Add(Me.Panel9)
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Controls.Add(Me.uiBtnOpenFile)
        Me.Panel4.Controls.Add(Me.Panel8)
        Me.Panel4.Controls.Add(Me._uiBtnAppSettings)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        '_uiProgressBar
        '
        resources.ApplyResources(Me._uiProgressBar, "_uiProgressBar")
        Me._uiProgressBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me._uiProgressBar.Name = "_uiProgressBar"
        Me._uiProgressBar.SetProgress(55.0!)
        '
        'Panel9
        '
        resources.ApplyResources(Me.Panel9, "Panel9")
        Me.Panel9.Name = "Panel9"
        '
        'Panel7
        '
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.Name = "Panel7"
        '
        'uiBtnOpenFile
        '
        resources.ApplyResources(Me.uiBtnOpenFile, "uiBtnOpenFile")
        Me.uiBtnOpenFile.DropDownContextMenu = Me.mFileContextMenu
        Me.uiBtnOpenFile.Image = CType(resources.GetObject("uiBtnOpenFile.Image"), System.Drawing.Image)
        Me.uiBtnOpenFile.Name = "uiBtnOpenFile"
        SuperTipSettings6.HeaderImage = CType(resources.GetObject("uiBtnOpenFileSetting.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings6, "uiBtnOpenFileSetting")
        SuperTipSettings6.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me.uiBtnOpenFile, SuperTipSettings6)
        Me.uiBtnOpenFile.VisualStyleManager = Me.VisualStyleManager1
        '
        'mFileContextMenu
        '
        Me.mFileContextMenu.CommandManager = Me.mCommandManager
        Me.mFileContextMenu.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.mCmdOpenSingleFile1, Me.mCmdOpenMultipleFiles1})
        resources.ApplyResources(Me.mFileContextMenu, "mFileContextMenu")
        Me.mFileContextMenu.UseThemes = Janus.Windows.UI.InheritableBoolean.True
        Me.mFileContextMenu.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'mCommandManager
        '
        Me.mCommandManager.BottomRebar = Me.BottomRebar1
        Me.mCommandManager.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.mCmdOpenSingleFile, Me.mCmdOpenMultipleFiles, Me.mCmdSelectShifts, Me.mCmdAppSettings, Me.mCmdDoPreShiftCheck})
        Me.mCommandManager.ContainerControl = Me
        Me.mCommandManager.ContextMenus.AddRange(New Janus.Windows.UI.CommandBars.UIContextMenu() {Me.mDownloadContextMenu, Me.mFileContextMenu})
        Me.mCommandManager.Id = New System.Guid("9b59bb36-e35a-46c6-8500-b566c1def45a")
        Me.mCommandManager.LeftRebar = Me.LeftRebar1
        Me.mCommandManager.RightRebar = Me.RightRebar1
        Me.mCommandManager.TopRebar = Me.TopRebar1
        Me.mCommandManager.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        Me.mCommandManager.VisualStyleManager = Me.VisualStyleManager1
        '
        'BottomRebar1
        '
        Me.BottomRebar1.CommandManager = Me.mCommandManager
        resources.ApplyResources(Me.BottomRebar1, "BottomRebar1")
        Me.BottomRebar1.Name = "BottomRebar1"
        '
        'mCmdOpenSingleFile
        '
        resources.ApplyResources(Me.mCmdOpenSingleFile, "mCmdOpenSingleFile")
        Me.mCmdOpenSingleFile.Name = "mCmdOpenSingleFile"
        '
        'mCmdOpenMultipleFiles
        '
        resources.ApplyResources(Me.mCmdOpenMultipleFiles, "mCmdOpenMultipleFiles")
        Me.mCmdOpenMultipleFiles.Name = "mCmdOpenMultipleFiles"
        '
        'mCmdSelectShifts
        '
        Me.mCmdSelectShifts.CommandStyle = Janus.Windows.UI.CommandBars.CommandStyle.Text
        Me.mCmdSelectShifts.CommandType = Janus.Windows.UI.CommandBars.CommandType.ToggleButton
        resources.ApplyResources(Me.mCmdSelectShifts, "mCmdSelectShifts")
        Me.mCmdSelectShifts.Name = "mCmdSelectShifts"
        '
        'mCmdAppSettings
        '
        resources.ApplyResources(Me.mCmdAppSettings, "mCmdAppSettings")
        Me.mCmdAppSettings.Name = "mCmdAppSettings"
        '
        'mCmdDoPreShiftCheck
        '
        Me.mCmdDoPreShiftCheck.CommandType = Janus.Windows.UI.CommandBars.CommandType.ToggleButton
        resources.ApplyResources(Me.mCmdDoPreShiftCheck, "mCmdDoPreShiftCheck")
        Me.mCmdDoPreShiftCheck.Name = "mCmdDoPreShiftCheck"
        '
        'mDownloadContextMenu
        '
        Me.mDownloadContextMenu.CommandManager = Me.mCommandManager
        Me.mDownloadContextMenu.Commands.AddRange(New Janus.Windows.UI.CommandBars.UICommand() {Me.mCmdSelectShifts1, Me.mCmdDoPreShiftCheck1})
        resources.ApplyResources(Me.mDownloadContextMenu, "mDownloadContextMenu")
        Me.mDownloadContextMenu.UseThemes = Janus.Windows.UI.InheritableBoolean.True
        Me.mDownloadContextMenu.VisualStyle = Janus.Windows.UI.VisualStyle.Office2007
        '
        'mCmdSelectShifts1
        '
        resources.ApplyResources(Me.mCmdSelectShifts1, "mCmdSelectShifts1")
        Me.mCmdSelectShifts1.Name = "mCmdSelectShifts1"
        '
        'mCmdDoPreShiftCheck1
        '
        resources.ApplyResources(Me.mCmdDoPreShiftCheck1, "mCmdDoPreShiftCheck1")
        Me.mCmdDoPreShiftCheck1.Name = "mCmdDoPreShiftCheck1"
        '
        'LeftRebar1
        '
        Me.LeftRebar1.CommandManager = Me.mCommandManager
        resources.ApplyResources(Me.LeftRebar1, "LeftRebar1")
        Me.LeftRebar1.Name = "LeftRebar1"
        '
        'RightRebar1
        '
        Me.RightRebar1.CommandManager = Me.mCommandManager
        resources.ApplyResources(Me.RightRebar1, "RightRebar1")
        Me.RightRebar1.Name = "RightRebar1"
        '
        'TopRebar1
        '
        Me.TopRebar1.CommandManager = Me.mCommandManager
        resources.ApplyResources(Me.TopRebar1, "TopRebar1")
        Me.TopRebar1.Name = "TopRebar1"
        '
        'mCmdOpenSingleFile1
        '
        resources.ApplyResources(Me.mCmdOpenSingleFile1, "mCmdOpenSingleFile1")
        Me.mCmdOpenSingleFile1.Name = "mCmdOpenSingleFile1"
        '
        'mCmdOpenMultipleFiles1
        '
        resources.ApplyResources(Me.mCmdOpenMultipleFiles1, "mCmdOpenMultipleFiles1")
        Me.mCmdOpenMultipleFiles1.Name = "mCmdOpenMultipleFiles1"
        '
        'Panel8
        '
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.Name = "Panel8"
        '
        '_uiBtnAppSettings
        '
        resources.ApplyResources(Me._uiBtnAppSettings, "_uiBtnAppSettings")
        Me._uiBtnAppSettings.Image = CType(resources.GetObject("_uiBtnAppSettings.Image"), System.Drawing.Image)
        Me._uiBtnAppSettings.Name = "_uiBtnAppSettings"
        SuperTipSettings7.HeaderImage = CType(resources.GetObject("_uiBtnAppSettingsSetting.HeaderImage"), System.Drawing.Image)
        resources.ApplyResources(SuperTipSettings7, "_uiBtnAppSettingsSetting")
        SuperTipSettings7.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiBtnAppSettings, SuperTipSettings7)
        Me._uiBtnAppSettings.VisualStyleManager = Me.VisualStyleManager1
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        '_uiJanusSuperTip
        '
        Me._uiJanusSuperTip.AutoPopDelay = 10000
        Me._uiJanusSuperTip.BodyWidth = 300
        Me._uiJanusSuperTip.ImageList = Nothing
        Me._uiJanusSuperTip.InitialDelay = 500
        Me._uiJanusSuperTip.ShowAlways = True
        '
        '_uiImageList
        '
        Me._uiImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me._uiImageList, "_uiImageList")
        Me._uiImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'DownloadForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TopRebar1)
        Me.Controls.Add(Me.LeftRebar1)
        Me.Controls.Add(Me.BottomRebar1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.uiStbStatus)
        Me.HelpButton = True
        Me.Name = "DownloadForm"
        Me.Panel1.ResumeLayout(False)
        CType(Me._uiMainNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me._uiMainNavigator.ResumeLayout(False)
        Me._uiNavigatorCardDownloadPage.ResumeLayout(False)
        Me._uiCardDownloadHeaderGroup.Panel.ResumeLayout(False)
        CType(Me._uiCardDownloadHeaderGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me._uiCardDownloadHeaderGroup.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me._uiNavigatorVuDownloadPage.ResumeLayout(False)
        Me.KryptonHeaderGroup2.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup2.ResumeLayout(False)
        Me._uiNavigationMessagesPage.ResumeLayout(False)
        Me.KryptonHeaderGroup3.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup3.ResumeLayout(False)
        Me._uiLocationPanel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.PerformLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me._uiProductLogoPanel.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.mFileContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mCommandManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BottomRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mDownloadContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopRebar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents uiStbStatus As Janus.Windows.UI.StatusBar.UIStatusBar
    Friend WithEvents _uiLocationPanel As System.Windows.Forms.Panel
    Friend WithEvents mCommandManager As Janus.Windows.UI.CommandBars.UICommandManager
    Friend WithEvents BottomRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents mCmdOpenSingleFile As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents mCmdOpenMultipleFiles As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents LeftRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents RightRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents TopRebar1 As Janus.Windows.UI.CommandBars.UIRebar
    Friend WithEvents mFileContextMenu As Janus.Windows.UI.CommandBars.UIContextMenu
    Friend WithEvents mCmdOpenSingleFile1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents mCmdOpenMultipleFiles1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents VisualStyleManager1 As Janus.Windows.Common.VisualStyleManager
    Friend WithEvents _uiJanusSuperTip As Janus.Windows.Common.JanusSuperTip
    Friend WithEvents mCmdSelectShifts As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents mCmdAppSettings As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents mDownloadContextMenu As Janus.Windows.UI.CommandBars.UIContextMenu
    Friend WithEvents mCmdDoPreShiftCheck As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents mCmdDoPreShiftCheck1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents mCmdSelectShifts1 As Janus.Windows.UI.CommandBars.UICommand
    Friend WithEvents _uiProductLogoPanel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents uiLblLocationName As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents _uiProgressBar As Valvatec.SmartanalysisD.UploadClient.TextProgressBar
    Friend WithEvents uiBtnOpenFile As Janus.Windows.EditControls.UIButton
    Friend WithEvents _uiBtnAppSettings As Janus.Windows.EditControls.UIButton
    Friend WithEvents _uiMainNavigator As Janus.Windows.UI.Tab.UITab
    Friend WithEvents _uiNavigatorCardDownloadPage As Janus.Windows.UI.Tab.UITabPage
    Friend WithEvents _uiNavigatorVuDownloadPage As Janus.Windows.UI.Tab.UITabPage
    Friend WithEvents _uiCardDownloadHeaderGroup As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents _uiDriverCardSummaryControl As Valvatec.SmartanalysisD.UploadClient.DriverCardSummaryControl
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _uiBtnSelectShifts As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents _uiBtnPreShiftCheck As ComponentFactory.Krypton.Toolkit.KryptonCheckButton
    Friend WithEvents KryptonHeaderGroup2 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents _uiVuDownloadSummaryControl As Valvatec.SmartanalysisD.UploadClient.VuDownloadSummaryControl
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents _uiImageList As System.Windows.Forms.ImageList
    Friend WithEvents _uiNavigationMessagesPage As Janus.Windows.UI.Tab.UITabPage
    Friend WithEvents KryptonHeaderGroup3 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents _uiMessageSummaryControl As Valvatec.SmartanalysisD.UploadClient.MessageSummaryControl
    Friend WithEvents _messageTimer As System.Windows.Forms.Timer
End Class
