Imports System.IO
Imports System.Reflection
Imports System.Text
Imports TestData
Imports Valnenix.digiDevice
Imports Valvatec.DigitalTachograph.Entities
Imports Valvatec.SmartanalysisD.UploadClient
Imports Valvatec.SmartanalysisD.UploadClient.GarnoVan
Imports Valvatec.SmartanalysisD.UploadClient.ValnenixDigiDevice
Imports Valvatec.TestData
Imports Xunit
Imports LibraryResources = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources
Imports ProgramSettings = Valvatec.SmartanalysisD.UploadClient.My.MySettings

''' <summary>
''' VU files: from a removable drive (a folder under /media/&lt;user&gt;), from a digivu (its stand-in),
''' and opened from disk, through the program's Sub Main as a user drives it.
''' </summary>
<Collection("StandIn")>
Public Class VuJobTests
    Private ReadOnly StandIn As StandInFixture
    Private ReadOnly VuFile As Byte() = TachoFileBuilder.VuDownload(False)
    Private ReadOnly CardFile As Byte() = TachoFileBuilder.DriverCard(False)

    Public Sub New(standIn As StandInFixture)
        Me.StandIn = standIn
        ' The program runs once per process; here each run's controller would stay subscribed to the
        ' shared readers, so the readers start each run as fresh as at a program start.
        For Each reader As Object In {VehicleUnitReader.Singleton, ValnenixVehicleUnitReader.Singleton}
            ' GetFields with DeclaredOnly returns only the fields declared at one level, so the
            ' loop climbs BaseType until it reaches Nothing to clear private delegate fields at
            ' every level of each reader.
            Dim type As Type = reader.GetType()
            Do While type IsNot Nothing
                For Each field As FieldInfo In type.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    ' Setting a delegate field to Nothing drops every handler stored in it.
                    If GetType([Delegate]).IsAssignableFrom(field.FieldType) Then field.SetValue(reader, Nothing)
                Next
                type = type.BaseType
            Loop
        Next
    End Sub

    <Fact>
    Public Sub FilesOnARemovableDriveAreReadMovedToTheDestinationAndQueued()
        Dim name As String = "vu-" & Guid.NewGuid().ToString("N")
        ' Two VU files differ only in extension case, one of them in a subfolder, and a .txt file
        ' checks that non-.ddd files stay on the drive.
        Dim drivePath As String = MakeDrive({name & ".ddd", "sub/" & name & ".DDD", name & ".txt"}, Nothing)
        Dim destination As String = Path.Combine(Path.GetTempPath(), name)
        Try
            Dim messages As List(Of String) = ProgramRun.Run(Sub(window)
                                                                  If TypeOf window Is ChooseLocationDialog Then
                                                                      ' The destination is set while the location dialog
                                                                      ' is up, when the controller and its reader device
                                                                      ' already exist.
                                                                      UploadClientApp.Controller.GetVehicleUnitReaderDevice().VUDataDestinationRootPath = destination
                                                                  End If
                                                                  ' Every window goes to Drive first; a window Drive
                                                                  ' does not handle is closed once both uploads are
                                                                  ' recorded, and the close prompt that follows is
                                                                  ' answered by Drive.
                                                                  If Not Drive(window) AndAlso Uploads(name).Count = 2 Then window.Close()
                                                              End Sub)
            ' The close prompt is the only message allowed.
            Assert.Empty(messages.Where(Function(m) m <> LibraryResources.PROMPT_CLOSE_DOWNLOADER))
            ' Ordinal order puts ".DDD" before ".ddd" because uppercase letters sort before
            ' lowercase ones; AllDirectories finds the files wherever under the destination they
            ' were put.
            Assert.Equal({name & ".DDD", name & ".ddd"}, Directory.GetFiles(destination, "*", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
            ' Only the .txt file remains on the drive, so both .ddd files were moved, not copied.
            Assert.Equal({name & ".txt"}, Directory.GetFiles(drivePath, "*", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)))
            For Each upload As String In Uploads(name)
                Assert.Contains("Operation: QueueVuUpload", File.ReadAllLines(upload))
                Assert.Contains("SourceDeviceType: 2", File.ReadAllLines(upload))
                Assert.Contains("DepotId: 10", File.ReadAllLines(upload))
                Assert.Equal(VuFile, File.ReadAllBytes(Path.ChangeExtension(upload, ".ddd")))
            Next
        Finally
            ' The drive folder is removed even on failure; the destination may not exist if
            ' nothing was moved.
            Directory.Delete(drivePath, True)
            If Directory.Exists(destination) Then Directory.Delete(destination, True)
        End Try
    End Sub

    ''' <summary>
    ''' A drive with less than a quarter free asks to move its files to a backup folder; with no
    ''' destination set (the App.config default) the files are still on the drive and are moved there.
    ''' </summary>
    <Fact>
    Public Sub LowFreeSpaceOnTheDriveMovesItsFilesToTheChosenBackupFolder()
        Dim name As String = "vu-" & Guid.NewGuid().ToString("N")
        ' size=1m makes the drive a 1 MiB tmpfs that MakeDrive fills, so its free space is below a
        ' quarter.
        Dim drivePath As String = MakeDrive({name & ".ddd"}, "size=1m")
        Dim backup As String = Path.Combine(Path.GetTempPath(), name)
        Dim spaceMessage As String = Nothing
        ' The backup folder must exist before the folder dialog selects it.
        Directory.CreateDirectory(backup)
        Try
            Dim messages As List(Of String) = ProgramRun.Run(Sub(window)
                                                                  Dim text As String = ProgramRun.MessageText(window)
                                                                  ' Any message other than the close prompt is taken
                                                                  ' to be the low-space question and answered Yes.
                                                                  If text IsNot Nothing AndAlso text <> LibraryResources.PROMPT_CLOSE_DOWNLOADER Then
                                                                      spaceMessage = text
                                                                      window.DialogResult = DialogResult.Yes
                                                                  ElseIf TypeOf Owner(window) Is FolderBrowserDialog Then
                                                                      ' The folder dialog's window is answered by setting
                                                                      ' its SelectedPath and closing it with OK.
                                                                      DirectCast(Owner(window), FolderBrowserDialog).SelectedPath = backup
                                                                      window.DialogResult = DialogResult.OK
                                                                  ElseIf Not Drive(window) AndAlso Directory.GetFiles(backup, "*", SearchOption.AllDirectories).Length > 0 Then
                                                                      window.Close()
                                                                  End If
                                                              End Sub)
            ' The shown percentage is not fixed, so every text for 0 to 24 percent free is built
            ' from the same format, and the seen message must match one of them.
            Assert.Contains(spaceMessage, Enumerable.Range(0, 25).Select(Function(percent) String.Format(LibraryResources.ERRMSG_DEVICE_SPACE_LOW, percent, "%", vbCrLf, vbCrLf, "%")))
            Assert.Equal({name & ".ddd"}, Directory.GetFiles(backup, "*", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)))
            ' Only the filler file stays on the drive.
            Assert.Equal({"fill"}, Directory.GetFiles(drivePath).Select(Function(f) Path.GetFileName(f)))
        Finally
            ' The tmpfs is unmounted first, so Directory.Delete only removes the empty mount point
            ' and the backup.
            Process.Start("umount", drivePath).WaitForExit()
            Directory.Delete(drivePath, True)
            Directory.Delete(backup, True)
        End Try
    End Sub

    ''' <summary>
    ''' The digivu's new files are read and queued; its settings tab reads and writes the device (the
    ''' digivu 2 takes the path for devices without the digital signature); the firmware is updated
    ''' from the settings with its progress window.
    ''' </summary>
    <Fact>
    Public Sub DigivuFilesAreQueuedAndItsSettingsAndFirmwareAreChangedFromTheSettings()
        ' The folder stands for the device's card; a VU file and a driver card file are put in it
        ' for the device to offer.
        Dim sdCard As String = Path.Combine(Path.GetTempPath(), "vu-sd-" & Guid.NewGuid().ToString("N"))
        Dim firmware As String = FirmwareFile(sdCard & ".fw")
        Directory.CreateDirectory(sdCard)
        File.WriteAllBytes(Path.Combine(sdCard, "a.ddd"), VuFile)
        File.WriteAllBytes(Path.Combine(sdCard, "b.ddd"), CardFile)
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim digivu As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DigivuStandIn.exe"), port, sdCard)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim settingsRead, applied, progressText As String
        ' stage 0 waits for both uploads, 1 means settings were requested, 2 that they were read
        ' and applied, 3 that the firmware update was started, and 4 that its progress window
        ' finished.
        Dim stage As Integer = 0
        Try
            Assert.Contains("listening", digivu.StandardOutput.ReadLine())
            ProgramRun.Run(Sub(window)
                               Dim reader As ValnenixVehicleUnitReader = UploadClientApp.Controller.GetValnenixDevice()
                               If TypeOf window Is SettingsForm Then
                                   Dim settings As SettingsForm = DirectCast(window, SettingsForm)
                                   If stage = 1 Then
                                       stage = 2
                                       settings.uiTabContent.SelectedTab = settings.uiTabPageDevices
                                       ' The three controls are read before any change and are
                                       ' expected to be all unchecked.
                                       settingsRead = String.Join(",", settings.chkDriverCard.Checked, settings.rdbLastDays.Checked, settings.chkTechnicalData.Checked)
                                       settings.chkDriverCard.Checked = True
                                       settings.rdbLastDays.Checked = True
                                       settings.nudDayToDownLoad.Value = 28
                                       settings.uibtnApplySettings.PerformClick()
                                       ' The configuration is read late-bound as Object, so
                                       ' ExtendedOptions is resolved at run time and then cast to
                                       ' the enum.
                                       Dim configuration As Object = reader.CurrentDevice.DeviceConfiguration
                                       ' Reading back from the device after Apply shows whether
                                       ' the driver card flag and the 28 days reached it.
                                       applied = String.Join(",", CType(configuration.ExtendedOptions, ExtendedOptions).HasFlag(ExtendedOptions.DriverCard), CInt(reader.CurrentDevice.VUDownloadOptions.Custom.TREP02))
                                       stage = 3
                                       settings.uibtnFirmware.PerformClick()
                                   ElseIf stage = 4 Then
                                       window.Close()
                                   End If
                               ElseIf TypeOf Owner(window) Is OpenFileDialog Then
                                   ' The file dialog opened by the firmware button is answered
                                   ' with the image built by FirmwareFile.
                                   Choose(window, firmware)
                               ElseIf TypeOf window Is FirmwareProgress AndAlso DirectCast(window, FirmwareProgress).CloseButton.Enabled Then
                                   progressText = DirectCast(window, FirmwareProgress).ProgressLabel.Text
                                   stage = 4
                                   window.Close()
                               ElseIf TypeOf window Is DownloadForm AndAlso stage = 0 AndAlso Environment.GetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable) <> "127.0.0.1:" & port Then
                                   ' The digivu is plugged in once the program watches for it.
                                   Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "127.0.0.1:" & port)
                               ElseIf TypeOf window Is DownloadForm AndAlso stage = 0 AndAlso Uploads("_" & TachoFileBuilder.Vin & ".DDD").Count + Uploads("_" & TachoFileBuilder.CardNumber & ".DDD").Count = 2 Then
                                   stage = 1
                                   ' ShowSettings is called once: stage moves to 1 first, so this
                                   ' branch cannot match again.
                                   UploadClientApp.Controller.ShowSettings()
                               ElseIf TypeOf window Is DownloadForm AndAlso stage = 4 Then
                                   window.Close()
                               ElseIf TypeOf window IsNot FirmwareProgress Then
                                   Drive(window)
                               End If
                           End Sub)
            Assert.Equal("False,False,False", settingsRead)
            Assert.Equal("True,28", applied)
            Assert.Equal(LibraryResources.PROMPT_FIRMWARE_UPDATE_COMPLETE, progressText)
            ' After the update the device reports the version written into the image.
            Assert.Equal("2.11A", ValnenixVehicleUnitReader.Singleton.CurrentDevice.FirmwareVersion.ToString())
            For Each upload As String In Uploads("_" & TachoFileBuilder.Vin & ".DDD").Concat(Uploads("_" & TachoFileBuilder.CardNumber & ".DDD"))
                Assert.Contains("SourceDeviceType: 2", File.ReadAllLines(upload))
            Next
        Finally
            ' Clearing the variable keeps later tests from finding a device.
            Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "")
            digivu.Kill()
            digivu.WaitForExit()
            Directory.Delete(sdCard, True)
            File.Delete(firmware)
        End Try
    End Sub

    ''' <summary>
    ''' A digivu with too little space, even after the space check, is not updated: the settings say so
    ''' and ask for no firmware file.
    ''' </summary>
    <Fact>
    Public Sub DigivuWithoutSpaceGetsNoFirmware()
        Dim sdCard As String = Path.Combine(Path.GetTempPath(), "vu-sd-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sdCard)
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim digivu As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" --blocks 4", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DigivuStandIn.exe"), port, sdCard)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim firmwareAsked As Boolean = False
        Dim stage As Integer = 0
        Dim messages As List(Of String)
        Try
            Assert.Contains("listening", digivu.StandardOutput.ReadLine())
            messages = ProgramRun.Run(Sub(window)
                                          If TypeOf window Is SettingsForm AndAlso stage = 1 Then
                                              stage = 2
                                              DirectCast(window, SettingsForm).uiTabContent.SelectedTab = DirectCast(window, SettingsForm).uiTabPageDevices
                                              ' The firmware button is clicked and the settings
                                              ' window closed at once; with no space, no file
                                              ' dialog should open.
                                              DirectCast(window, SettingsForm).uibtnFirmware.PerformClick()
                                              window.Close()
                                          ElseIf TypeOf Owner(window) Is OpenFileDialog Then
                                              firmwareAsked = True
                                              ' A file dialog here fails the check below; it is
                                              ' cancelled through its private cancelButton field
                                              ' so that the run goes on.
                                              DirectCast(GetType(FileDialog).GetField("cancelButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Owner(window)), Button).PerformClick()
                                          ElseIf Drive(window) Then
                                          ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                              ' Other messages, among them the low-space notice,
                                              ' are answered No.
                                              window.DialogResult = DialogResult.No
                                          ElseIf TypeOf window Is DownloadForm AndAlso stage = 0 AndAlso Environment.GetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable) <> "127.0.0.1:" & port Then
                                              Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "127.0.0.1:" & port)
                                          ElseIf TypeOf window Is DownloadForm AndAlso stage = 0 AndAlso UploadClientApp.Controller.GetValnenixDevice().ConnectionState = ConnectionState.Connected Then
                                              stage = 1
                                              UploadClientApp.Controller.ShowSettings()
                                          ElseIf TypeOf window Is DownloadForm AndAlso stage = 2 Then
                                              window.Close()
                                          End If
                                      End Sub)
        Finally
            Environment.SetEnvironmentVariable(ObveRix.Utilities.Hid.DevicesVariable, "")
            digivu.Kill()
            digivu.WaitForExit()
            Directory.Delete(sdCard, True)
        End Try
        Assert.Contains(LibraryResources.PROMPT_DIGIVU_LOWSPACE, messages)
        Assert.False(firmwareAsked)
    End Sub

    ''' <summary>
    ''' Open file: a VU file is queued as a VU upload once the location is confirmed, and nothing when
    ''' it is not; opening several files queues each, the driver card too, as VU uploads, and one gone
    ''' before it is read shows a read error and stops none of the others.
    ''' </summary>
    <Fact>
    Public Sub OpenedFilesAreQueuedForTheConfirmedLocation()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vu-open-" & Guid.NewGuid().ToString("N"))
        Dim name As String = Path.GetFileName(folder)
        Directory.CreateDirectory(folder)
        File.WriteAllBytes(Path.Combine(folder, name & "-no.ddd"), VuFile)
        File.WriteAllBytes(Path.Combine(folder, name & "-vu.ddd"), VuFile)
        File.WriteAllBytes(Path.Combine(folder, name & "-card.ddd"), CardFile)
        File.WriteAllBytes(Path.Combine(folder, name & "-gone.ddd"), VuFile)
        ' The third choice lists three quoted names in one entry, the way a multi-select file
        ' dialog takes them: gone, card and vu.
        Dim choices As String() = {Path.Combine(folder, name & "-no.ddd"), Path.Combine(folder, name & "-vu.ddd"),
                                   """" & Path.Combine(folder, name & "-gone.ddd") & """ """ & Path.Combine(folder, name & "-card.ddd") & """ """ & Path.Combine(folder, name & "-vu.ddd") & """"}
        Dim opened As Integer = 0
        Dim confirmations As New List(Of String)
        Try
            ProgramRun.Run(Sub(window)
                               Dim text As String = ProgramRun.MessageText(window)
                               ' Each file dialog takes the next choice: the first open gets -no,
                               ' the second -vu, the third the three-file entry.
                               If TypeOf Owner(window) Is FileDialog Then
                                   opened += 1
                                   Choose(window, choices(opened - 1))
                               ElseIf text IsNot Nothing AndAlso text <> LibraryResources.PROMPT_CLOSE_DOWNLOADER Then
                                   confirmations.Add(text)
                                   ' The third confirmation is the multi-file prompt, so -gone is
                                   ' deleted after it was chosen and before it is read; its read
                                   ' error is then the fourth message.
                                   If confirmations.Count = 3 Then File.Delete(Path.Combine(folder, name & "-gone.ddd"))
                                   ' Only the first confirmation, for -no, is answered No, so that
                                   ' file is never queued.
                                   window.DialogResult = If(confirmations.Count = 1, DialogResult.No, DialogResult.Yes)
                               ElseIf Drive(window) OrElse TypeOf window IsNot DownloadForm Then
                               ElseIf Uploads(name).Count = 3 Then
                                   window.Close()
                               ElseIf opened = confirmations.Count AndAlso opened < 2 Then
                                   UploadClientApp.Controller.OpenDriverCard()
                               ElseIf opened = confirmations.Count AndAlso opened = 2 Then
                                   UploadClientApp.Controller.OpenDriverCards()
                               End If
                           End Sub)
            Assert.Equal({String.Format(LibraryResources.PROMPT_FILE_OPEN_WARNING, name & "-no.ddd", Environment.NewLine, "North depot", Environment.NewLine),
                          String.Format(LibraryResources.PROMPT_FILE_OPEN_WARNING, name & "-vu.ddd", Environment.NewLine, "North depot", Environment.NewLine),
                          String.Format(LibraryResources.PROMPT_MULTI_FILE_OPEN_WARNING, 3, Environment.NewLine, "North depot", Environment.NewLine),
                          String.Format(LibraryResources.ERRMSG_CARD_READ_ERROR, Path.Combine(folder, name & "-gone.ddd"))}, confirmations)
            Dim queued = Uploads(name).Select(Function(f) File.ReadAllLines(f)).ToList()
            ' 18 is the length of "OriginalFilename: ", so Substring leaves the file name alone.
            Assert.Equal({name & "-card.ddd", name & "-vu.ddd", name & "-vu.ddd"}, queued.Select(Function(lines) lines.Single(Function(l) l.StartsWith("OriginalFilename: ")).Substring(18)).OrderBy(Function(f) f, StringComparer.Ordinal))
            Assert.All(queued, Sub(lines)
                                   Assert.Contains("Operation: QueueVuUpload", lines)
                                   Assert.Contains("SourceDeviceType: 2", lines)
                                   Assert.Contains("DepotId: 10", lines)
                               End Sub)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' Answers the windows every job meets: login (with the card reader off, as these jobs need no
    ''' card), location (North depot), server messages, the close prompt. False for any other window.
    ''' </summary>
    Private Shared Function Drive(window As Form) As Boolean
        If TypeOf window Is frmSplashLogin Then
            Dim login As frmSplashLogin = DirectCast(window, frmSplashLogin)
            ' The setting is cleared before login, so the run does not wait for a driver card.
            ProgramSettings.Default.doDriverCardDownloads = False
            login.UsernameBox.Text = "operator"
            login.PasswordBox.Text = "secret"
            login.LoginButton.PerformClick()
        ElseIf TypeOf window Is ChooseLocationDialog Then
            DirectCast(window, ChooseLocationDialog).OkButton.PerformClick()
        ElseIf TypeOf window Is MessagesForm Then
            window.Close()
        ElseIf ProgramRun.MessageText(window) = LibraryResources.PROMPT_CLOSE_DOWNLOADER Then
            window.DialogResult = DialogResult.Yes
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>The common dialog (file or folder) whose window this is, else Nothing.</summary>
    Private Shared Function Owner(window As Form) As CommonDialog
        ' Only windows that belong to a common dialog have a private "owner" field; for other
        ' windows GetField returns Nothing and so does this function.
        Dim field As FieldInfo = window.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, Nothing, TryCast(field.GetValue(window), CommonDialog))
    End Function

    ''' <summary>Types the file name into a file dialog and presses its Open button.</summary>
    Private Shared Sub Choose(window As Form, fileName As String)
        Dim dialog As FileDialog = DirectCast(Owner(window), FileDialog)
        ' The file name box and the Open button are private fields of FileDialog, read by name.
        Dim field = Function(name As String) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
        DirectCast(field("fileNameComboBox"), ComboBox).Text = fileName
        DirectCast(field("openSaveButton"), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' A removable drivePath under /media/&lt;user&gt;/ holding VU files (made elsewhere on the same file
    ''' system, then moved in, so that it is never seen half filled). With mount options it is a small
    ''' file system of its own, filled to less than a fifth free.
    ''' </summary>
    Private Function MakeDrive(files As String(), mountOptions As String) As String
        ' The staging folder has a dot name directly in /media; drivePath takes 12 characters of
        ' its name without the dot.
        Dim staging As String = "/media/." & Guid.NewGuid().ToString("N")
        Dim drivePath As String = Path.Combine("/media", Environment.UserName, Path.GetFileName(staging).Substring(1, 12))
        Directory.CreateDirectory(staging)
        If mountOptions IsNot Nothing Then
            ' With mount options, a tmpfs is mounted on the staging folder before any file is
            ' written.
            Process.Start("mount", "-t tmpfs -o " & mountOptions & " tmpfs " & staging).WaitForExit()
            ' New Byte(850000) gives 850001 bytes; on a size=1m tmpfs of 1048576 bytes that leaves
            ' about 198575 bytes, under a fifth, before the VU file is added.
            File.WriteAllBytes(Path.Combine(staging, "fill"), New Byte(850000) {})
        End If
        For Each name As String In files
            ' Names with a subfolder such as "sub/..." need that folder created first.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(staging, name)))
            File.WriteAllBytes(Path.Combine(staging, name), VuFile)
        Next
        ' Creates /media/<user> if it is missing.
        Directory.CreateDirectory(Path.GetDirectoryName(drivePath))
        If mountOptions IsNot Nothing Then
            Directory.CreateDirectory(drivePath)
            ' mount --move moves the mounted file system to the drive path in one step, leaving
            ' the staging folder empty for Directory.Delete.
            Process.Start("mount", "--move " & staging & " " & drivePath).WaitForExit()
            Directory.Delete(staging)
        Else
            ' Staging and drive path are on the same file system, so the move is a rename and the
            ' folder appears with all its files.
            Directory.Move(staging, drivePath)
        End If
        Return drivePath
    End Function

    ''' <summary>The stand-in's records of the uploads whose original file name holds this text.</summary>
    Private Function Uploads(nameText As String) As List(Of String)
        ' Each upload-*.txt record counts when one of its OriginalFilename lines contains the
        ' text, so a part of a name matches as well.
        Return Directory.GetFiles(StandIn.RecordsFolder, "upload-*.txt").Where(Function(f) File.ReadAllLines(f).Any(Function(l) l.StartsWith("OriginalFilename: ") AndAlso l.Contains(nameText))).ToList()
    End Function

    ''' <summary>
    ''' A digivu 2 firmware image, version 2.11A, for serial numbers 19xxxxxx: 0xAA at 8, the version at
    ''' 9, the encrypted checksum at 47, the product mask at 56, the code from 64.
    ''' </summary>
    Private Shared Function FirmwareFile(fileName As String) As String
        ' The image is 70000 bytes, indexes 0 to 69999.
        Dim image(69999) As Byte
        ' A fixed seed fills the bytes the code does not set with the same values on every run.
        Call New Random(5).NextBytes(image)
        image(8) = &HAA
        Encoding.ASCII.GetBytes("V2.11A").CopyTo(image, 9)
        Encoding.ASCII.GetBytes("19______").CopyTo(image, 56)
        Dim checksum As Integer = 0
        For i As Integer = 0 To 7
            ' The eight product mask bytes at 56 enter the sum each XORed with its index plus
            ' &H55; And &HFFFF keeps the sum to 16 bits.
            checksum = (checksum + ((i + &H55) Xor image(i + 56))) And &HFFFF
        Next
        For i As Integer = 64 To image.Length - 1
            ' Every code byte from 64 to the end is added with the same 16-bit wrap.
            checksum = (checksum + image(i)) And &HFFFF
        Next
        ' The checksum goes in encrypted, as ASCII text written from offset 47.
        Encoding.ASCII.GetBytes(ObveRix.Cryptography.Numeric.Encrypt(checksum)).CopyTo(image, 47)
        File.WriteAllBytes(fileName, image)
        Return fileName
    End Function
End Class
