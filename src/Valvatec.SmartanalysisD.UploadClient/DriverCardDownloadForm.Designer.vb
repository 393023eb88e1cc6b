<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DriverCardDownloadForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DriverCardDownloadForm))
        Dim JanusColorScheme1 As Janus.Windows.Common.JanusColorScheme = New Janus.Windows.Common.JanusColorScheme()
        Dim SuperTipSettings1 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings2 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Dim SuperTipSettings3 As Janus.Windows.Common.SuperTipSettings = New Janus.Windows.Common.SuperTipSettings()
        Me._uiMainPanel = New System.Windows.Forms.Panel()
        Me._uiTabControl = New Janus.Windows.UI.Tab.UITab()
        Me.UiTabPage1 = New Janus.Windows.UI.Tab.UITabPage()
        Me._uiPreShiftCheckControl = New PreShiftCheckControl()
        Me.UiTabPage2 = New Janus.Windows.UI.Tab.UITabPage()
        Me._uiSelectShiftsControl = New SelectShiftsControl()
        Me.VisualStyleManager1 = New Janus.Windows.Common.VisualStyleManager(Me.components)
        Me._uiButtonPanel = New System.Windows.Forms.Panel()
        Me._uiBackButton = New Janus.Windows.EditControls.UIButton()
        Me._uiCancelButton = New Janus.Windows.EditControls.UIButton()
        Me._uiDownloadNowButton = New Janus.Windows.EditControls.UIButton()
        Me._uiJanusSuperTip = New Janus.Windows.Common.JanusSuperTip(Me.components)
        Me._uiMainPanel.SuspendLayout()
        CType(Me._uiTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._uiTabControl.SuspendLayout()
        Me.UiTabPage1.SuspendLayout()
        Me.UiTabPage2.SuspendLayout()
        Me._uiButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_uiMainPanel
        '
        Me._uiMainPanel.Controls.Add(Me._uiTabControl)
        resources.ApplyResources(Me._uiMainPanel, "_uiMainPanel")
        Me._uiMainPanel.Name = "_uiMainPanel"
        '
        '_uiTabControl
        '
        resources.ApplyResources(Me._uiTabControl, "_uiTabControl")
        Me._uiTabControl.Name = "_uiTabControl"
        Me._uiTabControl.TabPages.AddRange(New Janus.Windows.UI.Tab.UITabPage() {Me.UiTabPage1, Me.UiTabPage2})
        '
        'UiTabPage1
        '
        Me.UiTabPage1.Controls.Add(Me._uiPreShiftCheckControl)
        resources.ApplyResources(Me.UiTabPage1, "UiTabPage1")
        Me.UiTabPage1.Name = "UiTabPage1"
        Me.UiTabPage1.TabStop = True
        '
        '_uiPreShiftCheckControl
        '
        resources.ApplyResources(Me._uiPreShiftCheckControl, "_uiPreShiftCheckControl")
        Me._uiPreShiftCheckControl.DriverCardInfo = Nothing
        Me._uiPreShiftCheckControl.Name = "_uiPreShiftCheckControl"
        '
        'UiTabPage2
        '
        Me.UiTabPage2.Controls.Add(Me._uiSelectShiftsControl)
        resources.ApplyResources(Me.UiTabPage2, "UiTabPage2")
        Me.UiTabPage2.Name = "UiTabPage2"
        Me.UiTabPage2.TabStop = True
        '
        '_uiSelectShiftsControl
        '
        resources.ApplyResources(Me._uiSelectShiftsControl, "_uiSelectShiftsControl")
        Me._uiSelectShiftsControl.DriverCardInfo = Nothing
        Me._uiSelectShiftsControl.LastLoadedDate = New Date(CType(0, Long))
        Me._uiSelectShiftsControl.Name = "_uiSelectShiftsControl"
        '
        'VisualStyleManager1
        '
        JanusColorScheme1.HighlightTextColor = System.Drawing.SystemColors.HighlightText
        JanusColorScheme1.Name = Global.Valvatec.SmartanalysisD.UploadClient.My.Resources.Downloader.wPSMDigital
        JanusColorScheme1.OfficeCustomColor = System.Drawing.Color.Empty
        JanusColorScheme1.VisualStyle = CType(5, Janus.Windows.Common.VisualStyle)
        Me.VisualStyleManager1.ColorSchemes.Add(JanusColorScheme1)
        Me.VisualStyleManager1.DefaultColorScheme = Global.Valvatec.SmartanalysisD.UploadClient.My.Resources.Downloader.wPSMDigital
        '
        '_uiButtonPanel
        '
        Me._uiButtonPanel.Controls.Add(Me._uiBackButton)
        Me._uiButtonPanel.Controls.Add(Me._uiCancelButton)
        Me._uiButtonPanel.Controls.Add(Me._uiDownloadNowButton)
        resources.ApplyResources(Me._uiButtonPanel, "_uiButtonPanel")
        Me._uiButtonPanel.Name = "_uiButtonPanel"
        '
        '_uiBackButton
        '
        resources.ApplyResources(Me._uiBackButton, "_uiBackButton")
        Me._uiBackButton.Name = "_uiBackButton"
        resources.ApplyResources(SuperTipSettings1, "SuperTipSettings1")
        SuperTipSettings1.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiBackButton, SuperTipSettings1)
        Me._uiBackButton.VisualStyleManager = Me.VisualStyleManager1
        '
        '_uiCancelButton
        '
        resources.ApplyResources(Me._uiCancelButton, "_uiCancelButton")
        Me._uiCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._uiCancelButton.Name = "_uiCancelButton"
        resources.ApplyResources(SuperTipSettings2, "SuperTipSettings2")
        SuperTipSettings2.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiCancelButton, SuperTipSettings2)
        Me._uiCancelButton.VisualStyleManager = Me.VisualStyleManager1
        '
        '_uiDownloadNowButton
        '
        resources.ApplyResources(Me._uiDownloadNowButton, "_uiDownloadNowButton")
        Me._uiDownloadNowButton.Name = "_uiDownloadNowButton"
        resources.ApplyResources(SuperTipSettings3, "SuperTipSettings3")
        SuperTipSettings3.ImageListProvider = Nothing
        Me._uiJanusSuperTip.SetSuperTip(Me._uiDownloadNowButton, SuperTipSettings3)
        Me._uiDownloadNowButton.VisualStyleManager = Me.VisualStyleManager1
        '
        '_uiJanusSuperTip
        '
        Me._uiJanusSuperTip.AutoPopDelay = 10000
        Me._uiJanusSuperTip.BodyWidth = 300
        Me._uiJanusSuperTip.ImageList = Nothing
        '
        'DriverCardDownloadForm
        '
        Me.AcceptButton = Me._uiDownloadNowButton
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._uiCancelButton
        Me.Controls.Add(Me._uiMainPanel)
        Me.Controls.Add(Me._uiButtonPanel)
        Me.Name = "DriverCardDownloadForm"
        Me._uiMainPanel.ResumeLayout(False)
        CType(Me._uiTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me._uiTabControl.ResumeLayout(False)
        Me.UiTabPage1.ResumeLayout(False)
        Me.UiTabPage2.ResumeLayout(False)
        Me._uiButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


    Friend WithEvents _uiMainPanel As System.Windows.Forms.Panel
    Friend WithEvents VisualStyleManager1 As Janus.Windows.Common.VisualStyleManager
    Friend WithEvents _uiTabControl As Janus.Windows.UI.Tab.UITab
    Friend WithEvents UiTabPage1 As Janus.Windows.UI.Tab.UITabPage
    Friend WithEvents _uiPreShiftCheckControl As PreShiftCheckControl
    Friend WithEvents UiTabPage2 As Janus.Windows.UI.Tab.UITabPage
    Friend WithEvents _uiSelectShiftsControl As SelectShiftsControl
    Friend WithEvents _uiButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _uiCancelButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents _uiDownloadNowButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents _uiJanusSuperTip As Janus.Windows.Common.JanusSuperTip
    Friend WithEvents _uiBackButton As Janus.Windows.EditControls.UIButton
End Class
