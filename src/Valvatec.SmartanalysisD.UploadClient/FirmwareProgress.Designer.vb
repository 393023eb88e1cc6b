Imports Owf.Controls
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FirmwareProgress
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FirmwareProgress))
        Me.ProgressBarFirmware = New System.Windows.Forms.ProgressBar()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.CloseButton = New Janus.Windows.EditControls.UIButton()
        Me.MainTab = New Janus.Windows.UI.Tab.UITab()
        Me.MainTabPage = New Janus.Windows.UI.Tab.UITabPage()
        CType(Me.MainTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTab.SuspendLayout()
        Me.MainTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProgressBarFirmware
        '
        resources.ApplyResources(Me.ProgressBarFirmware, "probarFirmware")
        Me.ProgressBarFirmware.Name = "probarFirmware"
        '
        'ProgressLabel
        '
        resources.ApplyResources(Me.ProgressLabel, "lblProgress")
        Me.ProgressLabel.BackColor = System.Drawing.Color.Transparent
        Me.ProgressLabel.Name = "lblProgress"
        '
        'CloseButton
        '
        resources.ApplyResources(Me.CloseButton, "uibtnClose")
        Me.CloseButton.Name = "uibtnClose"
        Me.CloseButton.VisualStyle = CType(5, Janus.Windows.UI.VisualStyle)
        '
        'MainTab
        '
        resources.ApplyResources(Me.MainTab, "UiTab1")
        Me.MainTab.Name = "UiTab1"
        Me.MainTab.ShowTabs = False
        Me.MainTab.TabPages.AddRange(New Janus.Windows.UI.Tab.UITabPage() {Me.MainTabPage})
        Me.MainTab.VisualStyle = CType(1, Janus.Windows.UI.Tab.TabVisualStyle)
        '
        'MainTabPage
        '
        Me.MainTabPage.Controls.Add(Me.ProgressLabel)
        resources.ApplyResources(Me.MainTabPage, "UiTabPage1")
        Me.MainTabPage.Name = "UiTabPage1"
        Me.MainTabPage.TabStop = True
        '
        'FirmwareProgress
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ProgressBarFirmware)
        Me.Controls.Add(Me.MainTab)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FirmwareProgress"
        CType(Me.MainTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTab.ResumeLayout(False)
        Me.MainTabPage.ResumeLayout(False)
        Me.MainTabPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProgressBarFirmware As ProgressBar
    Friend WithEvents ProgressLabel As Label
    Friend WithEvents CloseButton As Janus.Windows.EditControls.UIButton
    Friend WithEvents MainTab As Janus.Windows.UI.Tab.UITab
    Friend WithEvents MainTabPage As Janus.Windows.UI.Tab.UITabPage
End Class
