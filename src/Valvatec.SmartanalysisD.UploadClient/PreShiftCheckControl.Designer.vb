<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreShiftCheckControl
    Inherits System.Windows.Forms.UserControl

    ' Component overrides dispose to clean up their components.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not _reportViewerForm Is Nothing Then
                _reportViewerForm.Close()
            End If
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The Windows Forms Designer can now be used to modify this procedure.
    ' Do not modify it with the code editor - it could cause issues with the
    ' Windows Forms Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PreShiftCheckControl))
        Me.MainHeaderGroup = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.MainSplitContainer = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
        Me.AvailabilityHeaderGroup = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.HeaderLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.RemainingWeeklyWorkingLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.InfoLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.ReducedDailyRestsLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.RemainingWeeklyDriveLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.DriveTimeIncreasesLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.RemainingDailyDriveTimeLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.MinRestRequiredLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.NextRestRequiredTimeLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.RestTitleLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.MinRestRequiredTitleLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.NextRestTitleLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.DrivingTitleLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.RemainingDailyDriveLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.NextRestRequiredLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.MessagesHeaderGroup = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument
        Me.PrintPreviewDialog = New System.Windows.Forms.PrintPreviewDialog
        Me.DriverCardSummary = New DriverCardSummaryControl
        Me.AnalysisMessageList = New AnalysisMessageListControl
        CType(Me.MainHeaderGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainHeaderGroup.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainHeaderGroup.Panel.SuspendLayout()
        Me.MainHeaderGroup.SuspendLayout()
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainSplitContainer.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        CType(Me.MainSplitContainer.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        CType(Me.AvailabilityHeaderGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AvailabilityHeaderGroup.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AvailabilityHeaderGroup.Panel.SuspendLayout()
        Me.AvailabilityHeaderGroup.SuspendLayout()
        CType(Me.MessagesHeaderGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MessagesHeaderGroup.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MessagesHeaderGroup.Panel.SuspendLayout()
        Me.MessagesHeaderGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonHeaderGroup1
        '
        resources.ApplyResources(Me.MainHeaderGroup, "KryptonHeaderGroup1")
        Me.MainHeaderGroup.HeaderVisibleSecondary = False
        Me.MainHeaderGroup.Name = "KryptonHeaderGroup1"
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.MainHeaderGroup.Panel.Controls.Add(Me.MainSplitContainer)
        resources.ApplyResources(Me.MainHeaderGroup.Panel, "KryptonHeaderGroup1.Panel")
        Me.MainHeaderGroup.ValuesPrimary.Description = resources.GetString("KryptonHeaderGroup1.ValuesPrimary.Description")
        Me.MainHeaderGroup.ValuesPrimary.Heading = resources.GetString("KryptonHeaderGroup1.ValuesPrimary.Heading")
        Me.MainHeaderGroup.ValuesPrimary.Image = CType(resources.GetObject("KryptonHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        Me.MainHeaderGroup.ValuesSecondary.Heading = resources.GetString("KryptonHeaderGroup1.ValuesSecondary.Heading")
        '
        '_uiKryptonSplitContainer
        '
        Me.MainSplitContainer.ContainerBackStyle = CType(8, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.MainSplitContainer.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.MainSplitContainer, "_uiKryptonSplitContainer")
        Me.MainSplitContainer.Name = "_uiKryptonSplitContainer"
        '
        '_uiKryptonSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.Controls.Add(Me.DriverCardSummary)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.AvailabilityHeaderGroup)
        '
        '_uiKryptonSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.Controls.Add(Me.MessagesHeaderGroup)
        '
        '_uiAvailabilityHeaderGroup
        '
        resources.ApplyResources(Me.AvailabilityHeaderGroup, "_uiAvailabilityHeaderGroup")
        Me.AvailabilityHeaderGroup.HeaderVisibleSecondary = False
        Me.AvailabilityHeaderGroup.Name = "_uiAvailabilityHeaderGroup"
        Me.AvailabilityHeaderGroup.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        '
        '_uiAvailabilityHeaderGroup.Panel
        '
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.HeaderLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.RemainingWeeklyWorkingLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.InfoLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.ReducedDailyRestsLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.RemainingWeeklyDriveLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.DriveTimeIncreasesLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.RemainingDailyDriveTimeLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.MinRestRequiredLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.NextRestRequiredTimeLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.RestTitleLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.MinRestRequiredTitleLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.NextRestTitleLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.DrivingTitleLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.RemainingDailyDriveLabel)
        Me.AvailabilityHeaderGroup.Panel.Controls.Add(Me.NextRestRequiredLabel)
        Me.AvailabilityHeaderGroup.ValuesPrimary.Heading = resources.GetString("_uiAvailabilityHeaderGroup.ValuesPrimary.Heading")
        Me.AvailabilityHeaderGroup.ValuesPrimary.Image = CType(resources.GetObject("_uiAvailabilityHeaderGroup.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'KryptonLabel1
        '
        resources.ApplyResources(Me.HeaderLabel, "KryptonLabel1")
        Me.HeaderLabel.Name = "KryptonLabel1"
        Me.HeaderLabel.StateNormal.ShortText.Font = New System.Drawing.Font("KryptonLabel8.StateNormal.ShortText.Font", 7.5!)
        Me.HeaderLabel.Values.Text = resources.GetString("KryptonLabel1.Values.Text")
        '
        '_uiLblRemainingWeeklyWorkingTime
        '
        resources.ApplyResources(Me.RemainingWeeklyWorkingLabel, "_uiLblRemainingWeeklyWorkingTime")
        Me.RemainingWeeklyWorkingLabel.Name = "_uiLblRemainingWeeklyWorkingTime"
        Me.RemainingWeeklyWorkingLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.RemainingWeeklyWorkingLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemainingWeeklyWorkingLabel.Values.Text = resources.GetString("_uiLblRemainingWeeklyWorkingTime.Values.Text")
        '
        'KryptonLabel8
        '
        resources.ApplyResources(Me.InfoLabel, "KryptonLabel8")
        Me.InfoLabel.Name = "KryptonLabel8"
        Me.InfoLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.InfoLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLabel.Values.Text = resources.GetString("KryptonLabel8.Values.Text")
        '
        '_uiLblReducedDailyRests
        '
        resources.ApplyResources(Me.ReducedDailyRestsLabel, "_uiLblReducedDailyRests")
        Me.ReducedDailyRestsLabel.Name = "_uiLblReducedDailyRests"
        Me.ReducedDailyRestsLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.ReducedDailyRestsLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReducedDailyRestsLabel.Values.Text = resources.GetString("_uiLblReducedDailyRests.Values.Text")
        '
        '_uiLblRemainingWeeklyDriveTime
        '
        resources.ApplyResources(Me.RemainingWeeklyDriveLabel, "_uiLblRemainingWeeklyDriveTime")
        Me.RemainingWeeklyDriveLabel.Name = "_uiLblRemainingWeeklyDriveTime"
        Me.RemainingWeeklyDriveLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.RemainingWeeklyDriveLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemainingWeeklyDriveLabel.Values.Text = resources.GetString("_uiLblRemainingWeeklyDriveTime.Values.Text")
        '
        '_uiLblDriveTimeIncreases
        '
        resources.ApplyResources(Me.DriveTimeIncreasesLabel, "_uiLblDriveTimeIncreases")
        Me.DriveTimeIncreasesLabel.Name = "_uiLblDriveTimeIncreases"
        Me.DriveTimeIncreasesLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.DriveTimeIncreasesLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DriveTimeIncreasesLabel.Values.Text = resources.GetString("_uiLblDriveTimeIncreases.Values.Text")
        '
        '_uiLblRemainingDailyDriveTime
        '
        resources.ApplyResources(Me.RemainingDailyDriveTimeLabel, "_uiLblRemainingDailyDriveTime")
        Me.RemainingDailyDriveTimeLabel.Name = "_uiLblRemainingDailyDriveTime"
        Me.RemainingDailyDriveTimeLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.RemainingDailyDriveTimeLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemainingDailyDriveTimeLabel.Values.Text = resources.GetString("_uiLblRemainingDailyDriveTime.Values.Text")
        '
        '_uiLblMinRestRequired
        '
        resources.ApplyResources(Me.MinRestRequiredLabel, "_uiLblMinRestRequired")
        Me.MinRestRequiredLabel.Name = "_uiLblMinRestRequired"
        Me.MinRestRequiredLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.MinRestRequiredLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinRestRequiredLabel.Values.Text = resources.GetString("_uiLblMinRestRequired.Values.Text")
        '
        '_uiLblNextRestRequired
        '
        resources.ApplyResources(Me.NextRestRequiredTimeLabel, "_uiLblNextRestRequired")
        Me.NextRestRequiredTimeLabel.Name = "_uiLblNextRestRequired"
        Me.NextRestRequiredTimeLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.NextRestRequiredTimeLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NextRestRequiredTimeLabel.Values.Text = resources.GetString("_uiLblNextRestRequired.Values.Text")
        '
        'KryptonLabel6
        '
        resources.ApplyResources(Me.RestTitleLabel, "KryptonLabel6")
        Me.RestTitleLabel.Name = "KryptonLabel6"
        Me.RestTitleLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.RestTitleLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RestTitleLabel.Values.Text = resources.GetString("KryptonLabel6.Values.Text")
        '
        '_uiLblMinRestRequiredTitle
        '
        resources.ApplyResources(Me.MinRestRequiredTitleLabel, "_uiLblMinRestRequiredTitle")
        Me.MinRestRequiredTitleLabel.Name = "_uiLblMinRestRequiredTitle"
        Me.MinRestRequiredTitleLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.MinRestRequiredTitleLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinRestRequiredTitleLabel.Values.Text = resources.GetString("_uiLblMinRestRequiredTitle.Values.Text")
        '
        'KryptonLabel4
        '
        resources.ApplyResources(Me.NextRestTitleLabel, "KryptonLabel4")
        Me.NextRestTitleLabel.Name = "KryptonLabel4"
        Me.NextRestTitleLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.NextRestTitleLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NextRestTitleLabel.Values.Text = resources.GetString("KryptonLabel4.Values.Text")
        '
        'KryptonLabel3
        '
        resources.ApplyResources(Me.DrivingTitleLabel, "KryptonLabel3")
        Me.DrivingTitleLabel.Name = "KryptonLabel3"
        Me.DrivingTitleLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.DrivingTitleLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DrivingTitleLabel.Values.Text = resources.GetString("KryptonLabel3.Values.Text")
        '
        'KryptonLabel2
        '
        resources.ApplyResources(Me.RemainingDailyDriveLabel, "KryptonLabel2")
        Me.RemainingDailyDriveLabel.Name = "KryptonLabel2"
        Me.RemainingDailyDriveLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.RemainingDailyDriveLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemainingDailyDriveLabel.Values.Text = resources.GetString("KryptonLabel2.Values.Text")
        '
        '_uiLblNextRestRequiredTitle
        '
        resources.ApplyResources(Me.NextRestRequiredLabel, "_uiLblNextRestRequiredTitle")
        Me.NextRestRequiredLabel.Name = "_uiLblNextRestRequiredTitle"
        Me.NextRestRequiredLabel.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.NextRestRequiredLabel.StateNormal.ShortText.Font = New System.Drawing.Font("resource.Font", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NextRestRequiredLabel.Values.Text = resources.GetString("_uiLblNextRestRequiredTitle.Values.Text")
        '
        '_uiMessagesHeaderGroup
        '
        resources.ApplyResources(Me.MessagesHeaderGroup, "_uiMessagesHeaderGroup")
        Me.MessagesHeaderGroup.Name = "_uiMessagesHeaderGroup"
        Me.MessagesHeaderGroup.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        '
        '_uiMessagesHeaderGroup.Panel
        '
        Me.MessagesHeaderGroup.Panel.Controls.Add(Me.AnalysisMessageList)
        Me.MessagesHeaderGroup.StateNormal.HeaderSecondary.Content.ShortText.Color1 = System.Drawing.Color.Red
        Me.MessagesHeaderGroup.ValuesPrimary.Description = resources.GetString("_uiMessagesHeaderGroup.ValuesPrimary.Description")
        Me.MessagesHeaderGroup.ValuesPrimary.Heading = resources.GetString("_uiMessagesHeaderGroup.ValuesPrimary.Heading")
        Me.MessagesHeaderGroup.ValuesPrimary.Image = CType(resources.GetObject("_uiMessagesHeaderGroup.ValuesPrimary.Image"), System.Drawing.Image)
        Me.MessagesHeaderGroup.ValuesSecondary.Description = resources.GetString("_uiMessagesHeaderGroup.ValuesSecondary.Description")
        Me.MessagesHeaderGroup.ValuesSecondary.Heading = resources.GetString("_uiMessagesHeaderGroup.ValuesSecondary.Heading")
        '
        'PrintPreviewDialog1
        '
        resources.ApplyResources(Me.PrintPreviewDialog, "PrintPreviewDialog1")
        Me.PrintPreviewDialog.Name = "PrintPreviewDialog1"
        '
        '_uiDriverCardSummaryControl
        '
        Me.DriverCardSummary.DownloadInfo = Nothing
        Me.DriverCardSummary.LayoutKey = "CardAndManual"
        resources.ApplyResources(Me.DriverCardSummary, "_uiDriverCardSummaryControl")
        Me.DriverCardSummary.Name = "_uiDriverCardSummaryControl"
        '
        '_uiAnalysisMessageListControl
        '
        resources.ApplyResources(Me.AnalysisMessageList, "_uiAnalysisMessageListControl")
        Me.AnalysisMessageList.Messages = Nothing
        Me.AnalysisMessageList.Name = "_uiAnalysisMessageListControl"
        '
        'PreShiftCheckControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainHeaderGroup)
        Me.Name = "PreShiftCheckControl"
        CType(Me.MainHeaderGroup.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainHeaderGroup.Panel.ResumeLayout(False)
        CType(Me.MainHeaderGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainHeaderGroup.ResumeLayout(False)
        CType(Me.MainSplitContainer.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        CType(Me.MainSplitContainer.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplitContainer.ResumeLayout(False)
        CType(Me.AvailabilityHeaderGroup.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AvailabilityHeaderGroup.Panel.ResumeLayout(False)
        Me.AvailabilityHeaderGroup.Panel.PerformLayout()
        CType(Me.AvailabilityHeaderGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AvailabilityHeaderGroup.ResumeLayout(False)
        CType(Me.MessagesHeaderGroup.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MessagesHeaderGroup.Panel.ResumeLayout(False)
        CType(Me.MessagesHeaderGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MessagesHeaderGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainHeaderGroup As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents MainSplitContainer As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Friend WithEvents DriverCardSummary As DriverCardSummaryControl
    Friend WithEvents MessagesHeaderGroup As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents AnalysisMessageList As AnalysisMessageListControl
    Friend WithEvents AvailabilityHeaderGroup As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents RestTitleLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents MinRestRequiredTitleLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents NextRestTitleLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents DrivingTitleLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents RemainingDailyDriveLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents NextRestRequiredLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ReducedDailyRestsLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents RemainingWeeklyDriveLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents DriveTimeIncreasesLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents RemainingDailyDriveTimeLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents MinRestRequiredLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents NextRestRequiredTimeLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents RemainingWeeklyWorkingLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents InfoLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents HeaderLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
