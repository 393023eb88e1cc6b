' Settings window for the upload client. It shows the controller's general options and writes them
' back as soon as a box changes, tests the server connection, and handles update-check results.
' When device support is on, it also reads the download profile of the connected tacho download
' device into its controls, writes edits back, and installs firmware. Device settings pass through
' the shared `config` field. GetdigivuSetting fills `config` and the controls, SettingChanged
' enables Apply, and the Save methods change `config` by property name and assign it back to the
' device. Methods that touch controls re-enter themselves through Invoke when called off the UI
' thread.
Imports ComponentFactory.Krypton.Toolkit

Imports Valvatec.Net
Imports Valvatec.SmartanalysisD.UploadClient.Library
Imports Valvatec.SmartanalysisD.UploadClient.Library.Properties
Imports Valvatec.SmartanalysisD.UploadClient.ValnenixDigiDevice

Imports Janus.Windows.UI.CommandBars

Imports System.Reflection
Imports System.Resources
Imports Valnenix.digiDevice
Imports Valnenix.digiDevice.Files
Imports Valnenix.System
Imports System.IO
Imports Controllers
Imports App.Strings

Partial Friend Class SettingsForm
	Inherits System.Windows.Forms.Form

       ''' <summary>
       ''' Lets Invoke carry the tab tag to the UI thread when DoSelectContentTab is called from
       ''' another thread.
       ''' </summary>
       Private Delegate Sub DoSelectContentTabDelegate(ByVal pTabTagName As String)
       ''' <summary>
       ''' Lets Invoke carry the authentication flag to the UI thread for OnFormActivated.
       ''' </summary>
       Private Delegate Sub OnFormActivatedDelegate(ByVal pDoAuthentication As Boolean)

#Region " prop: mController "
       ''' <summary>
       ''' Set once in the constructor. Every general setting shown on the form is read from and
       ''' written to this controller.
       ''' </summary>
       Private WithEvents mController As MainController
#End Region

#Region " prop: mValnenixVUReader "

       ''' <summary>
       ''' Assigned only when the controller reports device use is on. Otherwise it stays Nothing
       ''' and its DeviceInserted and DeviceRemoved handlers never fire.
       ''' </summary>
       Private WithEvents mValnenixVUReader As ValnenixVehicleUnitReader
#End Region

       Private mCheckOkToExit As Boolean = True
       ''' <summary>
       ''' True while UpdateDisplay copies controller values into the check boxes. The
       ''' CheckedChanged handlers test it so that loaded values are not written straight back to
       ''' the controller.
       ''' </summary>
       Private mSuppressEvents As Boolean = False

       ''' <summary>
       ''' Needs a non-null controller, because the constructor reads from it at once. The devices
       ''' tab is hidden when device use is off.
       ''' </summary>
       Public Sub New(ByVal pController As MainController)
           MyBase.New()

           'This call is required by the Windows Form Designer.
           InitializeComponent()

           mController = pController

           If Not mController.GetUseDigiVu() Then
               uiTabPageDevices.TabVisible = False
           Else
               mValnenixVUReader = mController.GetValnenixDevice()
           End If

           lblProductVersion.Text = UploadClientApp.Copyright
           ' Shows the running application's product version, formatted through a cached format
           ' string.
           Me.Label1.Text = String.Format(StringTable.CachedString332(), System.Windows.Forms.Application.ProductVersion.ToString)

       End Sub

