Imports Valvatec.DigitalTachograph.Entities
Imports Valvatec.SmartanalysisD.UploadClient
Imports LibraryResources = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources
Imports WmiProcess = Valvatec.SmartanalysisD.UploadClient.ROOT.CIMV2.Process

Namespace Global.App.Strings

    ''' <summary>
    ''' The strings the code looks up by number. An entry that must match something in the code
    ''' (a control, property, type, key, file ID, setting or configuration name, or a syntax such
    ''' as a format, filter, separator or line break) returns that value, computed from what it
    ''' matches where it can be; every other entry returns a neutral value naming itself.
    ''' </summary>
    Friend NotInheritable Class StringTable

        ''' <summary>
        ''' The constructor is private and every member is Shared, so the class is never
        ''' instantiated. Each entry is a fresh call with no caching, so values computed from
        ''' settings or system fonts reflect their state at the moment of the call.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>The file extensions of the vuFileExtensions setting, e.g. ".esm", ".crd", ".ddd".</summary>
        Private Shared Function FileExtensions() As String()
            ' The setting is read again on every call, so a changed vuFileExtensions value shows
            ' up in the next lookup. RemoveEmptyEntries drops the gaps left by doubled or trailing
            ' separators: ".esm;;.ddd;" gives two entries, and an empty setting gives a
            ' zero-length array. MainController's LoadSettings splits the same setting without
            ' this option, so its list can contain empty strings.
            Return My.Settings.vuFileExtensions.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        Friend Shared Function CachedString7() As String
            ' In Windows Forms localized designer resources, "$this" is the key prefix for the
            ' form itself rather than for a child control.
            Return "$this"
        End Function

        Friend Shared Function CachedString77() As String
            ' NameOf is evaluated at compile time and yields only the member's own name, here
            ' "Label1". Renaming the control renames this value too, and removing the control
            ' stops the build instead of leaving a stale string.
            Return NameOf(SettingsForm.Label1)
        End Function

        Friend Shared Function CachedString79() As String
            ' MainController passes this as the milenage file name when a card read completes,
            ' meaning the download has no source file name.
            Return String.Empty
        End Function

        Friend Shared Function CachedString102() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup1)
        End Function

        Friend Shared Function CachedString105() As String
            ' The value joins the control name to a nested property path, giving
            ' "KryptonHeaderGroup1.ValuesPrimary.Heading", the dotted key form used for designer
            ' resources. Only the control part follows a rename; the property path is literal
            ' text.
            Return NameOf(SettingsForm.KryptonHeaderGroup1) & ".ValuesPrimary.Heading"
        End Function

        Friend Shared Function CachedString106() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup1) & ".ValuesPrimary.Image"
        End Function

        Friend Shared Function CachedString107() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup1) & ".ValuesSecondary.Heading"
        End Function

        Friend Shared Function CachedString205() As String
            Return "CachedString205"
        End Function

        Friend Shared Function CachedString206() As String
            Return NameOf(SettingsForm.Panel1)
        End Function

        Friend Shared Function CachedString214() As String
            Return NameOf(SettingsForm.Panel2)
        End Function

        Friend Shared Function CachedString231() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup2)
        End Function

        Friend Shared Function CachedString232() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup2) & ".ValuesPrimary.Heading"
        End Function

        Friend Shared Function CachedString233() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup2) & ".ValuesPrimary.Image"
        End Function

        Friend Shared Function CachedString237() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup3)
        End Function

        Friend Shared Function CachedString238() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup3) & ".ValuesPrimary.Heading"
        End Function

        Friend Shared Function CachedString239() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup3) & ".ValuesPrimary.Image"
        End Function

        Friend Shared Function CachedString254() As String
            Return NameOf(SettingsForm.BottomRebar1)
        End Function

        Friend Shared Function CachedString258() As String
            Return NameOf(SettingsForm.LeftRebar1)
        End Function

        Friend Shared Function CachedString259() As String
            Return NameOf(SettingsForm.RightRebar1)
        End Function

        Friend Shared Function CachedString260() As String
            Return NameOf(SettingsForm.TopRebar1)
        End Function

        Friend Shared Function CachedString278() As String
            ' Environment.NewLine is the platform line break, "\r\n" on Windows. MainController
            ' inserts it as a separate format argument when building multi-line message box texts
            ' and when joining the close prompt with its queue count.
            Return Environment.NewLine
        End Function

        Friend Shared Function CachedString301() As String
            Return NameOf(SettingsForm.lblVersion)
        End Function

        Friend Shared Function CachedString313() As String
            Return NameOf(SettingsForm.uiChkShowConnectionDiagnostics)
        End Function

        Friend Shared Function CachedString322() As String
            Return "CachedString322"
        End Function

        Friend Shared Function CachedString332() As String
            Return "CachedString332 {0}"
        End Function

        Friend Shared Function CachedString333() As String
            Return NameOf(SettingsForm.uiCmdFile)
        End Function

        Friend Shared Function CachedString334() As String
            Return NameOf(SettingsForm.uiCmdExit)
        End Function

        Friend Shared Function CachedString335() As String
            Return NameOf(SettingsForm.uiCmdHelp)
        End Function

        Friend Shared Function CachedString336() As String
            Return NameOf(SettingsForm.uiCmdAbout)
        End Function

        Friend Shared Function CachedString337() As String
            Return NameOf(SettingsForm.uiCmdCheckUpdate)
        End Function

        Friend Shared Function CachedString338() As String
            Return NameOf(SettingsForm.uiCmdOpen)
        End Function

        Friend Shared Function CachedString339() As String
            Return NameOf(SettingsForm.uiBtnSelectLocation)
        End Function

        Friend Shared Function CachedString340() As String
            Return NameOf(SettingsForm.uiLblSelectedLocation)
        End Function

        Friend Shared Function CachedString341() As String
            Return NameOf(SettingsForm.uiLblSelectedLocationTitle)
        End Function

        Friend Shared Function CachedString342() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup2) & ".ValuesSecondary.Heading"
        End Function

        Friend Shared Function CachedString343() As String
            ' NameOf on a type member gives just "Checked", not "CheckBox.Checked", so the value
            ' is a bare property name.
            Return NameOf(CheckBox.Checked)
        End Function

        Friend Shared Function CachedString344() As String
            ' NameOf reaches through the generated settings class and returns only
            ' "blankGridOnCardRemoval". Renaming the setting in the designer therefore updates
            ' this value.
            Return NameOf(My.MySettings.blankGridOnCardRemoval)
        End Function

        Friend Shared Function CachedString345() As String
            Return NameOf(SettingsForm.uiChkClearDriverData)
        End Function

        Friend Shared Function CachedString346() As String
            Return NameOf(SettingsForm.uiChkAllowSelectShifts)
        End Function

        Friend Shared Function CachedString347() As String
            Return NameOf(SettingsForm.uiChkAskDriverType)
        End Function

        Friend Shared Function CachedString348() As String
            Return NameOf(SettingsForm.uiChkDoVUDownloads)
        End Function

        Friend Shared Function CachedString349() As String
            Return NameOf(SettingsForm.uiChkDoDriverCardDownloads)
        End Function

        Friend Shared Function CachedString350() As String
            Return NameOf(SettingsForm.uiChkEnableOpenFile)
        End Function

        Friend Shared Function CachedString351() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup3) & ".ValuesSecondary.Heading"
        End Function

        Friend Shared Function CachedString352() As String
            Return NameOf(SettingsForm.uiLblConnectionDiagnosticsPrompt)
        End Function

        Friend Shared Function CachedString353() As String
            Return NameOf(SettingsForm.uiBtnConnectionTest)
        End Function

        Friend Shared Function CachedString354() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup5)
        End Function

        Friend Shared Function CachedString355() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup5) & ".ValuesPrimary.Heading"
        End Function

        Friend Shared Function CachedString356() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup5) & ".ValuesPrimary.Image"
        End Function

        Friend Shared Function CachedString357() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup5) & ".ValuesSecondary.Heading"
        End Function

        Friend Shared Function CachedString358() As String
            ' NameOf keeps the leading underscore, so the value is "_uiGrpDigiVuFirmware" exactly
            ' as the member is declared.
            Return NameOf(SettingsForm._uiGrpDigiVuFirmware)
        End Function

        Friend Shared Function CachedString359() As String
            Return NameOf(SettingsForm.uibtnFirmware)
        End Function

        Friend Shared Function CachedString360() As String
            Return NameOf(SettingsForm.LinkLabel1)
        End Function

        Friend Shared Function CachedString361() As String
            Return NameOf(SettingsForm.lblBuildDate)
        End Function

        Friend Shared Function CachedString362() As String
            Return NameOf(SettingsForm.lblBuild)
        End Function

        Friend Shared Function CachedString363() As String
            Return NameOf(SettingsForm.lblSerialNumber)
        End Function

        Friend Shared Function CachedString364() As String
            Return NameOf(SettingsForm.lblSerial)
        End Function

        Friend Shared Function CachedString365() As String
            Return NameOf(SettingsForm.lblVersionNumber)
        End Function

        Friend Shared Function CachedString366() As String
            Return NameOf(SettingsForm._uiGrpDigiVuSettings)
        End Function

        Friend Shared Function CachedString367() As String
            Return NameOf(SettingsForm.uibtnApplySettings)
        End Function

        Friend Shared Function CachedString368() As String
            Return NameOf(SettingsForm.chkVDOAdditionalData)
        End Function

        Friend Shared Function CachedString369() As String
            Return NameOf(SettingsForm.chkDriverCard)
        End Function

        Friend Shared Function CachedString370() As String
            Return NameOf(SettingsForm.chkTechnicalData)
        End Function

        Friend Shared Function CachedString371() As String
            Return NameOf(SettingsForm.chkDetailedSpeed)
        End Function

        Friend Shared Function CachedString372() As String
            Return NameOf(SettingsForm.chkEventsAndFaults)
        End Function

        Friend Shared Function CachedString373() As String
            Return NameOf(SettingsForm.chkActivities)
        End Function

        Friend Shared Function CachedString374() As String
            Return NameOf(SettingsForm.chkOverView)
        End Function

        Friend Shared Function CachedString375() As String
            Return NameOf(SettingsForm.uigrpActivities)
        End Function

        Friend Shared Function CachedString376() As String
            Return NameOf(SettingsForm.rdbAllActivities)
        End Function

        Friend Shared Function CachedString377() As String
            Return NameOf(SettingsForm.rdbSinceLastDownload)
        End Function

        Friend Shared Function CachedString378() As String
            Return NameOf(SettingsForm.rdbLastDays)
        End Function

        Friend Shared Function CachedString379() As String
            Return NameOf(SettingsForm.Label12)
        End Function

        Friend Shared Function CachedString380() As String
            Return NameOf(SettingsForm.nudDayToDownLoad)
        End Function

        Friend Shared Function CachedString381() As String
            Return NameOf(SettingsForm.KryptonHeaderGroup4)
        End Function

        Friend Shared Function CachedString382() As String
            Return "4a7f2c1e-8b3d-4e6a-9c5f-1d2e3f4a5b6c"
        End Function

        Friend Shared Function CachedString383() As String
            Return NameOf(SettingsForm.uiCmdExit1)
        End Function

        Friend Shared Function CachedString384() As String
            Return NameOf(SettingsForm.uiCmdAbout1)
        End Function

        Friend Shared Function CachedString385() As String
            Return NameOf(SettingsForm.uiCmdCheckUpdate1)
        End Function

        Friend Shared Function CachedString386() As String
            Return "7c1d9e2f-3a4b-4c5d-8e6f-9a0b1c2d3e4f"
        End Function

        Friend Shared Function CachedString387() As String
            Return "2e3f4a5b-6c7d-4e8f-9a0b-1c2d3e4f5a6b"
        End Function

        Friend Shared Function CachedString388() As String
            Return "9b0c1d2e-3f4a-4b5c-8d6e-7f8a9b0c1d2e"
        End Function

        Friend Shared Function CachedString389() As String
            Return NameOf(SettingsForm.uipContent)
        End Function

        Friend Shared Function CachedString390() As String
            Return NameOf(SettingsForm.uipContentContainer)
        End Function

        Friend Shared Function CachedString391() As String
            Return NameOf(SettingsForm.uiTabContent)
        End Function

        Friend Shared Function CachedString392() As String
            Return NameOf(SettingsForm.uiTabPageLocationInfo)
        End Function

        Friend Shared Function CachedString393() As String
            ' Two numbers return the same control name, here and in the entries just above and
            ' below for the other tab pages. A rename of the tab page changes both values
            ' together.
            Return NameOf(SettingsForm.uiTabPageLocationInfo)
        End Function

        Friend Shared Function CachedString394() As String
            Return NameOf(SettingsForm.uiTabPageDownload)
        End Function

        Friend Shared Function CachedString395() As String
            Return NameOf(SettingsForm.uiTabPageDownload)
        End Function

        Friend Shared Function CachedString396() As String
            Return NameOf(SettingsForm.uiTabPageConnection)
        End Function

        Friend Shared Function CachedString397() As String
            Return NameOf(SettingsForm.uiTabPageConnection)
        End Function

        Friend Shared Function CachedString398() As String
            Return NameOf(SettingsForm.uiTabPageDevices)
        End Function

        Friend Shared Function CachedString399() As String
            Return NameOf(SettingsForm.uiTabPageDevices)
        End Function

        Friend Shared Function CachedString400() As String
            Return NameOf(SettingsForm.uiTabPageRoot)
        End Function

        Friend Shared Function CachedString401() As String
            Return NameOf(SettingsForm.uiTabPageRoot)
        End Function

        Friend Shared Function CachedString402() As String
            Return NameOf(SettingsForm.lblProductVersion)
        End Function

        Friend Shared Function CachedString403() As String
            Return NameOf(SettingsForm.Label5)
        End Function

        Friend Shared Function CachedString404() As String
            Return NameOf(SettingsForm.Label4)
        End Function

        Friend Shared Function CachedString405() As String
            Return NameOf(SettingsForm.Label3)
        End Function

        Friend Shared Function CachedString406() As String
            Return NameOf(SettingsForm.pictureBox2)
        End Function

        Friend Shared Function CachedString407() As String
            Return NameOf(SettingsForm._uiAcceptButton)
        End Function

        Friend Shared Function CachedString408() As String
            ' The control name followed by ".ImageStream" is the key form under which an image
            ' list's serialized images are stored in form resources.
            Return NameOf(SettingsForm.uiImageList) & ".ImageStream"
        End Function

        Friend Shared Function CachedString409() As String
            Return "CachedString409"
        End Function

        Friend Shared Function CachedString410() As String
            Return "CachedString410"
        End Function

        Friend Shared Function CachedString411() As String
            ' This comes from the running system's default UI font, so it can differ between
            ' machines and is not a fixed literal.
            Return SystemFonts.DefaultFont.FontFamily.Name
        End Function

        Friend Shared Function CachedString412() As String
            Return NameOf(SettingsForm.UpdateClient1) & ".Image"
        End Function

        Friend Shared Function CachedString413() As String
            Return "CachedString413"
        End Function

        Friend Shared Function CachedString414() As String
            ' This is computed exactly like CachedString411, so the two entries always return the
            ' same family name.
            Return SystemFonts.DefaultFont.FontFamily.Name
        End Function

        Friend Shared Function CachedString415() As String
            Return NameOf(SettingsForm.ofdFirmware)
        End Function

        Friend Shared Function CachedString416() As String
            ' NameOf on a type gives its simple name, "SettingsForm", without a namespace.
            Return NameOf(SettingsForm)
        End Function

        Friend Shared Function CachedString417() As String
            Return " "
        End Function

        Friend Shared Function CachedString418() As String
            Return "CachedString418"
        End Function

        Friend Shared Function CachedString419() As String
            Return "CachedString419"
        End Function

        Friend Shared Function CachedString420() As String
            ' NameOf on a nested or namespaced type yields only the last segment, so the Valnenix
            ' configuration namespace does not appear in any of these three values.
            Return NameOf(Valnenix.digiDevice.digivu2Configuration.DownloadControl)
        End Function

        Friend Shared Function CachedString421() As String
            Return NameOf(Valnenix.digiDevice.digivu2Configuration.StandardDownloadProfile)
        End Function

        Friend Shared Function CachedString422() As String
            Return NameOf(Valnenix.digiDevice.digivuConfiguration.ExtendedOptions)
        End Function

        Friend Shared Function CachedString423() As String
            ' A three-part dotted format. For example, arguments 1, 2 and 3 produce "1.2.3".
            Return "{0}.{1}.{2}"
        End Function

        Friend Shared Function CachedString430() As String
            Return "CachedString430"
        End Function

        Friend Shared Function CachedString432() As String
            ' MoveTachographCardToCorrectFlow uses this ID to pick the tachograph application file
            ' out of the driver card master file's Files. SaveDriverCardFile uses the same ID
            ' through the master file's indexer.
            Return TachographApplicationFile.FileIDString
        End Function

        Friend Shared Function CachedString433() As String
            ' The ID is read through a new DriverCardDownloadFile built with Nothing, and the
            ' instance is not kept. The card flow uses this hex-form ID to find the download file
            ' inside the tachograph file, and writes the new four-byte download date into that
            ' file's Contents.
            Return New DriverCardDownloadFile(Nothing).FileIDHexString
        End Function

        Friend Shared Function CachedString436() As String
            ' The card flow formats this with waitCount.ToString for each second it waits for the
            ' new-driver answer, so the traced counts run 0 to 4 in the first wait and 0 to 9 in
            ' the second.
            Return "CachedString436 {0}"
        End Function

        Friend Shared Function CachedString446() As String
            ' QueueVUDownloads compares each download's FileType against this label with Equals.
            ' The match therefore depends on the download objects storing exactly the same
            ' resource text.
            Return LibraryResources.LABEL_FILETYPE_VU
        End Function

        Friend Shared Function CachedString447() As String
            ' This is the driver card counterpart of CachedString446, compared the same way. A
            ' FileType matching neither label is skipped and not queued.
            Return LibraryResources.LABEL_FILETYPE_DRIVERCARD
        End Function

        Friend Shared Function CachedString451() As String
            Return "CachedString451"
        End Function

        Friend Shared Function CachedString452() As String
            Return "CachedString452"
        End Function

        Friend Shared Function CachedString453() As String
            Return "CachedString453"
        End Function

        Friend Shared Function CachedString454() As String
            Return "CachedString454"
        End Function

        Friend Shared Function CachedString455() As String
            ' SaveDriverCardFile fills this with the first letter of the holder's first names and
            ' the trimmed surname, giving an initial, a space and the surname.
            Return "{0} {1}"
        End Function

        Friend Shared Function CachedString456() As String
            ' This builds the saved card file name from the UTC timestamp, holder name and card
            ' number. With no driver card in the reader, both later fields are empty, so the
            ' result is the fourteen-digit stamp followed by two spaces.
            Return "{0} {1} {2}"
        End Function

        Friend Shared Function CachedString457() As String
            ' This format gives fourteen digits with a 24-hour clock ("HH"), month as "MM" and
            ' minutes as "mm". Changing the case changes the meaning. The fixed width makes names
            ' sort by time. Because the resolution is one second, two saves of the same card
            ' within a second get the same name, and FileMode.Create replaces the first file.
            Return "yyyyMMddHHmmss"
        End Function

        Friend Shared Function CachedString458() As String
            ' This is the last configured extension, dot included. For example, ".esm;.crd;.ddd"
            ' gives ".ddd", which becomes the binary file suffix in SaveDriverCardFile and
            ' SaveVuFile. An empty setting leaves no entries, so Last throws
            ' InvalidOperationException.
            Return FileExtensions().Last()
        End Function

        Friend Shared Function CachedString459() As String
            ' SaveDriverCardFile and SaveVuFile append this to the same base name for the XML
            ' copy. The XML and binary files therefore differ only in extension.
            Return ".xml"
        End Function

        Friend Shared Function CachedString460() As String
            ' The format is identical to CachedString456 but separate. SaveVuFile fills it with
            ' timestamp, registration number and identification number, so changing one entry does
            ' not change the other.
            Return "{0} {1} {2}"
        End Function

        Friend Shared Function CachedString462() As String
            Return "CachedString462"
        End Function

        Friend Shared Function CachedString463() As String
            Return "CachedString463"
        End Function

        Friend Shared Function CachedString464() As String
            ' This is the middle of an OpenFileDialog filter. The display text goes before it and
            ' the all-files part after it. For ".esm;.crd;.ddd" the result is
            ' "|*.esm;*.crd;*.ddd|", and an empty extension list gives "|*|", which matches every
            ' file.
            Return "|*" & String.Join(";*", FileExtensions()) & "|"
        End Function

        Friend Shared Function CachedString465() As String
            ' This closes the filter started by CachedString464 with a pattern that matches every
            ' file. The full filter string ends up with two description and pattern pairs.
            Return "|*.*"
        End Function

        Friend Shared Function CachedString466() As String
            ' OpenFileDialog.DefaultExt takes the extension without its dot, so ".ddd" becomes
            ' "ddd". Like CachedString458, this throws when the setting yields no entries.
            Return FileExtensions().Last().TrimStart("."c)
        End Function

        Friend Shared Function CachedString467() As String
            Return "CachedString467"
        End Function

        Friend Shared Function CachedString468() As String
            ' The upload-failed handler fills this with the request id and the service's result
            ' description, then logs it inside an ApplicationException.
            Return "CachedString468 {0} {1}"
        End Function

        Friend Shared Function CachedString469() As String
            Return "CachedString469"
        End Function

        Friend Shared Function CachedString470() As String
            Return "CachedString470"
        End Function

        Friend Shared Function CachedString471() As String
            Return "CachedString471"
        End Function

        Friend Shared Function CachedString472() As String
            Return "CachedString472"
        End Function

        Friend Shared Function CachedString473() As String
            Return "CachedString473"
        End Function

        Friend Shared Function CachedString475() As String
            Return "CachedString475"
        End Function

        Friend Shared Function CachedString481() As String
            ' This is the WMI namespace that holds the Win32 process class. CachedString542
            ' returns the same literal independently.
            Return "ROOT\CIMV2"
        End Function

        Friend Shared Function CachedString482() As String
            ' This is the WMI class name paired with the namespace above. CachedString539 joins
            ' the two.
            Return "Win32_Process"
        End Function

        Friend Shared Function CachedString483() As String
            Return "CachedString483"
        End Function

        Friend Shared Function CachedString484() As String
            ' Names beginning with a double underscore are WMI system properties present on every
            ' object, as opposed to the class's own properties.
            Return "__CLASS"
        End Function

        Friend Shared Function CachedString485() As String
            ' These entries take their names from the generated process wrapper through NameOf.
            ' Each value is the wrapper property's name, which matches the WMI property only as
            ' long as the wrapper's names match the class.
            Return NameOf(WmiProcess.Caption)
        End Function

        Friend Shared Function CachedString486() As String
            Return NameOf(WmiProcess.CommandLine)
        End Function

        Friend Shared Function CachedString487() As String
            Return NameOf(WmiProcess.CreationClassName)
        End Function

        Friend Shared Function CachedString488() As String
            Return NameOf(WmiProcess.CreationDate)
        End Function

        Friend Shared Function CachedString489() As String
            Return NameOf(WmiProcess.CSCreationClassName)
        End Function

        Friend Shared Function CachedString490() As String
            Return NameOf(WmiProcess.CSName)
        End Function

        Friend Shared Function CachedString491() As String
            Return NameOf(WmiProcess.Description)
        End Function

        Friend Shared Function CachedString492() As String
            Return NameOf(WmiProcess.ExecutablePath)
        End Function

        Friend Shared Function CachedString493() As String
            Return NameOf(WmiProcess.ExecutionState)
        End Function

        Friend Shared Function CachedString494() As String
            ' Handle is the key property of Win32_Process, which is why CachedString540 builds its
            ' object path from this name.
            Return NameOf(WmiProcess.Handle)
        End Function

        Friend Shared Function CachedString495() As String
            Return NameOf(WmiProcess.HandleCount)
        End Function

        Friend Shared Function CachedString496() As String
            Return NameOf(WmiProcess.InstallDate)
        End Function

        Friend Shared Function CachedString497() As String
            Return NameOf(WmiProcess.KernelModeTime)
        End Function

        Friend Shared Function CachedString498() As String
            Return NameOf(WmiProcess.MaximumWorkingSetSize)
        End Function

        Friend Shared Function CachedString499() As String
            Return NameOf(WmiProcess.MinimumWorkingSetSize)
        End Function

        Friend Shared Function CachedString500() As String
            Return NameOf(WmiProcess.Name)
        End Function

        Friend Shared Function CachedString501() As String
            Return NameOf(WmiProcess.OSCreationClassName)
        End Function

        Friend Shared Function CachedString502() As String
            Return NameOf(WmiProcess.OSName)
        End Function

        Friend Shared Function CachedString503() As String
            Return NameOf(WmiProcess.OtherOperationCount)
        End Function

        Friend Shared Function CachedString504() As String
            Return NameOf(WmiProcess.OtherTransferCount)
        End Function

        Friend Shared Function CachedString505() As String
            Return NameOf(WmiProcess.PageFaults)
        End Function

        Friend Shared Function CachedString506() As String
            Return NameOf(WmiProcess.PageFileUsage)
        End Function

        Friend Shared Function CachedString507() As String
            Return NameOf(WmiProcess.ParentProcessId)
        End Function

        Friend Shared Function CachedString508() As String
            Return NameOf(WmiProcess.PeakPageFileUsage)
        End Function

        Friend Shared Function CachedString509() As String
            Return NameOf(WmiProcess.PeakVirtualSize)
        End Function

        Friend Shared Function CachedString510() As String
            Return NameOf(WmiProcess.PeakWorkingSetSize)
        End Function

        Friend Shared Function CachedString511() As String
            Return NameOf(WmiProcess.Priority)
        End Function

        Friend Shared Function CachedString512() As String
            Return NameOf(WmiProcess.PrivatePageCount)
        End Function

        Friend Shared Function CachedString513() As String
            Return NameOf(WmiProcess.ProcessId)
        End Function

        Friend Shared Function CachedString514() As String
            Return NameOf(WmiProcess.QuotaNonPagedPoolUsage)
        End Function

        Friend Shared Function CachedString515() As String
            Return NameOf(WmiProcess.QuotaPagedPoolUsage)
        End Function

        Friend Shared Function CachedString516() As String
            Return NameOf(WmiProcess.QuotaPeakNonPagedPoolUsage)
        End Function

        Friend Shared Function CachedString517() As String
            Return NameOf(WmiProcess.QuotaPeakPagedPoolUsage)
        End Function

        Friend Shared Function CachedString518() As String
            Return NameOf(WmiProcess.ReadOperationCount)
        End Function

        Friend Shared Function CachedString519() As String
            Return NameOf(WmiProcess.ReadTransferCount)
        End Function

        Friend Shared Function CachedString520() As String
            Return NameOf(WmiProcess.SessionId)
        End Function

        Friend Shared Function CachedString521() As String
            Return NameOf(WmiProcess.Status)
        End Function

        Friend Shared Function CachedString522() As String
            Return NameOf(WmiProcess.TerminationDate)
        End Function

        Friend Shared Function CachedString523() As String
            Return NameOf(WmiProcess.ThreadCount)
        End Function

        Friend Shared Function CachedString524() As String
            Return NameOf(WmiProcess.UserModeTime)
        End Function

        Friend Shared Function CachedString525() As String
            Return NameOf(WmiProcess.VirtualSize)
        End Function

        Friend Shared Function CachedString526() As String
            Return NameOf(WmiProcess.WindowsVersion)
        End Function

        Friend Shared Function CachedString527() As String
            Return NameOf(WmiProcess.WorkingSetSize)
        End Function

        Friend Shared Function CachedString528() As String
            Return NameOf(WmiProcess.WriteOperationCount)
        End Function

        Friend Shared Function CachedString529() As String
            Return NameOf(WmiProcess.WriteTransferCount)
        End Function

        Friend Shared Function CachedString530() As String
            ' Like CachedString484, this is a WMI system property name and must match exactly,
            ' double underscore included.
            Return "__DERIVATION"
        End Function

        Friend Shared Function CachedString531() As String
            Return "****"
        End Function

        Friend Shared Function CachedString532() As String
            Return "**"
        End Function

        Friend Shared Function CachedString533() As String
            Return "******"
        End Function

        Friend Shared Function CachedString534() As String
            Return "***"
        End Function

        Friend Shared Function CachedString535() As String
            Return "+000"
        End Function

        Friend Shared Function CachedString536() As String
            Return "+"
        End Function

        Friend Shared Function CachedString537() As String
            Return "-"
        End Function

        Friend Shared Function CachedString538() As String
            Return "."
        End Function

        Friend Shared Function CachedString539() As String
            ' This concatenates namespace, colon and class, giving "ROOT\CIMV2:Win32_Process", the
            ' class path form. It follows CachedString542, not CachedString481.
            Return CachedString542() & ":" & CachedString482()
        End Function

        Friend Shared Function CachedString540() As String
            ' The leading dot and the trailing opening quote form a key selector. Placed after the
            ' class name, followed by a handle value and then CachedString541, it gives for
            ' example Win32_Process.Handle="1234".
            Return "." & NameOf(WmiProcess.Handle) & "="""
        End Function

        Friend Shared Function CachedString541() As String
            ' The doubled quote inside a VB string literal stands for one double-quote character,
            ' so the value is a single " that closes the key started by CachedString540.
            Return """"
        End Function

        Friend Shared Function CachedString542() As String
            ' This literal is the same as CachedString481 but written separately, so editing only
            ' one of them makes the class path in CachedString539 disagree with the namespace
            ' entry.
            Return "ROOT\CIMV2"
        End Function

        Friend Shared Function CachedString543() As String
            Return NameOf(WmiProcess.AttachDebugger)
        End Function

        Friend Shared Function CachedString544() As String
            ' ReturnValue is the name of the output parameter through which WMI methods report
            ' their result code.
            Return "ReturnValue"
        End Function

        Friend Shared Function CachedString545() As String
            Return NameOf(WmiProcess.Create)
        End Function

        Friend Shared Function CachedString546() As String
            ' These two are input parameter names of the process Create method, alongside
            ' CommandLine. They are plain literals because the wrapper offers no member to take
            ' them from.
            Return "CurrentDirectory"
        End Function

        Friend Shared Function CachedString547() As String
            Return "ProcessStartupInformation"
        End Function

        Friend Shared Function CachedString548() As String
            Return NameOf(WmiProcess.GetOwner)
        End Function

        Friend Shared Function CachedString549() As String
            ' GetOwner reports its result through output parameters with these two names.
            Return "Domain"
        End Function

        Friend Shared Function CachedString550() As String
            Return "User"
        End Function

        Friend Shared Function CachedString551() As String
            Return NameOf(WmiProcess.GetOwnerSid)
        End Function

        Friend Shared Function CachedString552() As String
            ' GetOwnerSid returns the owner's security identifier in an output parameter of this
            ' name.
            Return "Sid"
        End Function

        Friend Shared Function CachedString553() As String
            Return NameOf(WmiProcess.SetPriority)
        End Function

        Friend Shared Function CachedString554() As String
            Return NameOf(WmiProcess.Terminate)
        End Function

        Friend Shared Function CachedString555() As String
            ' Reason is the input parameter of the Terminate method.
            Return "Reason"
        End Function

        Friend Shared Function CachedString627() As String
            ' These are further WMI system property names, each returned exactly as WMI spells it,
            ' upper case and leading underscores included.
            Return "__GENUS"
        End Function

        Friend Shared Function CachedString628() As String
            Return "__SUPERCLASS"
        End Function

        Friend Shared Function CachedString629() As String
            Return "__DYNASTY"
        End Function

        Friend Shared Function CachedString630() As String
            Return "__RELPATH"
        End Function

        Friend Shared Function CachedString631() As String
            Return "__PROPERTY_COUNT"
        End Function

        Friend Shared Function CachedString632() As String
            Return "__SERVER"
        End Function

        Friend Shared Function CachedString633() As String
            Return "__NAMESPACE"
        End Function

        Friend Shared Function CachedString634() As String
            Return "__PATH"
        End Function

    End Class

End Namespace