#Region " Initialise, Update Display and Navigation "

	''' <summary>
	''' Adds the demo suffix to the window title and hides the connection page. Off the UI thread,
	''' it calls itself again through Invoke.
	''' </summary>
	Private Sub InitialiseDemo()
		If Not Me.InvokeRequired Then

               Me.Text = Me.Text & StringTable.CachedString417() & Resources.TITLE_DEMO_VERSION

			Me.uiTabPageConnection.Visible = False

           Else
               Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf InitialiseDemo))
           End If

	End Sub

       ''' <summary>
       ''' Copies the controller's current values into the location label and the general check
       ''' boxes. The copy sits between setting and clearing mSuppressEvents, so the CheckedChanged
       ''' handlers ignore these assignments.
       ''' </summary>
       Private Sub UpdateDisplay()
           If Not Me.InvokeRequired Then
               mSuppressEvents = True

               uiLblSelectedLocation.Text = mController.EnsureServicesManager().CurrentLocationName
               uiChkEnableOpenFile.Checked = mController.GetOpenDigitalFiles()
               uiChkDoDriverCardDownloads.Checked = mController.GetDriverCardDownloads()
               uiChkDoVUDownloads.Checked = mController.GetVuDownloads()
               uiChkAllowSelectShifts.Checked = mController.GetAllowSelectShifts()
               uiChkAskDriverType.Checked = mController.GetAgencyDriverMode()
               uiChkShowConnectionDiagnostics.Checked = mController.GetShowConnectionMessages()

               mSuppressEvents = False
           Else
               Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf UpdateDisplay))
           End If
       End Sub

	''' <summary>
	''' Maps a tag string to a tab page. Any tag that matches none of the cached names selects the
	''' root page. The devices page is refused with an error box while the device is reading files,
	''' and the current tab then stays selected.
	''' </summary>
	Private Sub DoSelectContentTab(ByVal pTabTagName As String)
		If Not Me.InvokeRequired Then
			Select Case pTabTagName
				Case StringTable.CachedString400()
					uiTabContent.SelectedTab = uiTabPageRoot
				Case StringTable.CachedString392()
					uiTabContent.SelectedTab = uiTabPageLocationInfo
				Case StringTable.CachedString394()
					uiTabContent.SelectedTab = uiTabPageDownload
				Case StringTable.CachedString396()
					uiTabContent.SelectedTab = uiTabPageConnection
				Case StringTable.CachedString398()
					If mController.GetValnenixDevice().ReadingFiles Then
                           MessageBox.Show(StringTable.CachedString418(), StringTable.CachedString419(), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

					Else
						uiTabContent.SelectedTab = uiTabPageDevices
					End If
				Case Else
					uiTabContent.SelectedTab = uiTabPageRoot
			End Select

		Else
			' Passes the tag in an object array so that the UI thread runs this same method with
			' the same argument.
			Me.Invoke(New SettingsForm.DoSelectContentTabDelegate(AddressOf DoSelectContentTab), New Object() {pTabTagName})
		End If

	End Sub

	''' <summary>
	''' With pDoAuthentication False and an already authenticated services manager, the form is
	''' raised and activated directly. In every other case the login dialog is shown, and the form
	''' is activated only if that dialog returns True. A cancelled login therefore leaves the form
	''' where it was.
	''' </summary>
	Private Sub OnFormActivated(ByVal pDoAuthentication As Boolean)
           If Not Me.InvokeRequired Then
               If Not pDoAuthentication AndAlso mController.EnsureServicesManager().IsAuthenticated Then
                   MyBase.TopLevel = True
                   MyBase.Activate()
               ElseIf mController.ShowSplashLoginDialog(Me) Then
                   MyBase.TopLevel = True
                   MyBase.Activate()
               End If

           Else
               Me.Invoke(New SettingsForm.OnFormActivatedDelegate(AddressOf OnFormActivated), New Object() {pDoAuthentication})
		End If

	End Sub

	''' <summary>
	''' Parameterless form that always takes the login path.
	''' </summary>
	Private Sub OnFormActivated()
		Me.OnFormActivated(True)
	End Sub
#End Region

       ''' <summary>
       ''' Configuration object read from the current device in GetdigivuSetting.
       ''' DeviceConfigurationGet and DeviceConfigurationSet read and change its properties by name,
       ''' and the Save methods assign it back to the device. Both save paths depend on it having
       ''' been loaded by an earlier GetdigivuSetting.
       ''' </summary>
       Private config As Valnenix.digiDevice.DeviceConfiguration
       ''' <summary>
       ''' Stays False until a Get...Settings method has filled the device controls. Until then, the
       ''' CheckedChanged events raised while loading do not enable the Apply button.
       ''' </summary>
       Private mdigivuSettingsSet As Boolean = False

#Region "Helper Methods"

       ' Gets the digivu device settings device
       Private Sub GetdigivuSetting()

           ' Does nothing unless device use is on. Otherwise it moves to the UI thread before
           ' touching any controls.
           If (mController.GetUseDigiVu()) Then

               If (Me.InvokeRequired) Then
                   Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf GetdigivuSetting))
               Else

                   ' When disconnected, the device groups are disabled and the firmware labels are
                   ' cleared, so nothing stale is shown.
                   If (mController.GetValnenixDevice().ConnectionState = ConnectionState.Connected) Then

                       ' Retrieve information from the device and fields on screen.
                       Dim device As Valnenix.digiDevice.Device = mController.GetValnenixDevice().CurrentDevice

                       ' Get current configuration
                       config = device.DeviceConfiguration

                       ' Devices that support DigitalSignature keep their download choices in
                       ' configuration properties. Other devices use the Custom block of
                       ' VUDownloadOptions plus an extended-options flag property. The save path
                       ' in uibtnApplySettings_Click repeats this same test, so each device is
                       ' written in the same shape it was read in.
                       If (device.IsFeatureSupported(Valnenix.digiDevice.Feature.DigitalSignature)) Then
                           GetNewSettings(device)
                       Else
                           GetOldSettings(device)
                       End If

                       ' Get the firmware version of the as well.
                       GetdigivuInformation()

                   Else
                       ' Disable tabpage fields because disconnected
                       _uiGrpDigiVuSettings.Enabled = False
                       _uiGrpDigiVuFirmware.Enabled = False

                       lblVersionNumber.Text = String.Empty
                       lblSerialNumber.Text = String.Empty
                       lblBuildDate.Text = String.Empty
                   End If

               End If

           End If

       End Sub

       ' Gets the digivu device settings for a device that uses the digital signature.
       Private Sub GetNewSettings(device As Valnenix.digiDevice.Device)
           ' Reads the download-control object from `config` by its cached property name. Its Bit
           ' fields are turned into check states with CBool.
           Dim downloadControl As Valnenix.digiDevice.DownloadControl = DeviceConfigurationGet(Of Valnenix.digiDevice.DownloadControl)(StringTable.CachedString420())

           chkDriverCard.Checked = CBool(downloadControl.DriverCard)
           chkVDOAdditionalData.Checked = CBool(downloadControl.Special)

           'Get Standard settings
           Dim profile As Valnenix.digiDevice.StandardDownloadProfile = DeviceConfigurationGet(Of Valnenix.digiDevice.StandardDownloadProfile)(StringTable.CachedString421())

           'Get vehicle activity
           chkActivities.Checked = (profile.Trep02 <> VUDownloadOptions.TREP02.Off)
           ' Chooses the radio button from Trep02: Since, VULast and All each select their own
           ' button. Any other value except Off is treated as a day count. For example, a value of
           ' 30 selects the last-days button and puts 30 into the numeric box. Off leaves all
           ' radio buttons unchanged. VULast selects last days without changing the number.
           If profile.Trep02 = VUDownloadOptions.TREP02.Since Then
               rdbSinceLastDownload.Checked = True
           ElseIf profile.Trep02 = VUDownloadOptions.TREP02.VULast Then
               rdbLastDays.Checked = True
           ElseIf profile.Trep02 = VUDownloadOptions.TREP02.All Then
               rdbAllActivities.Checked = True
           ElseIf profile.Trep02 <> VUDownloadOptions.TREP02.Off Then
               rdbLastDays.Checked = True
               nudDayToDownLoad.Value = profile.Trep02
           End If

           ' Get TREPs - Activities, Events and Faults, Speed, and Technical 
           chkEventsAndFaults.Checked = (Array.IndexOf(profile.TREPs, CByte(3)) >= 0)
           chkDetailedSpeed.Checked = (Array.IndexOf(profile.TREPs, CByte(4)) >= 0)
           chkTechnicalData.Checked = (Array.IndexOf(profile.TREPs, CByte(5)) >= 0)

           ' Ok to update setting in screen
           mdigivuSettingsSet = True
       End Sub

       ' Gets the digivu device settings for a device that does not uses the digital signature.
       Private Sub GetOldSettings(device As Valnenix.digiDevice.Device)
           Dim canSelectCardSlot As Boolean = device.IsFeatureSupported(Valnenix.digiDevice.Feature.DriverCardSlotSelect)
           Dim canSelectDownloadRange As Boolean = device.IsFeatureSupported(Valnenix.digiDevice.Feature.DownloadDateRange)
           Dim downloadOptions As Valnenix.digiDevice.VUDownloadOptions.Options = device.VUDownloadOptions.Custom

           ' Same mapping as in GetNewSettings, read from the Custom block. The Off case leaves
           ' the radio buttons as they were.
           chkActivities.Checked = (downloadOptions.TREP02 <> VUDownloadOptions.TREP02.Off)
           Select Case downloadOptions.TREP02
               Case VUDownloadOptions.TREP02.Since
                   rdbSinceLastDownload.Checked = True
               Case VUDownloadOptions.TREP02.VULast
                   rdbLastDays.Checked = True
               Case VUDownloadOptions.TREP02.All
                   rdbAllActivities.Checked = True
               Case VUDownloadOptions.TREP02.Off

               Case Else
                   rdbLastDays.Checked = True
                   nudDayToDownLoad.Value = downloadOptions.TREP02
           End Select

           ' Get TREPs - Activities, Events and Faults, Speed, and Technical 
           chkEventsAndFaults.Checked = CBool(downloadOptions.TREP03)
           chkDetailedSpeed.Checked = CBool(downloadOptions.TREP04)
           chkTechnicalData.Checked = CBool(downloadOptions.TREP05)

           ' Masks a single flag out of ExtendedOptions. The box is checked only if that bit is
           ' set, so a value holding both DriverCard and Special checks both boxes.
           chkDriverCard.Checked = ((DeviceConfigurationGet(Of Valnenix.digiDevice.ExtendedOptions)(StringTable.CachedString422()) And Valnenix.digiDevice.ExtendedOptions.DriverCard) = Valnenix.digiDevice.ExtendedOptions.DriverCard)
           chkVDOAdditionalData.Checked = ((DeviceConfigurationGet(Of Valnenix.digiDevice.ExtendedOptions)(StringTable.CachedString422()) And Valnenix.digiDevice.ExtendedOptions.Special) = Valnenix.digiDevice.ExtendedOptions.Special)

           ' Ok to update setting in screen
           mdigivuSettingsSet = True
       End Sub

       ' Saves device settings on the device that uses the digital signature.
       Private Sub SaveNewSettings(device As Valnenix.digiDevice.Device)

           ' Reads the current objects from `config`, changes them from the controls, writes them
           ' back by name, and finally assigns `config` to the device. The Standard download bit
           ' is always switched on.
           Dim downloadControl As Valnenix.digiDevice.DownloadControl = DeviceConfigurationGet(Of Valnenix.digiDevice.DownloadControl)(StringTable.CachedString420())
           downloadControl.Standard = CType(True, Valnenix.System.Bit)
           downloadControl.DriverCard = CType(chkDriverCard.Checked, Valnenix.System.Bit)
           downloadControl.Special = CType(chkVDOAdditionalData.Checked, Valnenix.System.Bit)

           Dim profile As Valnenix.digiDevice.StandardDownloadProfile = DeviceConfigurationGet(Of Valnenix.digiDevice.StandardDownloadProfile)(StringTable.CachedString421())

           ' Get VU activities
           If rdbAllActivities.Checked Then
               profile.Trep02 = Valnenix.digiDevice.VUDownloadOptions.TREP02.All
           ElseIf rdbLastDays.Checked Then
               ' The day count is stored as the raw enum value, so 28 days becomes Trep02 = 28.
               profile.Trep02 = CType(Convert.ToInt32(nudDayToDownLoad.Value), Valnenix.digiDevice.VUDownloadOptions.TREP02)
           ElseIf rdbSinceLastDownload.Checked Then
               profile.Trep02 = Valnenix.digiDevice.VUDownloadOptions.TREP02.Since
           End If

           'TREP02 can be set to 0x00 (none), 0x01..0x09f (days -1 = latest activity),
           'when downloading this in a single file(the FileGenerationMode in the TREP04 is set to 0x00(single
           '        file))
           'Possible values: 0xfe = "Since last download", 0xff = "all data"
           If Not chkActivities.Checked Then profile.Trep02 = Valnenix.digiDevice.VUDownloadOptions.TREP02.Off

           ' Get Profile TREPs 
           Dim bytes(4) As Byte
           Dim pos As Integer = 0

           If chkEventsAndFaults.Checked Then
               bytes(pos) = 3 : pos += 1
           End If
           If chkDetailedSpeed.Checked Then
               bytes(pos) = 4 : pos += 1
           End If
           If chkTechnicalData.Checked Then
               bytes(pos) = 5 : pos += 1
           End If

           profile.TREPs = bytes


           ' Both objects must be written into `config` before the next step, because the device
           ' receives `config` itself, not these local objects.
           DeviceConfigurationSet(StringTable.CachedString420(), downloadControl)
           DeviceConfigurationSet(StringTable.CachedString421(), profile)

           device.DeviceConfiguration = config

           ' Nothing much to do anymore after these steps, so disable apply settings button
           uibtnApplySettings.Enabled = False
       End Sub

       ' Saves device settings on the device that does not use the digital signature.
       Private Sub SaveOldSettings(device As Valnenix.digiDevice.Device)

           ' Tests the activities box first, so an unchecked box always gives Off, whichever radio
           ' button is checked.
           Dim downloadOptions As Valnenix.digiDevice.VUDownloadOptions = device.VUDownloadOptions
           If Not chkActivities.Checked Then
               downloadOptions.Custom.TREP02 = Valnenix.digiDevice.VUDownloadOptions.TREP02.Off
           ElseIf rdbSinceLastDownload.Checked Then
               downloadOptions.Custom.TREP02 = Valnenix.digiDevice.VUDownloadOptions.TREP02.Since
           ElseIf rdbLastDays.Checked Then
               downloadOptions.Custom.TREP02 = CType(Convert.ToInt32(nudDayToDownLoad.Value), Valnenix.digiDevice.VUDownloadOptions.TREP02)
           ElseIf rdbAllActivities.Checked Then
               downloadOptions.Custom.TREP02 = Valnenix.digiDevice.VUDownloadOptions.TREP02.All
           End If

           downloadOptions.Custom.TREP03 = CType(chkEventsAndFaults.Checked, Valnenix.System.Bit)
           downloadOptions.Custom.TREP04 = CType(chkDetailedSpeed.Checked, Valnenix.System.Bit)
           downloadOptions.Custom.TREP05 = CType(chkTechnicalData.Checked, Valnenix.System.Bit)

           ' Sets or clears only the DriverCard and Special bits, and keeps every other bit of
           ' ExtendedOptions. Or adds a flag, and And Not removes it.
           Dim extendedOptions As Valnenix.digiDevice.ExtendedOptions = DeviceConfigurationGet(Of Valnenix.digiDevice.ExtendedOptions)(StringTable.CachedString422())
           If chkDriverCard.Checked Then
               extendedOptions = extendedOptions Or Valnenix.digiDevice.ExtendedOptions.DriverCard
           Else
               extendedOptions = extendedOptions And (Not Valnenix.digiDevice.ExtendedOptions.DriverCard)
           End If
           If chkVDOAdditionalData.Checked Then
               extendedOptions = extendedOptions Or Valnenix.digiDevice.ExtendedOptions.Special
           Else
               extendedOptions = extendedOptions And (Not Valnenix.digiDevice.ExtendedOptions.Special)
           End If
           DeviceConfigurationSet(StringTable.CachedString422(), extendedOptions)

           ' `config` carries the extended options and is assigned first. The download options
           ' with the changed Custom block are assigned after it.
           device.DeviceConfiguration = config
           device.VUDownloadOptions = downloadOptions

           ' Nothing much to do anymore after these steps, so disable apply settings button
           uibtnApplySettings.Enabled = False
       End Sub

       ' Gets the DigiVu information
       Private Sub GetdigivuInformation()

           ' Fills the firmware version, serial number and build date labels. Any exception while
           ' reading them is swallowed, and the labels keep their previous text.
           If (mController.GetUseDigiVu()) Then
               If (Not Me.InvokeRequired) Then

                   Try
                       If (mController.GetValnenixDevice().ConnectionState = ConnectionState.Connected) Then

                           ' Retrieve information from the device and fields on screen.
                           Dim device As Valnenix.digiDevice.Device = mController.GetValnenixDevice().CurrentDevice

                           ' Get firmware version 
                           Dim firmwareVersion As Valnenix.System.FirmwareVersion = device.FirmwareVersion
                           lblVersionNumber.Text = firmwareVersion.ToString

                           ' Get serial number
                           lblSerialNumber.Text = device.Identity.SerialNumber

                           ' Get build date
                           lblBuildDate.Text = device.Identity.BuildDate.ToString
                       End If
                   Catch
                   End Try

               Else
                   Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf GetdigivuInformation))
               End If
           End If
       End Sub

       ' Gets a device configuration setting.
       Private Function DeviceConfigurationGet(Of T)(settingName As String) As T
           Dim pi As PropertyInfo = config.[GetType]().GetProperty(settingName)
           If (pi IsNot Nothing) Then
               Return CType(pi.GetValue(config, Nothing), T)
           End If
           Return Nothing
       End Function

       ' Sets a device configuration setting.
       Private Sub DeviceConfigurationSet(settingName As String, value As Object)
           Dim pi As PropertyInfo = config.[GetType]().GetProperty(settingName)
           If (pi IsNot Nothing) Then
               pi.SetValue(config, value, Nothing)
           End If
       End Sub

#End Region

       ' Activated the form
       Private Sub SettingsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
           ' On activation of the form get the digivu setting
           If mController.GetUseDigiVu() AndAlso Not mController.GetValnenixDevice() Is Nothing Then
               GetdigivuSetting()
           End If
           UpdateDisplay()
       End Sub

	' Load the form
	Private Sub SettingsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If mController.IsDemoMode() Then
			InitialiseDemo()
		End If

		If mController.EnsureServicesManager().IsAuthenticated Then
			Me.Show()
		End If

           Dim assemblyVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly.GetName(False).Version
           ' The update client's version is formatted from the major, minor and build numbers
           ' only; the revision is left out.
           UpdateClient1.Version = String.Format(StringTable.CachedString423(), assemblyVersion.Major, assemblyVersion.Minor, assemblyVersion.Build)
           ' The check-update command is hidden whenever the controller turns update checks off.
           If Not mController.GetCheckForUpdates() Then
               uiCmdCheckUpdate.Visible = Janus.Windows.UI.InheritableBoolean.False
           Else
               uiCmdCheckUpdate.Visible = Janus.Windows.UI.InheritableBoolean.True
           End If
	End Sub

#Region " User Controls "

	''' <summary>
	''' Dispatches on the key of the clicked command. The about dialog is modal and is disposed once
	''' it closes.
	''' </summary>
	Private Sub uiMainMenu_CommandClick(ByVal sender As System.Object, ByVal e As Janus.Windows.UI.CommandBars.CommandEventArgs) Handles uiMainMenu.CommandClick
		Select Case e.Command.Key
			Case Me.uiCmdExit.Key
				Me.Close()
			Case Me.uiCmdAbout.Key
				Dim aboutForm As New frmAbout
				aboutForm.ShowDialog(Me)
				aboutForm.Dispose()
			Case Me.uiCmdCheckUpdate.Key
				UpdateClient1.CheckUpdate(True)
		End Select
	End Sub

	Private Sub uiBtnSelectLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiBtnSelectLocation.Click
		' ChooseLocation returns True only when a location was picked, so the display is refreshed
		' only then.
		If mController.ChooseLocation(Me) Then
			Me.UpdateDisplay()
		End If
	End Sub

	Private Sub MenuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Always goes through the login path before showing the form.
		Me.OnFormActivated()
	End Sub

	Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.Close()
	End Sub

#Region " User Control Values Update for Logging "
	''' <summary>
	''' Each general check box is saved to the controller at once. There is no separate save step
	''' for these options, and changes are ignored while UpdateDisplay runs.
	''' </summary>
	Private Sub uiChkDoDriverCardDownloads_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiChkDoDriverCardDownloads.CheckedChanged
		If mSuppressEvents OrElse mController Is Nothing Then Exit Sub
		If Not mController Is Nothing Then
			mController.SetDriverCardDownloads(uiChkDoDriverCardDownloads.Checked)
		End If
	End Sub

	Private Sub uiChkDoVUDownloads_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiChkDoVUDownloads.CheckedChanged
		If mSuppressEvents OrElse mController Is Nothing Then Exit Sub
		If Not mController Is Nothing Then
			mController.SetVuDownloads(uiChkDoVUDownloads.Checked)
		End If
	End Sub

	Private Sub uiChkShowConnectionDiagnostics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiChkShowConnectionDiagnostics.CheckedChanged
		If mSuppressEvents OrElse mController Is Nothing Then Exit Sub
		If Not mController Is Nothing Then
			mController.SetShowConnectionMessages(uiChkShowConnectionDiagnostics.Checked)
		End If
	End Sub

	Private Sub uiChkAskDriverType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiChkAskDriverType.CheckedChanged
		If mSuppressEvents OrElse mController Is Nothing Then Exit Sub
		mController.SetAgencyDriverMode(uiChkAskDriverType.Checked)
	End Sub

	Private Sub uiChkAllowSelectShifts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiChkAllowSelectShifts.CheckedChanged
		If mSuppressEvents OrElse mController Is Nothing Then Exit Sub
		mController.SetAllowSelectShifts(uiChkAllowSelectShifts.Checked)
	End Sub

	Private Sub uiChkEnableOpenFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiChkEnableOpenFile.CheckedChanged
		If mSuppressEvents OrElse mController Is Nothing Then Exit Sub
		mController.SetOpenDigitalFiles(uiChkEnableOpenFile.Checked)
	End Sub

	Private Sub uiBtnConnectionTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uiBtnConnectionTest.Click
		' A null or empty result counts as success. Otherwise each element is cast to Exception
		' for the details dialog, and an element of any other type makes DirectCast throw.
		Dim failures As Object() = mController.CheckConnection()
		If failures Is Nothing OrElse failures.Length = 0 Then
               MessageBox.Show(Me, Resources.MSG_CONNECT_SUCCESS, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
               Dim exceptionsList As Exception() = Array.ConvertAll(Of Object, Exception)(failures, Function(s As Object) DirectCast(s, Exception))
               Dim dlg As New TestMessageBoxForm(exceptionsList)
			dlg.ShowDialog()
			dlg.Dispose()
		End If
	End Sub

	''' <summary>
	''' Acts only on a connected device. It applies the same DigitalSignature test as
	''' GetdigivuSetting to choose the save path.
	''' </summary>
	Private Sub uibtnApplySettings_Click(sender As System.Object, e As System.EventArgs) Handles uibtnApplySettings.Click
           If (mController.GetValnenixDevice().ConnectionState = ConnectionState.Connected) Then
               Dim device As Valnenix.digiDevice.Device = mController.GetValnenixDevice().CurrentDevice
               If (device.IsFeatureSupported(Valnenix.digiDevice.Feature.DigitalSignature)) Then
                   SaveNewSettings(device)
               Else
                   SaveOldSettings(device)
               End If
           End If
       End Sub

	Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
           ' Opens the firmware address with the shell's default handler.
           If Not mController.GetFirmwareUrl() Is Nothing Then
			System.Diagnostics.Process.Start(mController.GetFirmwareUrl())
		End If
	End Sub

#End Region

#End Region

#Region "Device Handling"
       ' Occurs when a tacho device is inserted
       Friend Sub OnValnenixDigivuDeviceInserted() Handles mValnenixVUReader.DeviceInserted
           If Me.InvokeRequired Then
               Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf OnValnenixDigivuDeviceInserted))
           Else
               ' Get the digivu setting
               GetdigivuSetting()
               _uiGrpDigiVuSettings.Enabled = True
               _uiGrpDigiVuFirmware.Enabled = True

           End If
       End Sub

       ' Occurs when a tacho device is removed
       Friend Sub OnValnenixDigivuDeviceRemoved() Handles mValnenixVUReader.DeviceRemoved
           If Me.InvokeRequired Then
               Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf OnValnenixDigivuDeviceRemoved))
           Else
               _uiGrpDigiVuSettings.Enabled = False
               _uiGrpDigiVuFirmware.Enabled = False
           End If
       End Sub

#End Region

       ' Called on setting change
       Private Sub SettingChanged(sender As Object, e As System.EventArgs) Handles chkActivities.CheckedChanged, chkVDOAdditionalData.CheckedChanged, chkTechnicalData.CheckedChanged, chkEventsAndFaults.CheckedChanged, chkDriverCard.CheckedChanged, chkDetailedSpeed.CheckedChanged, rdbSinceLastDownload.CheckedChanged, rdbLastDays.CheckedChanged, rdbAllActivities.CheckedChanged
           If (TypeOf sender Is RadioButton) Then
               If (DirectCast(sender, RadioButton).Name = StringTable.CachedString378()) Then
                   nudDayToDownLoad.Enabled = DirectCast(sender, RadioButton).Checked
               End If
           ElseIf (TypeOf sender Is CheckBox) Then
               If (CType(sender, CheckBox) Is chkActivities) Then
                   uigrpActivities.Enabled = chkActivities.Checked
               End If
           End If

           ' Any edit after the first load enables Apply.
           If (mdigivuSettingsSet) Then
               uibtnApplySettings.Enabled = True
           End If

       End Sub

       Private Sub _uiAcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles _uiAcceptButton.Click
           Close()
       End Sub

       ''' <summary>
       ''' Firmware install on a connected device. It refuses while files are being read, checks
       ''' free space, asks for a file, checks its type, checksum, serial-number permission and
       ''' version, and then runs the modal progress dialog.
       ''' </summary>
       Private Sub uibtnFirmware_Click(sender As System.Object, e As System.EventArgs) Handles uibtnFirmware.Click

           If (mController.GetValnenixDevice().ConnectionState = ConnectionState.Connected) Then

               ' Any exception during the firmware steps ends the handler with an error message.
               Try
                   ' Check if filesReading

                   If (mController.GetValnenixDevice().ReadingFiles) Then
                       MessageBox.Show(Resources.PROMPT_DIGIVU_BUSY, Resources.WORD_PLEASE_WAIT, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                   Else
                       Dim device As Valnenix.digiDevice.Device = mController.GetValnenixDevice().CurrentDevice

                       ' Retrieve information from the device and fields on screen.
                       Dim currentfirmwareVersion As Valnenix.System.FirmwareVersion = device.FirmwareVersion
                       Dim serialNumber As String = device.Identity.SerialNumber

                       ofdFirmware.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

                       ' Check if there is 125kb Space free
                       If device.FreeBlocks() < 5 Then
                           mController.GetValnenixDevice().CheckDeviceFreeSpace()
                           ' If still not availabe then show a error message.
                           If device.FreeBlocks() < 5 Then

                               MessageBox.Show(Resources.PROMPT_DIGIVU_LOWSPACE, Resources.WORD_PLEASE_WAIT, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                               Return

                           End If
                       End If


                       If (ofdFirmware.ShowDialog() = DialogResult.OK) Then
                           Dim deviceFile As New Valnenix.digiDevice.Files.DeviceFile(ofdFirmware.FileName)
                           ' A chosen file that is not a firmware file is ignored without a
                           ' message.
                           If (deviceFile.Type = Valnenix.digiDevice.Files.Types.Firmware) Then
                               Dim firmware As Valnenix.digiDevice.Files.Firmware = deviceFile.Firmware

                               If (firmware.IsChecksumCorrect() AndAlso firmware.IsUpgradeAllowed(serialNumber)) Then

                                   ' Continues only when the editions match and the file's version
                                   ' is strictly greater. The same version, an older one, or a
                                   ' different edition shows the latest-firmware warning.
                                   If ((currentfirmwareVersion.IsEditionEqual(firmware.FirmwareVersion) AndAlso (firmware.FirmwareVersion > currentfirmwareVersion)) = False) Then
                                       MessageBox.Show(Resources.PROMPT_LATEST_FIRMWARE, Resources.WORD_FIRMWARE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                       Return
                                   End If

                                   Dim dlg As New FirmwareProgress() With {.StartPosition = FormStartPosition.CenterParent}
                                   dlg.FirmwarePath = ofdFirmware.FileName
                                   dlg.Device = device
                                   ' The FirmwareUpdate flag is raised for the whole modal dialog
                                   ' and is cleared in Finally, so it resets even if the dialog
                                   ' throws.
                                   mController.GetValnenixDevice().FirmwareUpdate = True
                                   Try
                                       dlg.ShowDialog()
                                   Finally
                                       mController.GetValnenixDevice().FirmwareUpdate = False
                                       dlg.Dispose()
                                   End Try
                               Else

                                   MessageBox.Show(Resources.PROMPT_FIRMWARE_NOT_VALID, Resources.WORD_FIRMWARE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                               End If
                           End If
                       End If
                   End If
               Catch ex As Exception
                   MessageBox.Show(ex.Message, Resources.WORD_FIRMWARE_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
               End Try
           End If

       End Sub

       ''' <summary>
       ''' Selecting the devices page reloads the device settings from the device.
       ''' </summary>
       Private Sub uiTabContent_SelectedTabChanged(sender As System.Object, e As Janus.Windows.UI.Tab.TabEventArgs) Handles uiTabContent.SelectedTabChanged
           ' Check if controller is busy reading devices
           If uiTabPageDevices.Selected Then
               GetdigivuSetting()
           End If
       End Sub

       ''' <summary>
       ''' Only for an authenticated session. It raises the form without forcing a login, then
       ''' switches to the location page.
       ''' </summary>
       Public Sub OnShowSetLocationScreen()
           If mController.EnsureServicesManager().IsAuthenticated Then
               OnFormActivated(False)
               DoSelectContentTab(StringTable.CachedString392())
           End If
       End Sub

       Private Sub UpdateClient1_Click() Handles UpdateClient1.Click
           ' Opens the update address only when it is neither Nothing nor equal to the cached
           ' string.
           If (UpdateClient1.UpdateInfos.URL <> StringTable.CachedString79()) _
             AndAlso (UpdateClient1.UpdateInfos.URL <> Nothing) Then
               System.Diagnostics.Process.Start(UpdateClient1.UpdateInfos.URL)
           End If
       End Sub

       Private Sub UpdateClient1_Close() Handles UpdateClient1.Close

       End Sub

       Private Sub UpdateClient1_NoUpdateFoundEvent(pSender As Object) Handles UpdateClient1.NoUpdateFoundEvent
           ' With no update found, the next check date is set one week from today.
           mController.SetUpdateDate(DateTime.Today.AddDays(7))
       End Sub

       Private Sub UpdateClient1_UpdateFoundEvent(pSender As Object, pCheckUpdateEventArgs As UpdateService.UpdateClient.CheckUpdateEventArgs) Handles UpdateClient1.UpdateFoundEvent
           ' RemindInDays is parsed as Int16, and text that cannot be parsed falls back to 7 days.
           Dim updateCheckInDays As Int16 = 7
           If Not Int16.TryParse(pCheckUpdateEventArgs.UpdateInfos.RemindInDays, updateCheckInDays) Then
               updateCheckInDays = 7
           End If

           ' A positive day count shows the normal prompt with the reminder days. Zero or a
           ' negative count shows the important-update prompt. For example, "3" gives the normal
           ' prompt and a date of today plus 3, while "0" gives the important prompt and today's
           ' date.
           If updateCheckInDays > 0 Then
               UpdateClient1.ContentText = String.Format(Resources.PROMPT_UPDATE_FOUND, pCheckUpdateEventArgs.UpdateInfos.UpdateVersion, pCheckUpdateEventArgs.UpdateInfos.RemindInDays)
           Else
               UpdateClient1.ContentText = String.Format(Resources.PROMPT_IMPORTANT_UPDATE_FOUND, pCheckUpdateEventArgs.UpdateInfos.UpdateVersion)
           End If
           UpdateClient1.TitleText = Resources.TITLE_UPDATE_FOUND
           mController.SetUpdateDate(DateTime.Today.AddDays(updateCheckInDays))
           UpdateClient1.Popup()
       End Sub

       Private Sub UpdateClient1_WebErrorEvent(pSender As Object) Handles UpdateClient1.WebErrorEvent

       End Sub

   End Class
