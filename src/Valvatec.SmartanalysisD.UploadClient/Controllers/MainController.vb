' Connects three reader singletons (the smartcard reader, the plain VU reader and the Valnenix VU
' reader) to the services manager and to the download form. Each card or VU read, whether from a
' device or from a file picked by the user, becomes an entry in a Downloads collection. VU entries
' are queued for upload straight away. A driver card first goes through a flow that can wait for a
' new-driver answer from the server, run an analysis and show a shift-selection dialog before
' anything is queued. Settings move between My.Settings and private fields through Get/Set pairs
' whose setters raise change events for the UI. Startup must run in this order: splash login,
' location settings, a forced location choice, and then the dead-letter requeue. Shutdown raises
' Closing, cancels background tasks, saves settings and disposes the readers.
Imports Valvatec.SmartanalysisD.UploadClient
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports App.Strings
Imports Valvatec.DigitalTachograph.Entities
Imports Valvatec.SmartanalysisD.UploadClient.GarnoVan
Imports Valvatec.SmartanalysisD.UploadClient.Library
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf
Imports Valvatec.SmartanalysisD.UploadClient.Library.[ReadOnly]
Imports Valvatec.SmartanalysisD.UploadClient.ValnenixDigiDevice
Imports Valvatec.SmartClient.ConnectionMonitor
Imports LibraryResources = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources

Namespace Global.Controllers
    ''' <summary>
    ''' Owns per-card state that is reset whenever a card is inserted or a file is opened. It
    ''' implements IDisposable only to release the three reader singletons it listens to.
    ''' </summary>
    Friend Class MainController
        Implements IDisposable

#Region "DOWNLOADER EVENTS"
        ''' <summary>
        ''' Each event is raised either by a Set method below or by a handler that forwards the
        ''' matching services-manager event, so the UI never subscribes to the devices or the
        ''' manager directly.
        ''' </summary>
        Friend Event LocationChanged As LocationChangedHandler
        Friend Event DriverCardDownloadsChanged As FlagChangedHandler
        Friend Event VuDownloadsChanged As FlagChangedHandler
        Friend Event AllowSelectShiftsChanged As AllowSelectShiftSettingsChanged
        Friend Event OpenDigitalFilesChanged As OpenDigitalFilesChangedHandler
        Friend Event AgencyDriverModeChanged As AgencyDriverSettingsChanged
        ''' <summary>
        ''' Handlers receive the CancelEventArgs and can set Cancel to stop ExitApplication before
        ''' settings are saved and the readers are disposed.
        ''' </summary>
        Friend Event Closing As ClosingHandler
        Friend Event ShowConnectionMessagesChanged As ShowConnectionMessagesChangedHandler
        Friend Event OnlineStatusChanged As OnlineStatusChangedHandler
        ''' <summary>
        ''' Raised once when EnsureServicesManager first creates the manager, then again on every
        ''' enqueue, dispatch and completion the manager reports.
        ''' </summary>
        Friend Event QueueLengthChanged As QueueLengthChangedHandler
        Friend Event MandatorySelectShiftsChanged As MandatorySelectShiftsChangedHandler
#End Region

#Region "GLOBAL VARIABLES (PRIVATE)"

        ''' <summary>
        ''' Its token is passed to the background file-move tasks and is cancelled in
        ''' ExitApplication. A token given to Task.Factory.StartNew only stops tasks that have not
        ''' started yet.
        ''' </summary>
        Private cancellationTokenSource As New CancellationTokenSource
        ''' <summary>
        ''' Built lazily by GetSettingsForm and reused afterwards, so every caller shares one
        ''' settings form.
        ''' </summary>
        Private settingsDialog As SettingsForm = Nothing
        Private downloadForm As DownloadForm = Nothing
        Private driverCardDownloadForm As DriverCardDownloadForm = Nothing

        ''' <summary>
        ''' Controls whether the splash login shows its diagnostics area. It is saved back to
        ''' allowShowConnectionMessages on exit.
        ''' </summary>
        Private allowShowConnectionMessages As Boolean = True

        ''' <summary>
        ''' WithEvents on the shared instances means the handlers in the event regions below receive
        ''' events from the same objects that every other user of the singletons sees.
        ''' </summary>
        Private WithEvents mSmartcardReader As SmartcardReader = SmartcardReader.Singleton
        Private WithEvents mVUReader As VehicleUnitReader = VehicleUnitReader.Singleton
        ''' <summary>
        ''' Protected Friend, unlike the other two readers, so other code in the assembly can reach
        ''' it without going through GetValnenixDevice.
        ''' </summary>
        Protected Friend WithEvents mValnenixVUReader As ValnenixVehicleUnitReader = ValnenixVehicleUnitReader.Singleton

        Private driverCardDownloadsEnabled As Boolean = True
        Private vuDownloadsEnabled As Boolean = True

        ''' <summary>
        ''' With Date.MinValue, the "update date on or before today" test in ShowMainWindow passes.
        ''' If checkForUpdates is on, the check therefore runs until a saved update date replaces
        ''' it.
        ''' </summary>
        Private updateDate As DateTime = Date.MinValue

        Private showSplashOnStartup As Boolean = True

        ''' <summary>
        ''' Stays Nothing until EnsureServicesManager creates it. Assigning it to this WithEvents
        ''' field is what connects the manager's events to the handlers below.
        ''' </summary>
        Private WithEvents mUploadClientServicesManager As UploadClientServicesManager = Nothing
        Private webProxyCredentials As NetworkCredential = Nothing
        ''' <summary>
        ''' Declared but not read anywhere in this class.
        ''' </summary>
        Private webCredentialCache As Valvatec.Core.Shared.SerializableCredentialCache = Nothing
        ''' <summary>
        ''' Passed to the credentials form, which decides from it whether to ask for a domain.
        ''' </summary>
        Private webProxyCredentialsNeedDomain As Boolean = True

        Private allowSelectShifts As Boolean = True
        Private agencyDriverMode As Boolean = True
        Private mandatorySelectShifts As Boolean = False
        Private openDigitalFiles As Boolean = False
        Private checkForUpdates As Boolean = False
        Private firmwareUrl As String = String.Empty
        Private useDigiVu As Boolean = True

        ''' <summary>
        ''' Created by GetDownloads on first use. It is cleared on every card or VU insertion and on
        ''' every file open, so QueueVUDownloads only sees the current session's reads.
        ''' </summary>
        Private currentDownloads As Downloads = Nothing
        ''' <summary>
        ''' The current card's download entry, set by MoveTachographCardToCorrectFlow.
        ''' QueueSmartcardUpload and the shift dialog read their data from it.
        ''' </summary>
        Private driverCardDownloadInfo As DriverCardDownloadInfo = Nothing
        ''' <summary>
        ''' This and the selected-shifts info below are filled ByRef by the services manager inside
        ''' DoDriverCardAnalysis.
        ''' </summary>
        Private analysedDriverCardDownloadInfo As DriverCardDownloadInfo = Nothing
        Private selectedShiftsDriverCardDownloadInfo As DriverCardDownloadInfo = Nothing
        Private vuDownloadInfo As VuDownloadInfo = Nothing

        ''' <summary>
        ''' Written by the GetIsNewDriverAsyncCompleted handler. asyncIsNewDriverChecking stays True
        ''' from CheckNewDriver until that handler runs, and the card flow polls it.
        ''' </summary>
        Private isNewDriver As Boolean = False
        Private asyncIsNewDriverChecking As Boolean = False
        Private offlineFlag As Boolean = False
        ''' <summary>
        ''' Per-card decision on whether shift selection is forced. It is separate from
        ''' mandatorySelectShifts, which is the user setting.
        ''' </summary>
        Private mandateSelectShifts As Boolean = False

        Private messages As List(Of MessageInfo)
        ''' <summary>
        ''' Cleared by LoadMessages each time messages are reloaded.
        ''' </summary>
        Private deadLetterRequestIds As New List(Of Long)

        ''' <summary>
        ''' A 30 000 ms default that LoadSettings replaces with the configured interval converted to
        ''' milliseconds.
        ''' </summary>
        Private messageCheckInterval As Integer = 30000
        Private showDetailedErrors As Boolean = False

        ''' <summary>
        ''' Shared, so it applies to every controller instance. While False, every setter assigns
        ''' and raises its event even when the value is unchanged, which pushes initial values to
        ''' listeners.
        ''' </summary>
        Private Shared guiStarted As Boolean = False
#End Region

        ''' <summary>
        ''' Exceptions are logged and swallowed, so the controller can exist without settings or
        ''' Valnenix messages applied.
        ''' </summary>
        Public Sub New()
            'Potential for throwing an exception using the default constructor
            Try
                ' The form is built with this controller before LoadSettings runs, so it exists
                ' when the setters below raise their change events.
                Me.downloadForm = New DownloadForm(Me)

                ' Nested so that a failure here still lets LoadSettings and the Valnenix setup
                ' run.
                Try
                    GetSettingsFromService()
                Catch ex As Exception
                End Try

                'set the settings 
                Me.LoadSettings()

                ' Gives the Valnenix reader its display strings before any device can be started.
                ' ChooseLocation starts the readers later.
                Me.SetUpValnenixReader()
            Catch ex As Exception
                ' If the failure happened before the services manager was created, this call
                ' creates it so the exception can be logged.
                EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString430())
            End Try
        End Sub

#Region "SETTINGS"
        ''' <summary>
        ''' Applies the machine-wide settings. Location-dependent flags are applied later by
        ''' GetSettingsForLocation once a login has happened.
        ''' </summary>
        Private Sub LoadSettings()
            ' An empty configured path leaves the card reader's own default root path in place.
            If My.Settings.cardDataDestinationPath.Length > 0 Then
                Me.mSmartcardReader.DataDestinationRootPath = My.Settings.cardDataDestinationPath
            End If

            ' Setting IsDemo here also creates the services manager, which runs its first online
            ' check and raises QueueLengthChanged.
            EnsureServicesManager().IsDemo = My.Settings.demo

            SetAgencyDriverMode(My.Settings.askDriverTypeAfterEachCardRead)
            SetAllowSelectShifts(My.Settings.allowUsersToChangeSelectShifts)
            ' Split on ';', so "D;E" gives {"D","E"}, and an empty setting gives one empty string
            ' rather than an empty array.
            Me.mVUReader.DriveLettersToExclude = My.Settings.vuDriveLettersToExclude.Split(New Char() {";"c})
            Me.mVUReader.VUDataDestinationRootPath = My.Settings.vuDataDestinationPath
            Me.mVUReader.VUFileExtensions = My.Settings.vuFileExtensions.Split(New Char() {";"c})
            Me.webProxyCredentialsNeedDomain = My.Settings.webProxyCredentialsNeedDomain
            ' GetVehicleUnitReaderDevice returns the same mVUReader used above.
            GetVehicleUnitReaderDevice().DeviceWatcherWaitTime = My.Settings.deviceWatcherWaitTime
            Me.checkForUpdates = My.Settings.checkForUpdates
            Me.firmwareUrl = My.Settings.firmwareURL
            ' The interval is configured as a TimeSpan of hours. For 2 hours, TotalMilliseconds is
            ' 7 200 000. Above about 596.5 hours, CInt overflows Integer and throws, and the
            ' constructor's Catch logs the exception, so the settings after this line are not
            ' applied.
            Me.messageCheckInterval = CInt(My.Settings.messagesCheckIntervalHours.TotalMilliseconds)
            Me.useDigiVu = My.Settings.usedigivu
        End Sub

        ''' <summary>
        ''' Reads only the connection-messages flag from My.Settings. Any failure is swallowed so
        ''' the constructor carries on.
        ''' </summary>
        Private Sub GetSettingsFromService()
            Try
                SetShowConnectionMessages(My.Settings.allowShowConnectionMessages)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The saved location id is validated by SetUpLocationHasChanged before the name and flags
        ''' are applied. Because the setters run with guiStarted False, each one raises its event.
        ''' SetDriverCardDownloads and SetVuDownloads start the readers only if the id survived
        ''' validation.
        ''' </summary>
        Private Sub GetSettingsForLocation()
            Try
                ' A saved id that is no longer one of the operator's depots is reset to -1 by the
                ' next call.
                EnsureServicesManager().CurrentLocationId = My.Settings.selectedLocationId

                SetUpLocationHasChanged()

                EnsureServicesManager().CurrentLocationName = My.Settings.selectedLocationName

                ' A failure in any setter from here on is swallowed, and the remaining flags keep
                ' their earlier values.
                SetDriverCardDownloads(My.Settings.doDriverCardDownloads)
                SetVuDownloads(My.Settings.doVUDownloads)
                SetAgencyDriverMode(My.Settings.askDriverTypeAfterEachCardRead)
                SetAllowSelectShifts(My.Settings.allowUsersToChangeSelectShifts)
                SetOpenDigitalFiles(My.Settings.allowOpenDigitalFiles)
                SetUpdateDate(My.Settings.updateDate)
                SetShowDetailedErrors(My.Settings.showProcessFileError)

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Called from ExitApplication. It writes the current location and every user flag back to
        ''' My.Settings and saves them in one step. A failure is logged and does not stop the
        ''' shutdown.
        ''' </summary>
        Private Sub SaveSettingsForLocation()
            Try
                My.Settings.selectedLocationId = EnsureServicesManager().CurrentLocationId
                My.Settings.selectedLocationName = EnsureServicesManager().CurrentLocationName

                My.Settings.doDriverCardDownloads = GetDriverCardDownloads()
                My.Settings.doVUDownloads = GetVuDownloads()
                My.Settings.allowShowConnectionMessages = GetShowConnectionMessages()

                My.Settings.askDriverTypeAfterEachCardRead = GetAgencyDriverMode()
                My.Settings.allowUsersToChangeSelectShifts = GetAllowSelectShifts()
                My.Settings.allowOpenDigitalFiles = GetOpenDigitalFiles()

                My.Settings.updateDate = GetUpdateDate()
                ' OSVersionCheck stores whether the splash screen shows on startup. ShowMainWindow
                ' reads it back through SetShowSplashOnStartup.
                My.Settings.OSVersionCheck = GetShowSplashOnStartup()
                My.Settings.Save()

            Catch ex As Exception
                EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString430())
            End Try
        End Sub

        ''' <summary>
        ''' The second SetUpLocationHasChanged runs after the saved name has been applied. For an
        ''' invalid id, the name shown is therefore the no-location prompt, and LocationChanged
        ''' carries the final id and name.
        ''' </summary>
        Private Sub ApplyLocationSettings()
            GetSettingsForLocation()
            SetUpLocationHasChanged()
        End Sub

        ''' <summary>
        ''' Returns the constant 1 whatever the driver or card.
        ''' </summary>
        Private Function GetDriverTimeZoneOffet() As Integer
            Return 1
        End Function
#End Region

#Region "DRIVER CARD FLOW"
        ''' <summary>
        ''' Runs after a live card read (ignoreIsNewDriver False) or after OpenDriverCard loads a
        ''' file (True, with the file name). There are three outcomes. The card can be queued at
        ''' once, queued after an offline prompt, or sent through the shift-selection dialog. It is
        ''' queued here only in the plain Else branch at the end or when the offline prompt answers
        ''' Yes.
        ''' </summary>
        Private Sub MoveTachographCardToCorrectFlow(Optional ByVal ignoreIsNewDriver As Boolean = False, Optional ByVal milenageFileName As String = "")
            UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow")
            'Reset the mandate flag, always ensures that it is false unless explicitly set
            Me.mandateSelectShifts = False
            ' Brings the download window forward before any prompt below is shown.
            RefreshMainForm()

            'this should contain the correct file contents even after a milenage update
            Dim correctMF As DriverCardMasterFile = TryCast(Me.mSmartcardReader.MasterFile, DriverCardMasterFile)
            ' Read once the download entry exists, and read again after the offline prompt in case
            ' the connection came back.
            Dim isOnline As Boolean

            ' Only a live read writes the download timestamp back to the card. An opened file has
            ' no card to write to, which is why OpenDriverCard passes True.
            If Not ignoreIsNewDriver Then
                ' Seconds since 1970-01-01 UTC, truncated to a 4-byte Integer by CInt.
                Dim elapsedSeconds As TimeSpan = DateTime.UtcNow - New DateTime(1970, 1, 1)
                Dim elapsedSecondsFileContents As Byte() = BitConverter.GetBytes(CInt(elapsedSeconds.TotalSeconds))
                ' Reversing on little-endian hardware stores the value most-significant byte
                ' first. For example, 0x6553F100 comes out of GetBytes as {00,F1,53,65} and is
                ' written as {65,53,F1,00}.
                If BitConverter.IsLittleEndian Then
                    Array.Reverse(elapsedSecondsFileContents)
                End If
                'check has write succeeded before updating masterfile contents, this stops corrupt file error
                If Me.mSmartcardReader.WriteDownloadDate(elapsedSecondsFileContents) Then
                    ' Copies the bytes just written into the matching elementary file of the
                    ' master file held in memory, so the download entry built next carries the
                    ' same value as the card.
                    CType(CType(correctMF.Files(StringTable.CachedString432()), DriverTachographFile).Files(StringTable.CachedString433()), DriverCardDownloadFile).Contents = elapsedSecondsFileContents
                End If
            End If

            If correctMF IsNot Nothing Then
                Try
                    ' Cleared first so that, if AddDownload throws, the field holds Nothing rather
                    ' than the previous card's entry. The exception is rethrown to the device or
                    ' file-open caller.
                    Me.driverCardDownloadInfo = Nothing
                    Me.driverCardDownloadInfo = CType(GetDownloads().AddDownload(correctMF, milenageFileName,
                        EnsureServicesManager().CurrentLocationId, EnsureServicesManager().LoggedOnUserBureauId), DriverCardDownloadInfo)
                    Me.downloadForm.OnSmartcardReadComplete()
                Catch ex As Exception
                    EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString430())
                    Throw
                End Try
            End If

            ' Clearing the analysed info here stops the previous card's analysis result from deciding
            ' this card's mandate. The selected-shifts info is only cleared by
            ' ResetGetIsNewDriverCardResult.
            Me.analysedDriverCardDownloadInfo = Nothing
            ' Offline handling: Yes queues the card for later upload and ends; No forces shift
            ' selection and ends whatever the dialog returns; Cancel ends. ShowOfflineDialog
            ' returns OK when the connection came back during its retry loop, and that result
            ' falls through to the checks below.
            isOnline = EnsureServicesManager().OnlineStatusIsConnected
            If Not isOnline Then
                UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow():We are not connected")
                Dim dr As DialogResult = ShowOfflineDialog()

                If dr = DialogResult.Yes Then
                    QueueSmartcardUpload()
                    Exit Sub
                ElseIf dr = DialogResult.No Then
                    Me.mandateSelectShifts = True
                    If Me.ShowGetDriverCardDataFormDialog() <> DialogResult.OK Then
                        Exit Sub
                    End If
                    Exit Sub
                ElseIf dr = DialogResult.Cancel Then
                    Exit Sub
                End If
                isOnline = EnsureServicesManager().OnlineStatusIsConnected
            End If

            ' Only set when CheckNewDriver issued a request. The wait polls on this thread, up to
            ' five one-second sleeps, calling Update so the form repaints. It ends early when the
            ' completion handler clears the flag or the manager reports an error.
            If Me.asyncIsNewDriverChecking Then
                'Ensure completed 
                UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : Waiting for response after asking server for new driver information")
                downloadForm.OnShowWaitCursor()
                Dim waitCount As Integer = 0
                Do While waitCount < 5 AndAlso Me.asyncIsNewDriverChecking AndAlso Not EnsureServicesManager().HasGetIsNewDriverAsyncErrored
                    downloadForm.OnShowWaitCursor()
                    Thread.Sleep(1000)
                    UploadClientApp.WriteTrace(String.Format(StringTable.CachedString436(), waitCount.ToString))
                    waitCount += 1
                    downloadForm.Update()
                Loop
                downloadForm.OnShowDefaultCursor()

                'Ok atttempt to do the same thing again
                If waitCount >= 5 OrElse EnsureServicesManager().HasGetIsNewDriverAsyncErrored Then
                    UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : Timeout Expired getting information from server about new driver")
                    waitCount = 0
                    Dim driverCardNumber As String = correctMF.DriverCardNumber
                    Dim driverNationality As Integer = correctMF.DriverCardIdentification.CardIssuingMemberState.IntValue
                    EnsureServicesManager().GetIsNewDriverAsync(EnsureServicesManager().CurrentLocationId, driverCardNumber, driverNationality)

                    Do While waitCount < 10 AndAlso Me.asyncIsNewDriverChecking AndAlso Not EnsureServicesManager().HasGetIsNewDriverAsyncErrored
                        UploadClientApp.WriteTrace(String.Format(StringTable.CachedString436(), waitCount.ToString))
                        downloadForm.OnShowWaitCursor()
                        Dim waitTimeMilliSeconds As Integer = 1000
                        Thread.Sleep(waitTimeMilliSeconds)
                        waitCount += 1
                        downloadForm.Update()
                        downloadForm.OnShowDefaultCursor()
                    Loop

                    ' Still no answer. OK continues to the mode checks below without waiting
                    ' again, with isNewDriver still False. Any other answer ends the flow with
                    ' nothing queued.
                    If waitCount >= 10 OrElse EnsureServicesManager().HasGetIsNewDriverAsyncErrored Then
                        UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : Timeout Expired again getting information from server about new driver")
                        UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : Ask user to try mandatory shift selection again")
                        Dim mbRes As DialogResult = MessageBox.Show(LibraryResources.MSG_NEW_DRIVER_ERROR, UploadClientApp.Caption, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                        If mbRes <> DialogResult.OK Then
                            UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : Do not try mandatory shift selection again")
                            'Dont do any mandatory shift selection or authentication and just exit
                            Exit Sub
                        Else
                            UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : Retrying wait for response after asking server for new driver information")
                        End If
                    End If
                Else
                    'Ok!
                    Me.driverCardDownloadInfo.IsNewDriver = Me.isNewDriver
                End If
            End If

            ' In mandatory or agency mode the shift dialog is always shown. The mandate comes from
            ' the service's select-shifts result, and a new driver forces it on.
            If GetMandatorySelectShifts() OrElse GetAgencyDriverMode() Then
                'Start analysis in the background while the UI shows
                Try
                    ' DoDriverCardAnalysis catches and logs its own failures, so this Catch sees
                    ' only failures in the cursor and mandate steps.
                    Me.downloadForm.OnShowWaitCursor()
                    DoDriverCardAnalysis()

                    'get what options if any to allow the user to select
                    If Me.selectedShiftsDriverCardDownloadInfo IsNot Nothing Then
                        Me.mandateSelectShifts = Me.selectedShiftsDriverCardDownloadInfo.MandateSelectShifts
                    ElseIf Me.analysedDriverCardDownloadInfo IsNot Nothing Then
                        Me.mandateSelectShifts = Me.analysedDriverCardDownloadInfo.MandateSelectShifts
                    End If

                    ' A new driver overrides whatever the analysis decided.
                    If Me.isNewDriver Then
                        'force this to true if a new driver
                        Me.mandateSelectShifts = True
                    End If
                Catch ex As Exception
                    downloadForm.OnShowDefaultCursor()
                    MessageBox.Show(LibraryResources.MSG_GETDRIVERDATA_FAILED, UploadClientApp.MessageCaption, MessageBoxButtons.OK)
                    Exit Sub
                End Try
                downloadForm.OnShowDefaultCursor()
                'Now show the UI
                If Me.ShowGetDriverCardDataFormDialog() = DialogResult.OK Then
                    Exit Sub
                End If

            ElseIf Me.driverCardDownloadInfo.IsNewDriver Or Me.mandateSelectShifts Or Me.isNewDriver Then
                Try
                    Me.downloadForm.OnShowWaitCursor()
                    'get what options if any to allow the user to select
                    DoDriverCardAnalysis()
                    If Me.analysedDriverCardDownloadInfo IsNot Nothing Then
                        Me.mandateSelectShifts = Me.analysedDriverCardDownloadInfo.MandateSelectShifts
                    ElseIf Me.selectedShiftsDriverCardDownloadInfo IsNot Nothing Then
                        Me.mandateSelectShifts = Me.selectedShiftsDriverCardDownloadInfo.MandateSelectShifts
                    End If

                    ' isOnline is the value after any offline prompt above. A mandated selection
                    ' while still offline asks again, and only Yes goes on to the new-driver
                    ' message and the dialog.
                    If Me.mandateSelectShifts AndAlso Not isOnline Then
                        Dim dr As DialogResult = MessageBox.Show(LibraryResources.MSG_DOWNLOADER_OFFLINE, UploadClientApp.MessageCaption, MessageBoxButtons.YesNoCancel)
                        If dr <> DialogResult.Yes Then
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    downloadForm.OnShowDefaultCursor()
                    MessageBox.Show(LibraryResources.MSG_GETDRIVERDATA_FAILED, UploadClientApp.MessageCaption, MessageBoxButtons.OK)
                    Exit Sub
                End Try
                downloadForm.OnShowDefaultCursor()
                ' The message is filled with "firstnames surname" and the card number taken from
                ' the card's master file.
                Dim msg As String = String.Format(LibraryResources.MSG_NEW_DRIVER, Me.driverCardDownloadInfo.DriverCardMasterFile.DriverCardHolderFirstnames & " " & Me.driverCardDownloadInfo.DriverCardMasterFile.DriverCardHolderSurname, Me.driverCardDownloadInfo.DriverCardMasterFile.DriverCardNumber)
                UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : isnewdriver showing message to user requesting shift selection")
                MessageBox.Show(msg, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Me.ShowGetDriverCardDataFormDialog() = DialogResult.OK Then
                    UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : isnewdriver after dialog asking for shift selection")
                    Exit Sub
                End If
            Else
                ' Neither mode is on and the driver is not new or mandated, so the card goes
                ' straight to the upload queue.
                QueueSmartcardUpload()
            End If
        End Sub
#End Region

#Region "DEVICE PROPERTIES AND METHODS"

        ''' <summary>
        ''' Stops the reader when downloads are disabled or no location is chosen, even if it was
        ''' never started. The event is raised on every call, not only on a change.
        ''' </summary>
        Private Sub StartCardReader()
            ' Like the VU readers, the card reader waits for a location; ChooseLocation starts it.
            If Me.driverCardDownloadsEnabled AndAlso EnsureServicesManager().CurrentLocationId <> -1 Then
                If Not Me.mSmartcardReader.Started Then
                    Me.mSmartcardReader.StartSourceDevice()
                End If
            Else
                Me.mSmartcardReader.StopSourceDevice()
            End If
            'Raise the Event
            RaiseEvent DriverCardDownloadsChanged(Me.driverCardDownloadsEnabled)
        End Sub

        ''' <summary>
        ''' Starts both VU readers only when VU downloads are enabled and a location is set, and
        ''' otherwise stops them. The Valnenix reader is touched only when useDigiVu is on.
        ''' </summary>
        Private Sub StartVUReaders()
            'VUReader
            If Me.vuDownloadsEnabled AndAlso EnsureServicesManager().CurrentLocationId <> -1 Then
                ' The Started checks make repeated calls harmless. A Valnenix failure is only
                ' logged, so the plain VU reader keeps its state.
                If Not Me.mVUReader.Started Then
                    Me.mVUReader.StartSourceDevice()
                End If
                If Me.useDigiVu AndAlso Not Me.mValnenixVUReader.Started Then
                    Try
                        Me.mValnenixVUReader.StartSourceDevice()
                    Catch ex As Exception
                        EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString322())
                    End Try
                End If
            Else
                If Me.mVUReader.Started Then
                    Me.mVUReader.StopSourceDevice()
                End If
                If Me.useDigiVu AndAlso Me.mValnenixVUReader.Started Then
                    Try
                        Me.mValnenixVUReader.StopSourceDevice()
                    Catch ex As Exception
                        EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString322())
                    End Try
                End If
            End If

            'raise the events
            RaiseEvent VuDownloadsChanged(Me.vuDownloadsEnabled)
        End Sub

        ''' <summary>
        ''' These Send methods raise the current field values. The setters call them, and so do the
        ''' flows that must push a value while guiStarted is False.
        ''' </summary>
        Private Sub SendShowConnectionMessagesChangedEvent()
            RaiseEvent ShowConnectionMessagesChanged(GetShowConnectionMessages())
        End Sub

        Private Sub SendAgencyDriverSettingsEvent()
            RaiseEvent AgencyDriverModeChanged(New AgencyDriverSettingsEventArgs(Me.agencyDriverMode))
        End Sub

        Private Sub SendAllowSelectShiftSettingsEvent()
            RaiseEvent AllowSelectShiftsChanged(Me.allowSelectShifts)
        End Sub

        Private Sub SendOpenDigitalFileSettingsEvent()
            RaiseEvent OpenDigitalFilesChanged(GetOpenDigitalFiles())
        End Sub

        Private Sub SendMandatorySelectShiftsEvent()
            RaiseEvent MandatorySelectShiftsChanged(GetMandatorySelectShifts())
        End Sub

        ''' <summary>
        ''' Outside demo mode the current id must match the DepotId of one of the operator's depots,
        ''' or it is reset to -1. With id 7 and depots 3 and 5, the id becomes -1 and the name
        ''' becomes the no-location prompt. LocationChanged is raised in every case.
        ''' </summary>
        Private Sub SetUpLocationHasChanged()
            If Not EnsureServicesManager().IsDemo Then
                'Ensure the location is valid when running inthe client service
                Dim validLocation As Boolean = False
                If EnsureServicesManager().CurrentLocationId <> -1 Then
                    validLocation = EnsureServicesManager().OperatorDepotInfos.Values.Where(Function(f) f.DepotId = EnsureServicesManager().CurrentLocationId).Any
                End If
                If Not validLocation Then
                    EnsureServicesManager().CurrentLocationId = -1
                End If
            End If

            If EnsureServicesManager().CurrentLocationId = -1 Then
                EnsureServicesManager().CurrentLocationName = LibraryResources.PROMPT_NO_LOCATION_SELECTED
            ElseIf GetAgencyDriverMode() AndAlso Not IsDemoMode() Then
                'Must be able to set up a default type for this to work
                Try
                    Dim defaultJourneyType As Integer = Integer.Parse(CStr(EnsureServicesManager().OperatorDepotInfos(EnsureServicesManager().CurrentLocationId).DefaultJourneyType.Value))
                Catch ex As Exception
                End Try
            End If
            'Raise the location has changed events
            Me.RaiseLocationHasChangedEvent()
        End Sub

        ''' <summary>
        ''' Takes the id and name from the services manager at the moment of the call, after any
        ''' reset above.
        ''' </summary>
        Private Sub RaiseLocationHasChangedEvent()
            'Do the main location has changed event
            Dim locationChangedEventArgs As New LocationChangedEventArgs
            locationChangedEventArgs.LocationId = EnsureServicesManager().CurrentLocationId
            locationChangedEventArgs.LocationName = EnsureServicesManager().CurrentLocationName
            RaiseEvent LocationChanged(locationChangedEventArgs)
        End Sub

        ''' <summary>
        ''' Does nothing unless the client is not in demo mode, the reader holds a driver card and a
        ''' location is set. The request's data comes from driverCardDownloadInfo, so the card flow
        ''' must have built that entry first.
        ''' </summary>
        Private Sub QueueSmartcardUpload()
            If Not IsDemoMode() AndAlso TypeOf Me.mSmartcardReader.MasterFile Is DriverCardMasterFile AndAlso EnsureServicesManager().CurrentLocationId <> -1 Then
                UploadClientApp.WriteTrace("Downloader.MoveTachoCardToCorrectFlow() : Enqueueing Card for upload")
                ' VB's IIf evaluates both arguments, so the record array is built even when agency
                ' mode is off and is then discarded in favour of Nothing.
                Dim queueUploadRequest As New QueueUploadRequest With {
                    .ClientDownloadTimestampUtc = Me.driverCardDownloadInfo.DownloadTimestampUtc,
                    .DepotId = Me.driverCardDownloadInfo.DownloadDepotId,
                    .DigitalFileContents = Me.driverCardDownloadInfo.DriverCardMasterFile.Contents,
                    .OriginalFilename = Me.driverCardDownloadInfo.OriginalFilename,
                    .SourceDeviceType = DigitalSmartManagerWcf.SourceDeviceType.Reader,
                    .IsAgencyDriver = Me.driverCardDownloadInfo.IsAgencyDriver,
                    .IsSelectedTachoRecordInfos = GetAgencyDriverMode(),
                    .TachoRecordInfos = CType(IIf(GetAgencyDriverMode(), Valvatec.SmartanalysisD.UploadClient.Library.Utilities.GetTachoRecordInfoArray(Me.driverCardDownloadInfo.FilteredTachoRecords), Nothing), TachoRecordInfo()),
                    .UserId = EnsureServicesManager().LoggedOnUserId
                }

                'Queue the smartcard upload
                Dim requestId As Guid = EnsureServicesManager().QueueSmartcardUpload(queueUploadRequest)
                ' The request Guid returned by the manager is only traced, not stored.
                UploadClientApp.WriteTrace(String.Format("Downloader.MoveTachoCardToCorrectFlow() : Enqueued Request with Guid {0}", requestId))
            End If
        End Sub

        ''' <summary>
        ''' Queues every download in the current collection, choosing by FileType string. VU entries
        ''' and driver-card entries read through the VU path both go through QueueVuUpload with the
        ''' same source-device value. Entries of any other file type are skipped.
        ''' </summary>
        Private Sub QueueVUDownloads()
            For Each d As IDownloadInfo In GetDownloads()
                If d.FileType.Equals(StringTable.CachedString446()) Then
                    Dim vuDownload As VuDownloadInfo = CType(d, VuDownloadInfo)
                    Dim queueUploadRequest As New QueueUploadRequest With {
                        .OriginalFilename = d.OriginalFilename,
                        .DepotId = d.DownloadDepotId,
                        .DigitalFileContents = vuDownload.VuMasterFile.Contents,
                        .ClientDownloadTimestampUtc = d.DownloadTimestampUtc,
                        .SourceDeviceType = 2,
                        .UserId = EnsureServicesManager().LoggedOnUserId
                    }

                    EnsureServicesManager().QueueVuUpload(queueUploadRequest)
                ElseIf d.FileType.Equals(StringTable.CachedString447()) Then
                    Dim dcDownload As DriverCardDownloadInfo = CType(d, DriverCardDownloadInfo)
                    Dim queueUploadRequest As New QueueUploadRequest With {
                        .OriginalFilename = d.OriginalFilename,
                        .DepotId = d.DownloadDepotId,
                        .DigitalFileContents = dcDownload.DriverCardMasterFile.Contents,
                        .ClientDownloadTimestampUtc = d.DownloadTimestampUtc,
                        .SourceDeviceType = 2,
                        .UserId = EnsureServicesManager().LoggedOnUserId
                    }

                    EnsureServicesManager().QueueVuUpload(queueUploadRequest)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Runs only when the reader holds a driver card and a location is set. Otherwise the two
        ''' result fields keep whatever they held, which the card flow clears beforehand for the
        ''' analysed one.
        ''' </summary>
        Private Sub DoDriverCardAnalysis()
            'ensure another smartcard is not beeing read
            If (TypeOf Me.mSmartcardReader.MasterFile Is DriverCardMasterFile) AndAlso EnsureServicesManager().CurrentLocationId <> -1 Then
                Try
                    UploadClientApp.WriteTrace("Downloader.DoDriverCardAnalysis()  : About to call controller.DoDriverCardAnalysis()")
                    ' The two result infos are passed ByRef and filled by the manager. The culture
                    ' string gives the UI culture of the current thread.
                    EnsureServicesManager().DoDriverCardAnalysis(Me.driverCardDownloadInfo, CultureInfo.CurrentUICulture.ToString, GetMandatorySelectShifts(), GetAgencyDriverMode(), Me.analysedDriverCardDownloadInfo, Me.selectedShiftsDriverCardDownloadInfo, True)
                    UploadClientApp.WriteTrace("Downloader.DoDriverCardAnalysis()  : Successfully completed call to controller.DoDriverCardAnalysis()")
                Catch ex As Exception
                    ' Failures are logged and swallowed, so callers continue with whatever results
                    ' were set before the failure.
                    EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString430())
                End Try
            End If
        End Sub

#End Region

#Region "CREATE DOWNLOADS"

        ''' <summary>
        ''' Called on card insertion and before a file is opened. It does not touch
        ''' asyncIsNewDriverChecking or mandateSelectShifts; the card flow resets
        ''' mandateSelectShifts itself.
        ''' </summary>
        Private Sub ResetGetIsNewDriverCardResult()
            Me.isNewDriver = False
            Me.analysedDriverCardDownloadInfo = Nothing
            Me.selectedShiftsDriverCardDownloadInfo = Nothing
        End Sub

        ''' <summary>
        ''' When the selected-shifts info exists it is shown as the main data, with the analysed info
        ''' second. Any result other than OK is reported as Cancel.
        ''' </summary>
        Private Function ShowGetDriverCardDataFormDialog() As DialogResult
            UploadClientApp.WriteTrace("Downloader.ShowGetDriverCardDataFormDialog()")
            Dim dr As DialogResult
            If Me.selectedShiftsDriverCardDownloadInfo IsNot Nothing Then
                dr = Me.downloadForm.ShowDriverCardDownloadFormDialog(Me.selectedShiftsDriverCardDownloadInfo, Me.analysedDriverCardDownloadInfo)
            Else
                dr = Me.downloadForm.ShowDriverCardDownloadFormDialog(Me.driverCardDownloadInfo, Me.analysedDriverCardDownloadInfo)
            End If

            If dr = DialogResult.OK Then
                Return DialogResult.OK
            Else
                Return DialogResult.Cancel
            End If
        End Function

        ''' <summary>
        ''' Every download is stamped with the current location id and the logged-on user's bureau
        ''' id.
        ''' </summary>
        Private Sub AddDownload(ByVal masterFile As DigitalFile, ByVal originalFileName As String, Optional ByVal isDuplicate As Boolean = False)
            GetDownloads().AddDownload(masterFile, originalFileName, EnsureServicesManager().CurrentLocationId, EnsureServicesManager().LoggedOnUserBureauId, isDuplicate)
        End Sub

        ''' <summary>
        ''' A smartcard read from a device has no original file name, so an empty string is passed.
        ''' </summary>
        Private Sub AddSmartcardDownload(ByVal driverCardMasterFile As DriverCardMasterFile, Optional ByVal isDuplicate As Boolean = False)
            GetDownloads().AddDownload(driverCardMasterFile, String.Empty, EnsureServicesManager().CurrentLocationId, EnsureServicesManager().LoggedOnUserBureauId, isDuplicate)
        End Sub

        ''' <summary>
        ''' Move errors are shown to the user and not rethrown, so the VU read-complete handler
        ''' still goes on to queue the uploads.
        ''' </summary>
        Private Sub DownloadTempVUsToCorrectDirectory()
            'move the temp vu downloads to the correct place
            Try
                Me.mVUReader.MoveFiles(StringTable.CachedString451())
            Catch ex As Exception
                ' The exception text is placed between two separator strings in the resource
                ' message.
                Dim errMessage As String = String.Format(LibraryResources.ERRMSG_MOVE_FILES_EXCEPTION, StringTable.CachedString278(), ex, StringTable.CachedString278())
                MessageBox.Show(GetMainForm(), errMessage, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Only assigns user-facing strings. The device itself is started later by StartVUReaders.
        ''' </summary>
        Private Sub SetUpValnenixReader()
            Me.mValnenixVUReader.DeviceWatcherConnectedString = LibraryResources.VALNENIX_CONNECTED_MESSAGE
            Me.mValnenixVUReader.DeviceWatcherInitalisingString = LibraryResources.VALNENIX_INITALISING_MESSAGE
            Me.mValnenixVUReader.FileProgressString = LibraryResources.VALNENIX_PROGRESS_MESSAGE
            Me.mValnenixVUReader.DeviceReadCompleteString = LibraryResources.VALNENIX_READCOMPLETE_MESSAGE
            Me.mValnenixVUReader.DeviceErrorString = LibraryResources.VALNENIX_DEVICE_ERROR
        End Sub
#End Region

#Region "START UI"

        ''' <summary>
        ''' Returns True only when login, location and requeue all finish. guiStarted is set just
        ''' before the mandatory messages are shown, and setters then raise events only on real
        ''' changes.
        ''' </summary>
        Public Function ShowMainWindow() As Boolean
            ' Nothing converts to DialogResult.None, so a login that throws before assigning
            ' leaves the branch below not taken.
            Dim drChoice As DialogResult = Nothing

            Try
                'Reset a static boolean which ensure successful startup of the GUI
                guiStarted = False

                ' The saved flag decides which mode the splash screen opens in.
                SetShowSplashOnStartup(My.Settings.OSVersionCheck)

                ShowSplashLogin(Me.downloadForm, drChoice)

                ' Both a dialog OK and an authenticated manager are needed. A splash OK with a
                ' failed authentication takes the exit path.
                If drChoice = DialogResult.OK AndAlso EnsureServicesManager().IsAuthenticated Then

                    'Try the code to set the location as per their last preferred location
                    Try
                        ' On any failure the client falls back to "no location" and raises
                        ' LocationChanged, so the loop below forces a choice.
                        ApplyLocationSettings()
                    Catch ex As Exception
                        EnsureServicesManager().CurrentLocationId = -1
                        SetUpLocationHasChanged()
                    End Try

                    Me.downloadForm.Show()

                    'Check for updates
                    If Me.checkForUpdates AndAlso GetUpdateDate() <= Date.Today Then
                        GetSettingsForm().UpdateClient1.CheckUpdate(True)
                    End If

' Repeats the location dialog until an id other than -1 is set. Cancel in ChooseLocation leaves
' -1, so the dialog opens again.
SetChooseLocation:
                    If EnsureServicesManager().CurrentLocationId = -1 Then
                        GetSettingsForm().OnShowSetLocationScreen()
                        ChooseLocation(GetSettingsForm())
                        GoTo SetChooseLocation
                    End If

                    'Re-queue items in the dead-letter database table
                    If Not IsDemoMode() Then Me.mUploadClientServicesManager.RequeueDeadLetterRequests()

                    'set the flag so the system will respond to changes in the user settings
                    guiStarted = True

                    ' Runs after guiStarted is True, so setting changes made from the messages
                    ' behave as post-startup changes.
                    Me.downloadForm.ShowMandatoryMessages()
                Else
                    'Close the main form
                    If Me.downloadForm IsNot Nothing Then
                        Me.downloadForm.Close()
                    End If

                    ' ExitApplication can be cancelled by a Closing handler. In that case this
                    ' method still returns False.
                    ExitApplication()

                    Return guiStarted
                End If

            Catch ex As Exception
                ' An exception anywhere above is logged and the method returns the current
                ' guiStarted, which is False unless it failed during the last step.
                EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString430())
            End Try
            Return guiStarted

        End Function
#End Region

#Region "SHOW LOGIN DIALOG"
        ''' <summary>
        ''' A Closing handler that sets Cancel stops the whole sequence. Otherwise the order is:
        ''' background tasks, saved settings, disposed readers, and then Application.Exit.
        ''' </summary>
        Public Sub ExitApplication()
            Dim args As New CancelEventArgs()
            args.Cancel = False
            RaiseEvent Closing(args)

            If Not args.Cancel Then

                ' Stop any running threads.
                cancellationTokenSource.Cancel(False)

                Me.SaveSettingsForLocation()

                Me.Dispose()

                Application.Exit()
            End If
        End Sub

        ''' <summary>
        ''' Returns the application exceptions reported by the service's connection check, or
        ''' Nothing when no error information came back.
        ''' </summary>
        Public Function CheckConnection() As Object()
            Dim appExceptions() As Object
            Dim checkConnectionResult As CheckConnectionResult = EnsureServicesManager().CheckConnection()
            If checkConnectionResult.ErrorInformation IsNot Nothing Then
                appExceptions = checkConnectionResult.ErrorInformation.ApplicationExceptions
            Else
                appExceptions = Nothing
            End If
            Return appExceptions
        End Function

        ''' <summary>
        ''' Shows the splash login repeatedly until it returns OK (True) or Cancel (False). Any
        ''' other result shows the login error, if diagnostics are ticked, and then shows the splash
        ''' again. The last dialog result is handed back through result.
        ''' </summary>
        Public Function ShowSplashLogin(ByVal parentForm As Form, ByRef result As DialogResult) As Boolean
            Dim loggedIn As Boolean = False
            Dim splash As New frmSplashLogin(Me.showSplashOnStartup)
            Do While Not loggedIn
                Try
                    splash.DiagnosticsVisible = Me.allowShowConnectionMessages
                    result = splash.ShowDialog(parentForm)
                    ' Updated after every showing, so the value saved on exit reflects the last
                    ' system check.
                    Me.showSplashOnStartup = splash.SystemCheckPassed
                    If result = DialogResult.OK Then
                        loggedIn = True
                    Else
                        If result = DialogResult.Cancel Then
                            loggedIn = False
                            Exit Do
                        End If
                        If splash.DiagnosticsChecked AndAlso splash.LoginError IsNot Nothing Then
                            Dim errorForm As New TestMessageBoxForm(New Exception() {splash.LoginError})
                            errorForm.ShowDialog()
                        End If
                        loggedIn = False
                    End If
                Catch ex As Exception
                    ' With diagnostics ticked, an exception is displayed and the loop repeats.
                    ' Otherwise the splash is disposed and the exception propagates.
                    If splash.DiagnosticsChecked Then
                        Dim errorForm As New TestMessageBoxForm(New Exception() {ex})
                        errorForm.ShowDialog()
                        loggedIn = False
                    Else
                        splash.Dispose()
                        Throw ex
                    End If
                End Try
            Loop
            splash.Dispose()
            Return loggedIn
        End Function

        ''' <summary>
        ''' Used where only the login outcome matters, such as ShowSettings.
        ''' </summary>
        Public Function ShowSplashLoginDialog(ByVal parentForm As Form) As Boolean
            Dim result As DialogResult
            Return ShowSplashLogin(parentForm, result)
        End Function

        ''' <summary>
        ''' In demo mode the user is always authenticated. If a session already exists, the
        ''' credentials are only checked. Otherwise up to three attempts are made, and only
        ''' exceptions use up attempts: a wrong password returns after one call with IsAuthenticated
        ''' False. After three failed attempts, the last WebException is rethrown if there was one,
        ''' otherwise an ApplicationException.
        ''' </summary>
        Public Function AuthenticateUser(ByVal userName As String, ByVal password As String, ByVal handleErrors As Boolean) As AuthenticateUserResult
            Dim result As AuthenticateUserResult
            If IsDemoMode() Then
                result = New AuthenticateUserResult With {.IsAuthenticated = True, .IsAccountLocked = False}
            ElseIf EnsureServicesManager().IsAuthenticated Then
                result = EnsureServicesManager().AuthenticateUserCheck(userName, password)
            Else
                Dim lastException As Exception = Nothing
                Dim done As Boolean = False
                Dim attempts As Integer = 0
                Dim authResult As New AuthenticateUserResult With {.IsAuthenticated = False}
                Do While Not done AndAlso attempts < 3
                    Try
                        authResult = EnsureServicesManager().AuthenticateUser(userName, password, Assembly.GetExecutingAssembly().GetName().Version.ToString())
                        If authResult.Messages IsNot Nothing Then
                            ' Messages returned with a successful call replace the stored list.
                            SetMessages(authResult.Messages.ToList())
                        End If
                        done = True
                    Catch ex As WebException
                        If handleErrors Then
                            lastException = ex
                            ' A WebException whose message or inner message contains the marker
                            ' string prompts for proxy credentials. Accepting stores them on the
                            ' manager and rebuilds its proxy before the next attempt. Declining
                            ' returns unauthenticated at once.
                            If ex.Message.ToLower().IndexOf(StringTable.CachedString452()) >= 0 OrElse (ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.ToLower().IndexOf(StringTable.CachedString452()) >= 0) Then
                                If PromptNetworkCredentials() Then
                                    Me.mUploadClientServicesManager.ProxyCredentials = Me.webProxyCredentials
                                    Me.mUploadClientServicesManager.ClearServiceProxy()
                                Else
                                    result = New AuthenticateUserResult With {.IsAuthenticated = False}
                                    Return result
                                End If
                            Else
                                Throw
                            End If
                        Else
                            Throw
                        End If
                    Catch ex As ArgumentNullException
                        ' With handleErrors, a missing argument ends the loop as not authenticated
                        ' instead of throwing.
                        If handleErrors Then
                            done = True
                            authResult = New AuthenticateUserResult With {.IsAuthenticated = False}
                        Else
                            Throw
                        End If
                    Catch ex As Exception
                        If handleErrors Then
                            ' Other failures are logged and retried. They do not set
                            ' lastException, so three of them end in the ApplicationException.
                            EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString430())
                        Else
                            Throw
                        End If
                    End Try
                    attempts += 1
                Loop
                If Not authResult.IsAuthenticated AndAlso attempts >= 3 Then
                    If lastException IsNot Nothing Then
                        Throw lastException
                    End If
                    Throw New ApplicationException(StringTable.CachedString453())
                End If
                result = authResult
            End If
            Return result
        End Function
#End Region

#Region "Writing to xml and saving to disk"
        ''' <summary>
        ''' Writes the smartcard reader's master file as an XML file and a binary file to a folder
        ''' under the current directory. The names use a UTC timestamp, the holder's initial and
        ''' surname, and the card number, which stay empty when the reader holds no driver card.
        ''' </summary>
        Public Sub SaveDriverCardFile()
            Dim saveDirectoryPath As String = Environment.CurrentDirectory & Path.DirectorySeparatorChar & StringTable.CachedString454()
            Dim cardholderName As String = String.Empty
            Dim driverCardNumber As String = String.Empty
            Dim fileName As String
            Dim workingFileName As String
            Dim fsRaw As FileStream = Nothing

            If TypeOf Me.mSmartcardReader.MasterFile Is DriverCardMasterFile Then
                Dim driverCardIdentificationFile As DriverCardIdentificationFile = CType(CType(CType(Me.mSmartcardReader.MasterFile, DriverCardMasterFile)(TachographApplicationFile.FileIDString), DriverTachographFile)(IdentificationFile.FileIDString), DriverCardIdentificationFile)
                ' Substring(0, 1) on an empty first-names string throws. This happens before the
                ' Try, so the exception reaches the caller.
                cardholderName = String.Format(StringTable.CachedString455(), driverCardIdentificationFile.DriverCardHolderIdentification.CardHolderName.HolderFirstnames.ToString.Substring(0, 1), driverCardIdentificationFile.DriverCardHolderIdentification.CardHolderName.HolderSurname.ToString.Trim)
                driverCardNumber = driverCardIdentificationFile.DriverCardIdentification.CardNumber.ToString
            End If

            Try
                If Not Directory.Exists(saveDirectoryPath) Then
                    Directory.CreateDirectory(saveDirectoryPath)
                End If

                fileName = String.Format(StringTable.CachedString456(), DateTime.UtcNow.ToString(StringTable.CachedString457()), cardholderName, driverCardNumber)

                workingFileName = saveDirectoryPath & Path.DirectorySeparatorChar & fileName & StringTable.CachedString458()

                ' FileMode.Create overwrites an existing file of the same name. The stream is
                ' closed in Finally even when a write fails.
                fsRaw = New FileStream(workingFileName, FileMode.Create)
                CType(Me.mSmartcardReader.MasterFile, MasterFile).WriteXml(saveDirectoryPath, fileName & StringTable.CachedString459())
                CType(Me.mSmartcardReader.MasterFile, MasterFile).WriteBinary(fsRaw)

                fsRaw.Flush()

            Catch ex As Exception
                MessageBox.Show(Me.downloadForm, ex.Message, LibraryResources.MSG_SMARTANALYSIS_ERROR, MessageBoxButtons.OK)
            Finally
                If fsRaw IsNot Nothing Then fsRaw.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Same scheme as SaveDriverCardFile, using the registration and identification numbers.
        ''' Nothing is written unless the VU reader holds a VU download master file.
        ''' </summary>
        Public Sub SaveVuFile()
            'This Method writes out the information from the Vu-masterFile to disk
            Dim saveDirectoryPath As String = Environment.CurrentDirectory & Path.DirectorySeparatorChar & StringTable.CachedString454()
            Dim vehicleRegNo As String
            Dim vehicleIdentificationNo As String
            Dim fileName As String
            Dim workingFileName As String
            Dim fsRaw As FileStream = Nothing

            If TypeOf Me.mVUReader.MasterFile Is VUDownloadMasterFile Then
                Dim vUMasterFile As VUDownloadMasterFile = TryCast(Me.mVUReader.MasterFile, VUDownloadMasterFile)
                vehicleRegNo = vUMasterFile.VehicleRegistrationNumber.ToString()
                vehicleIdentificationNo = vUMasterFile.VehicleIdentificationNumber

                Try
                    If Not Directory.Exists(saveDirectoryPath) Then
                        Directory.CreateDirectory(saveDirectoryPath)
                    End If

                    fileName = String.Format(StringTable.CachedString460(), DateTime.UtcNow.ToString(StringTable.CachedString457()), vehicleRegNo, vehicleIdentificationNo)
                    workingFileName = saveDirectoryPath & Path.DirectorySeparatorChar & fileName & StringTable.CachedString458()

                    fsRaw = New FileStream(workingFileName, FileMode.Create)
                    CType(Me.mVUReader.MasterFile, MasterFile).WriteXml(saveDirectoryPath, fileName & StringTable.CachedString459())
                    CType(Me.mVUReader.MasterFile, MasterFile).WriteBinary(fsRaw)

                    fsRaw.Flush()

                Catch ex As Exception
                    MessageBox.Show(Me.downloadForm, ex.Message, LibraryResources.MSG_SMARTANALYSIS_ERROR, MessageBoxButtons.OK)
                Finally
                    If fsRaw IsNot Nothing Then fsRaw.Close()
                End Try
            End If
        End Sub
#End Region

#Region "SHOW SCREENS (e.g. choose location, driver options, settings, etc.)"
        ''' <summary>
        ''' On OK the location changes, listeners are told, and the card and VU readers are started
        ''' or stopped for the new location. Cancel changes nothing.
        ''' </summary>
        Public Function ChooseLocation(ByVal parentForm As Form) As Boolean
            Dim dlg As New ChooseLocationDialog
            If dlg.ShowDialog(parentForm) = DialogResult.OK Then
                EnsureServicesManager().CurrentLocationId = dlg.SelectedDepotId
                EnsureServicesManager().CurrentLocationName = dlg.SelectedDepotName

                'Fire the location changed event
                EnsureServicesManager().OnLocationChanged()

                StartVUReaders()
                StartCardReader()

                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Re-asks for the login through the application's controller instance, and shows settings
        ''' only if that login succeeds.
        ''' </summary>
        Public Sub ShowSettings()
            If UploadClientApp.Controller.ShowSplashLoginDialog(Me.downloadForm) Then
                GetSettingsForm().ShowDialog()
            End If
        End Sub

        ''' <summary>
        ''' Invoke runs the block on the form's thread, so device event handlers can call this
        ''' whatever thread raises them. It only acts for an authenticated session.
        ''' </summary>
        Public Sub RefreshMainForm()
            UploadClientApp.WriteTrace("Downloader.ShowMainForm()")
            If EnsureServicesManager().IsAuthenticated Then
                'Bring the Downloader to the front including un minimizing it
                Me.downloadForm.Invoke(New MethodInvoker(Sub()
                                                        Me.downloadForm.TopLevel = True
                                                        ' Restoring the previous window state brings a
                                                        ' minimised window back up.
                                                        Me.downloadForm.WindowState = Me.downloadForm.PreviousWindowState
                                                        Me.downloadForm.Show()
                                                        GetMainForm().BringToFront()
                                                    End Sub))
                UploadClientApp.WriteTrace(StringTable.CachedString462())
            End If
        End Sub

        ''' <summary>
        ''' With uploads still queued, the prompt adds the queue count and only No keeps the client
        ''' open. With an empty queue, only Yes closes it.
        ''' </summary>
        Public Function ConfirmClose(ByVal parentForm As Form) As Boolean
            Dim result As Boolean
            If GetQueueLength() > 0 Then
                If MessageBox.Show(parentForm, LibraryResources.PROMPT_CLOSE_DOWNLOADER & StringTable.CachedString278() & String.Format(LibraryResources.PROMPT_CLOSE_DOWNLOADER_QUEUE, GetQueueLength().ToString()), UploadClientApp.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    result = False
                Else
                    result = True
                End If
            ElseIf MessageBox.Show(parentForm, LibraryResources.PROMPT_CLOSE_DOWNLOADER, UploadClientApp.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                result = True
            Else
                result = False
            End If
            Return result
        End Function

        ''' <summary>
        ''' Stores the entered credentials in webProxyCredentials, where AuthenticateUser picks them
        ''' up for the manager. Cancelling returns False and leaves the earlier credentials.
        ''' </summary>
        Public Function PromptNetworkCredentials() As Boolean
            Dim result As Boolean = False
            Dim credentialsForm As New GetNetworkCredentialsForm(Me.webProxyCredentialsNeedDomain)
            If credentialsForm.ShowDialog() = DialogResult.OK Then
                Try
                    Me.webProxyCredentials = credentialsForm.NewCredentials
                    result = True
                Catch ex As Exception
                    result = False
                    EnsureServicesManager().LogException(ex, String.Empty, StringTable.CachedString430())
                    MessageBox.Show(GetMainForm(), StringTable.CachedString463(), UploadClientApp.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
            Return result
        End Function

        Public Sub CheckRemovableDevices()
            Me.mVUReader.CheckRemovableDevices()
        End Sub

        ''' <summary>
        ''' Files are only moved when digiVu is in use and no Valnenix device is present; otherwise
        ''' nothing happens. Exceptions thrown inside the task end up in the task, not in this
        ''' Catch.
        ''' </summary>
        Public Sub MoveFilesInBackground(ByVal sourcePath As String)
            Try
                Dim token As CancellationToken = Me.cancellationTokenSource.Token
                ' The move runs on a pool task, and the token only prevents it from starting if
                ' cancellation came first.
                If Me.useDigiVu AndAlso Me.mValnenixVUReader.CurrentDevice Is Nothing Then
                    Task.Factory.StartNew(Sub() Me.mVUReader.MoveFiles(StringTable.CachedString451(), sourcePath), token)
                End If
            Catch ex As Exception
                Dim errMessage As String = String.Format(LibraryResources.ERRMSG_MOVE_FILES_EXCEPTION, StringTable.CachedString278(), ex.ToString(), StringTable.CachedString278())
                MessageBox.Show(GetMainForm(), errMessage, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
#End Region

#Region "OPEN NON-DOWNLOADER TACHO FILE"
        ''' <summary>
        ''' Lets the user pick one tacho file and confirm the current location. The file is read
        ''' once to detect its type and then re-read with the matching reader. Driver cards go
        ''' through the card flow; VU files are added and queued. The returned file is whatever was
        ''' last read, even when a later step failed.
        ''' </summary>
        Friend Function OpenDriverCard() As MasterFile
            Dim openedFile As MasterFile = Nothing
            Dim dlg As New OpenFileDialog()
            dlg.Title = LibraryResources.TITLE_OPEN_DRIVER_CARD_DIALOG
            dlg.Filter = LibraryResources.PROMPT_DRIVER_CARD_FILES & StringTable.CachedString464() & LibraryResources.PROMPT_ALL_FILES & StringTable.CachedString465()
            dlg.DefaultExt = StringTable.CachedString466()
            If dlg.ShowDialog(GetMainForm()) = DialogResult.OK Then
                If MessageBox.Show(Me.downloadForm, String.Format(LibraryResources.PROMPT_FILE_OPEN_WARNING, Path.GetFileName(dlg.FileName), StringTable.CachedString278(), EnsureServicesManager().CurrentLocationName, StringTable.CachedString278()), UploadClientApp.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return Nothing
                End If

                ' The earlier session's downloads and new-driver results are cleared before
                ' anything is read, so a failed read leaves both empty.
                GetDownloads().Clear()
                ResetGetIsNewDriverCardResult()
                Me.downloadForm.UpdateCardReadProgress(New FileReadProgressEventArgs(DirectCast(Nothing, String), FileReadState.ReadInProgress, 0))
                Dim sourceInfo As New DigitalTachoFileReaderSourceDeviceInfo()
                sourceInfo.FileName = dlg.FileName
                Dim fileReader As New DigitalTachoFileReader(sourceInfo)
                Try
                    openedFile = CType(fileReader.Read(), MasterFile)
                    ' The type comes from the file contents, not from its extension.
                    sourceInfo.TachoFileType = DigitalFile.GetSmartcardOrVUFileTypeFromContents(openedFile.Contents)
                    Select Case sourceInfo.TachoFileType
                        Case TachoFileType.VehicleUnit
                            Dim vuFileReader As New VehicleUnitFileReader(sourceInfo)
                            Try
                                openedFile = CType(vuFileReader.Read(), VUDownloadMasterFile)
                            Finally
                                vuFileReader.Dispose()
                            End Try
                        Case TachoFileType.Smartcard
                            Dim cardFileReader As New DigitalTachoCardFileReader(sourceInfo)
                            Try
                                openedFile = CType(cardFileReader.Read(), SmartcardMasterFile)
                            Finally
                                cardFileReader.Dispose()
                            End Try
                        Case TachoFileType.OPTACSmartcard
                            ' The OPTAC variants drop the first two bytes: a 1002-byte content
                            ' becomes 1000 bytes.
                            openedFile.Contents = Valvatec.Core.Shared.Utilities.ArrayCopyTo(openedFile.Contents, 2, openedFile.Contents.Length - 2)
                            Dim cardFileReader As New DigitalTachoCardFileReader(sourceInfo)
                            Try
                                openedFile = CType(cardFileReader.Read(), SmartcardMasterFile)
                            Finally
                                cardFileReader.Dispose()
                            End Try
                        Case TachoFileType.OPTACVehicleUnit
                            openedFile.Contents = Valvatec.Core.Shared.Utilities.ArrayCopyTo(openedFile.Contents, 2, openedFile.Contents.Length - 2)
                            Dim vuFileReader As New VehicleUnitFileReader(sourceInfo)
                            Try
                                openedFile = CType(vuFileReader.Read(), VUDownloadMasterFile)
                            Finally
                                vuFileReader.Dispose()
                            End Try
                        Case Else
                            ' Thrown inside the Try, so an unrecognised file ends in the error
                            ' message below.
                            Throw New UnknownDigitalFileTypeException()
                    End Select

                    If TypeOf openedFile Is SmartcardMasterFile Then
                        If openedFile.TachoFileType = TachoFileType.DriverCard Then
                            Me.downloadForm.OnCardInserted()
                            ' Placing the file on the smartcard reader is what lets
                            ' MoveTachographCardToCorrectFlow and QueueSmartcardUpload find it.
                            Me.mSmartcardReader.MasterFile = CType(openedFile, DedicatedFile)
                            Dim tachographFile As DriverTachographFile = CType(openedFile.Files(TachographApplicationFile.FileIDString), DriverTachographFile)
                            Dim idFile As ElementaryFile = CType(tachographFile.Files(IdentificationFile.FileIDString), ElementaryFile)
                            ' Falls back to the second-generation identification file when the
                            ' first-generation one is absent.
                            If idFile Is Nothing Then
                                idFile = CType(tachographFile.Files(G2_IdentificationFile.FileIDString), ElementaryFile)
                            End If
                            Me.downloadForm.UpdateCardReadProgress(New FileReadProgressEventArgs(idFile, FileReadState.ReadFinish))
                            Me.downloadForm.UpdateCardReadProgress(New FileReadProgressEventArgs(CType(CType(openedFile, DriverCardMasterFile).GetDriverActivityDataFile(), ElementaryFile), FileReadState.ReadFinish))
                            ' True skips writing the download date, and the file name becomes the
                            ' download's original file name.
                            MoveTachographCardToCorrectFlow(True, Path.GetFileName(sourceInfo.FileName))
                        Else
                            MessageBox.Show(Me.downloadForm, String.Format(LibraryResources.ERRMSG_INVALID_CARD_TYPE_ERROR, dlg.FileName), UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        Me.downloadForm.OnDeviceInserted()
                        Me.mVUReader.MasterFile = CType(openedFile, DedicatedFile)
                        Me.downloadForm.UpdateVUReadProgress(New FileReadProgressEventArgs(DirectCast(Nothing, ElementaryFile), FileReadState.ReadFinish))
                        ' In demo mode the VU file is shown but not added, so QueueVUDownloads
                        ' finds nothing to queue.
                        If Not EnsureServicesManager().IsDemo Then
                            AddDownload(openedFile, Path.GetFileName(sourceInfo.FileName), False)
                        End If
                        Me.downloadForm.OnDeviceReadComplete(New DeviceReadCompleteEventArgs(1))
                        Me.downloadForm.OnDeviceRemoved()
                        QueueVUDownloads()
                    End If
                Catch ex As Exception
                    ' With detailed errors on, the raw message and any inner message are shown.
                    ' Otherwise a generic read error naming the file is shown.
                    If GetShowDetailedErrors() Then
                        MessageBox.Show(Me.downloadForm, ex.Message, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        If ex.InnerException IsNot Nothing Then
                            MessageBox.Show(Me.downloadForm, ex.InnerException.Message, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        MessageBox.Show(Me.downloadForm, String.Format(LibraryResources.ERRMSG_CARD_READ_ERROR, dlg.FileName), UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Finally
                    Me.downloadForm.OnFileReadComplete()
                    fileReader.Dispose()
                End Try
            End If
            dlg.Dispose()
            Return openedFile
        End Function

        ''' <summary>
        ''' Multi-file variant. Every file, driver cards included, goes onto the VU reader and is
        ''' added as a download without the card flow. Failures are reported one file at a time and
        ''' do not stop the loop. Everything added is queued at the end.
        ''' </summary>
        Friend Sub OpenDriverCards()
            Dim openedFile As MasterFile = Nothing
            Dim dlg As New OpenFileDialog()
            Dim currentFileName As String
            Dim filesRead As New ArrayList()
            dlg.Title = LibraryResources.TITLE_OPEN_DRIVER_CARD_DIALOG
            dlg.Filter = LibraryResources.PROMPT_DRIVER_CARD_FILES & StringTable.CachedString464() & LibraryResources.PROMPT_ALL_FILES & StringTable.CachedString465()
            dlg.DefaultExt = StringTable.CachedString466()
            dlg.Multiselect = True
            ' AndAlso means the confirmation appears only after the file dialog returns OK.
            If dlg.ShowDialog(Me.downloadForm) = DialogResult.OK AndAlso MessageBox.Show(Me.downloadForm, String.Format(LibraryResources.PROMPT_MULTI_FILE_OPEN_WARNING, dlg.FileNames.Length, StringTable.CachedString278(), EnsureServicesManager().CurrentLocationName, StringTable.CachedString278()), UploadClientApp.MessageCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then
                GetDownloads().Clear()
                Me.downloadForm.OnDeviceInserted()
                Me.downloadForm.UpdateVUReadProgress(New FileReadProgressEventArgs(DirectCast(Nothing, String), FileReadState.ReadInProgress, 0))
                Me.downloadForm.Refresh()
                ' Reset to Nothing in Finally, so a reader that failed to construct for one file
                ' is not disposed again for the next.
                Dim fileReader As DigitalTachoFileReader = Nothing
                Dim sourceInfo As DigitalTachoFileReaderSourceDeviceInfo
                Dim progress As Integer = 0
                For Each fileName As String In dlg.FileNames
                    currentFileName = fileName
                    sourceInfo = New DigitalTachoFileReaderSourceDeviceInfo()
                    sourceInfo.FileName = fileName
                    Try
                        fileReader = New DigitalTachoFileReader(sourceInfo)
                        openedFile = CType(fileReader.Read(), MasterFile)
                        sourceInfo.TachoFileType = DigitalFile.GetSmartcardOrVUFileTypeFromContents(openedFile.Contents)
                        Select Case sourceInfo.TachoFileType
                            Case TachoFileType.VehicleUnit
                                Dim vuFileReader As New VehicleUnitFileReader(sourceInfo)
                                Try
                                    openedFile = CType(vuFileReader.Read(), VUDownloadMasterFile)
                                Finally
                                    vuFileReader.Dispose()
                                End Try
                            Case TachoFileType.Smartcard
                                Dim cardFileReader As New DigitalTachoCardFileReader(sourceInfo)
                                Try
                                    openedFile = CType(cardFileReader.Read(), SmartcardMasterFile)
                                Finally
                                    cardFileReader.Dispose()
                                End Try
                            Case TachoFileType.OPTACSmartcard
                                openedFile.Contents = Valvatec.Core.Shared.Utilities.ArrayCopyTo(openedFile.Contents, 2, openedFile.Contents.Length - 2)
                                Dim cardFileReader As New DigitalTachoCardFileReader(sourceInfo)
                                Try
                                    openedFile = CType(cardFileReader.Read(), SmartcardMasterFile)
                                Finally
                                    cardFileReader.Dispose()
                                End Try
                            Case TachoFileType.OPTACVehicleUnit
                                openedFile.Contents = Valvatec.Core.Shared.Utilities.ArrayCopyTo(openedFile.Contents, 2, openedFile.Contents.Length - 2)
                                Dim vuFileReader As New VehicleUnitFileReader(sourceInfo)
                                Try
                                    openedFile = CType(vuFileReader.Read(), VUDownloadMasterFile)
                                Finally
                                    vuFileReader.Dispose()
                                End Try
                            Case Else
                                Throw New UnknownDigitalFileTypeException()
                        End Select

                        If TypeOf openedFile Is SmartcardMasterFile Then
                            If openedFile.TachoFileType = TachoFileType.DriverCard Then
                                Me.downloadForm.UpdateVUReadProgress(New FileReadProgressEventArgs(DirectCast(Nothing, String), FileReadState.ReadInProgress, progress))
                                Me.mVUReader.MasterFile = CType(openedFile, DedicatedFile)
                                If Not EnsureServicesManager().IsDemo Then
                                    AddDownload(openedFile, Path.GetFileName(sourceInfo.FileName), False)
                                End If
                                ' Each successful file adds CInt(100 / count). With 3 files that
                                ' gives 33 each, ending at 99. With 8 files CInt rounds 12.5 to
                                ' 12, ending at 96. With 200 files CInt rounds 0.5 to 0, so the
                                ' bar stays at 0.
                                progress += CInt(100 / dlg.FileNames.Length)
                                If progress > 100 Then
                                    progress = 100
                                End If
                                Me.downloadForm.UpdateVUReadProgress(New FileReadProgressEventArgs(DirectCast(Nothing, String), FileReadState.ReadInProgress, progress))
                            Else
                                MessageBox.Show(Me.downloadForm, String.Format(LibraryResources.ERRMSG_INVALID_CARD_TYPE_ERROR, fileName), UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        Else
                            Me.downloadForm.UpdateVUReadProgress(New FileReadProgressEventArgs(DirectCast(Nothing, String), FileReadState.ReadInProgress, progress))
                            Me.mVUReader.MasterFile = CType(openedFile, DedicatedFile)
                            If Not EnsureServicesManager().IsDemo Then
                                AddDownload(openedFile, Path.GetFileName(sourceInfo.FileName), False)
                            End If
                            progress += CInt(100 / dlg.FileNames.Length)
                            If progress > 100 Then
                                progress = 100
                            End If
                            Me.downloadForm.UpdateVUReadProgress(New FileReadProgressEventArgs(DirectCast(Nothing, String), FileReadState.ReadInProgress, progress))
                        End If
                        ' Only files that read without an exception are recorded. Their count is
                        ' reported as the read result.
                        filesRead.Add(fileName)
                    Catch ex As Exception
                        If GetShowDetailedErrors() Then
                            MessageBox.Show(Me.downloadForm, ex.Message, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            If ex.InnerException IsNot Nothing Then
                                MessageBox.Show(Me.downloadForm, ex.InnerException.Message, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        Else
                            MessageBox.Show(Me.downloadForm, String.Format(LibraryResources.ERRMSG_CARD_READ_ERROR, currentFileName), UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        Me.downloadForm.Refresh()
                    Finally
                        If fileReader IsNot Nothing Then
                            fileReader.Dispose()
                            fileReader = Nothing
                        End If
                    End Try
                Next
                Me.downloadForm.OnDeviceReadComplete(New DeviceReadCompleteEventArgs(filesRead.Count))
                If filesRead.Count > 0 Then
                    ' The drive root of the first file, for example "E:\" for "E:\cards\a.ddd",
                    ' becomes the reader's logical drive.
                    Me.mVUReader.LogicalDriveLetter = Path.GetPathRoot(CStr(filesRead(0)))
                    Me.mVUReader.AllFilesReadPaths = filesRead
                End If
                QueueVUDownloads()
                dlg.Dispose()
            End If
        End Sub
#End Region

#Region "WAIT FOR CONNECTION"
        ''' <summary>
        ''' Returns OK at once when online. Otherwise it repeats Retry/Cancel until the connection
        ''' returns or Cancel is chosen. If still offline, it asks Yes/No/Cancel and returns that
        ''' answer. A reconnect during retries also returns OK.
        ''' </summary>
        Public Function ShowOfflineDialog() As DialogResult
            Dim result As DialogResult = DialogResult.Retry

            Do While Not EnsureServicesManager().OnlineStatusIsConnected AndAlso result = DialogResult.Retry
                result = MessageBox.Show(String.Format(LibraryResources.MSG_DOWNLOADER_OFFLINE, StringTable.CachedString278(), StringTable.CachedString278(), StringTable.CachedString278()), UploadClientApp.MessageCaption, MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Loop
            result = DialogResult.OK
            If Not EnsureServicesManager().OnlineStatusIsConnected Then
                result = MessageBox.Show(String.Format(LibraryResources.MSG_DOWNLOADER_OFFLINE_NEXT_STEP, StringTable.CachedString278(), StringTable.CachedString278(), StringTable.CachedString278()), UploadClientApp.MessageCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            End If

            Return result
        End Function
#End Region

#Region "NEW DRIVER AND SYSTEM MESSAGES"
        ''' <summary>
        ''' Asks the server only when neither mandatory selection nor agency mode is on, because
        ''' those modes always show the shift dialog. The flag is raised after the request is
        ''' issued; if the call throws, it stays False and the card flow does not wait.
        ''' </summary>
        Friend Sub CheckNewDriver(ByVal ownerIdentifier As String, ByVal driverNationality As Integer)
            Try
                If Not GetMandatorySelectShifts() And Not GetAgencyDriverMode() Then
                    Me.asyncIsNewDriverChecking = False
                    EnsureServicesManager().GetIsNewDriverAsync(EnsureServicesManager().CurrentLocationId, ownerIdentifier, driverNationality)
                    Me.asyncIsNewDriverChecking = True
                End If
            Catch ex As Exception
                EnsureServicesManager().LogException(ex, StringTable.CachedString467(), StringTable.CachedString430())
            End Try
        End Sub

        Public Sub RefreshMessages()
            downloadForm.RefreshMessages()
        End Sub

        ''' <summary>
        ''' Replaces the stored messages with the server's list for this user and client version,
        ''' redraws them, and empties the dead-letter ids.
        ''' </summary>
        Public Sub LoadMessages()
            SetMessages(EnsureServicesManager().GetMessages(EnsureServicesManager().LoggedOnUserId, Assembly.GetExecutingAssembly().GetName().Version.ToString()).Messages.ToList())
            'refresh the messages
            RefreshMessages()
            GetDeadLetterRequestIds().Clear()
        End Sub
#End Region

#Region "SETTINGS AND OPTIONS"
        Public Function GetMainForm() As Form
            Return Me.downloadForm
        End Function

        ''' <summary>
        ''' Lazily creates the single settings form with this controller.
        ''' </summary>
        Public Function GetSettingsForm() As SettingsForm
            If Me.settingsDialog Is Nothing Then
                Me.settingsDialog = New SettingsForm(Me)
            End If
            Return Me.settingsDialog
        End Function

        Public Function GetShowConnectionMessages() As Boolean
            Return Me.allowShowConnectionMessages
        End Function

        ''' <summary>
        ''' Before the GUI starts, every call assigns and raises the event so listeners get their
        ''' first value. Afterwards only a real change does. The other setters below follow the same
        ''' rule.
        ''' </summary>
        Public Sub SetShowConnectionMessages(ByVal value As Boolean)
            If Not guiStarted OrElse Me.allowShowConnectionMessages <> value Then
                Me.allowShowConnectionMessages = value
                SendShowConnectionMessagesChangedEvent()
            End If
        End Sub

        Public Function GetAgencyDriverMode() As Boolean
            Return Me.agencyDriverMode
        End Function

        Public Sub SetAgencyDriverMode(ByVal value As Boolean)
            If Not guiStarted OrElse Me.agencyDriverMode <> value Then
                Me.agencyDriverMode = value
                SendAgencyDriverSettingsEvent()
            End If
        End Sub

        Public Function GetAllowSelectShifts() As Boolean
            Return Me.allowSelectShifts
        End Function

        Public Sub SetAllowSelectShifts(ByVal value As Boolean)
            If Not guiStarted OrElse Me.allowSelectShifts <> value Then
                Me.allowSelectShifts = value
                SendAllowSelectShiftSettingsEvent()
            End If
        End Sub

        Public Function GetOpenDigitalFiles() As Boolean
            Return Me.openDigitalFiles
        End Function

        Public Sub SetOpenDigitalFiles(ByVal value As Boolean)
            If Not guiStarted OrElse Me.openDigitalFiles <> value Then
                Me.openDigitalFiles = value
                SendOpenDigitalFileSettingsEvent()
            End If
        End Sub

        Public Function GetMandatorySelectShifts() As Boolean
            Return Me.mandatorySelectShifts
        End Function

        Public Sub SetMandatorySelectShifts(ByVal value As Boolean)
            If Not guiStarted OrElse value <> Me.mandatorySelectShifts Then
                Me.mandatorySelectShifts = value
                SendMandatorySelectShiftsEvent()
            End If
        End Sub

        Public Function GetSmartcardReaderDevice() As SmartcardReader
            Return Me.mSmartcardReader
        End Function

        Public Function GetVehicleUnitReaderDevice() As VehicleUnitReader
            Return Me.mVUReader
        End Function

        Public Function GetValnenixDevice() As ValnenixVehicleUnitReader
            Return Me.mValnenixVUReader
        End Function

        ''' <summary>
        ''' The first call creates the manager, which also connects its events through the
        ''' WithEvents field. It then checks the online status and publishes the queue length. Most
        ''' methods reach the manager only through here.
        ''' </summary>
        Public Function EnsureServicesManager() As UploadClientServicesManager
            If Me.mUploadClientServicesManager Is Nothing Then
                Me.mUploadClientServicesManager = UploadClientServicesManager.NewUploadClientServicesManager()
                Me.mUploadClientServicesManager.CheckOnlineStatus()
                RaiseEvent QueueLengthChanged(Me.mUploadClientServicesManager.RequestQueueLength)
            End If
            Return Me.mUploadClientServicesManager
        End Function

        Public Function IsDemoMode() As Boolean
            Return EnsureServicesManager().IsDemo
        End Function

        Public Function GetDriverCardDownloads() As Boolean
            Return Me.driverCardDownloadsEnabled
        End Function

        ''' <summary>
        ''' Besides storing the flag, starts or stops the card reader for the current location.
        ''' </summary>
        Public Sub SetDriverCardDownloads(ByVal value As Boolean)
            If Not guiStarted OrElse Me.driverCardDownloadsEnabled <> value Then
                Me.driverCardDownloadsEnabled = value
                StartCardReader()
            End If
        End Sub

        Public Function GetShowDetailedErrors() As Boolean
            Return Me.showDetailedErrors
        End Function

        ''' <summary>
        ''' Unlike the other setters, raises no event. OpenDriverCard and OpenDriverCards read it
        ''' when reporting errors.
        ''' </summary>
        Public Sub SetShowDetailedErrors(ByVal value As Boolean)
            Me.showDetailedErrors = value
        End Sub

        Public Function GetVuDownloads() As Boolean
            Return Me.vuDownloadsEnabled
        End Function

        ''' <summary>
        ''' Starts or stops both VU readers through StartVUReaders.
        ''' </summary>
        Public Sub SetVuDownloads(ByVal value As Boolean)
            If Not guiStarted OrElse Me.vuDownloadsEnabled <> value Then
                Me.vuDownloadsEnabled = value
                StartVUReaders()
            End If
        End Sub

        ''' <summary>
        ''' Does not create the manager, so it reports 0 before the first EnsureServicesManager
        ''' call.
        ''' </summary>
        Friend Function GetQueueLength() As Integer
            Dim length As Integer
            If Me.mUploadClientServicesManager IsNot Nothing Then
                length = Me.mUploadClientServicesManager.RequestQueueLength
            Else
                length = 0
            End If
            Return length
        End Function

        Friend Function GetUpdateDate() As DateTime
            Return Me.updateDate
        End Function

        Friend Sub SetUpdateDate(ByVal value As DateTime)
            Me.updateDate = value
        End Sub

        Public Function GetCheckForUpdates() As Boolean
            Return Me.checkForUpdates
        End Function

        Public Function GetFirmwareUrl() As String
            Return Me.firmwareUrl
        End Function

        ''' <summary>
        ''' Lazily creates the collection on first access. It is the same one that the insertion
        ''' handlers clear.
        ''' </summary>
        Public Function GetDownloads() As Downloads
            If Me.currentDownloads Is Nothing Then
                Me.currentDownloads = Downloads.NewDownloads()
            End If
            Return Me.currentDownloads
        End Function

        Public Function GetOfflineFlag() As Boolean
            Return Me.offlineFlag
        End Function

        Public Sub SetOfflineFlag(ByVal value As Boolean)
            Me.offlineFlag = value
        End Sub

        ''' <summary>
        ''' Exposes the per-card mandate decided by the card flow, not the mandatory-selection
        ''' setting.
        ''' </summary>
        Public Function GetMandateSelectShifts() As Boolean
            Return Me.mandateSelectShifts
        End Function

        Public Function GetMessages() As List(Of MessageInfo)
            Return Me.messages
        End Function

        Public Sub SetMessages(ByVal value As List(Of MessageInfo))
            Me.messages = value
        End Sub

        Public Function GetDeadLetterRequestIds() As List(Of Long)
            Return Me.deadLetterRequestIds
        End Function

        Public Sub SetDeadLetterRequestIds(ByVal value As List(Of Long))
            Me.deadLetterRequestIds = value
        End Sub

        ''' <summary>
        ''' Ids of the messages whose file was exported. Nothing adds to it yet, so the message grid
        ''' shows every message as not exported.
        ''' </summary>
        Friend ReadOnly UserMessageIdExported As New List(Of Long)

        ''' <summary>
        ''' The acknowledged ids stay in memory until LoadMessages reloads the messages, whose status
        ''' then comes from the server, so there is nothing to write.
        ''' </summary>
        Friend Sub SaveAcknowloedgedMessages()
        End Sub

        ''' <summary>
        ''' No setting marks an internal installation, so the location dialog lists the operator's
        ''' depots.
        ''' </summary>
        Friend Function isInternalLanvirel() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' In milliseconds, as converted in LoadSettings.
        ''' </summary>
        Public Function GetMessageCheckInterval() As Integer
            Return Me.messageCheckInterval
        End Function

        Public Function GetUseDigiVu() As Boolean
            Return Me.useDigiVu
        End Function

        Public Function GetShowSplashOnStartup() As Boolean
            Return Me.showSplashOnStartup
        End Function

        Public Sub SetShowSplashOnStartup(ByVal value As Boolean)
            Me.showSplashOnStartup = value
        End Sub
#End Region

#Region "EVENT HANDLERS"
#Region "Upload Client Services Manager Events"

        ''' <summary>
        ''' The manager's own location events reach the UI through the controller's LocationChanged.
        ''' </summary>
        Private Sub mUploadClientServicesManager_LocationChanged(ByVal sender As Object, ByVal e As LocationChangedEventArgs) Handles mUploadClientServicesManager.LocationChanged
            RaiseEvent LocationChanged(e)
        End Sub

        Private Sub mUploadClientServicesManager_OnlineStatusChanged(ByVal sender As Object, ByVal e As OnlineStatusChangedEventArgs) Handles mUploadClientServicesManager.OnlineStatusChanged
            RaiseEvent OnlineStatusChanged(e)
        End Sub

        'Download Queue Properties
        Private Sub mUploadClientServicesManager_UploadCompleted(ByVal sender As Object, ByVal e As UploadRequestEventArgs) Handles mUploadClientServicesManager.UploadCompleted
            RaiseEvent QueueLengthChanged(e.RequestQueueLength)
        End Sub

        Private Sub mUploadClientServicesManager_UploadDispatched(ByVal sender As Object, ByVal e As UploadRequestEventArgs) Handles mUploadClientServicesManager.UploadDispatched
            RaiseEvent QueueLengthChanged(e.RequestQueueLength)
        End Sub

        Private Sub mUploadClientServicesManager_UploadEnqueued(ByVal sender As Object, ByVal e As UploadRequestEventArgs) Handles mUploadClientServicesManager.UploadEnqueued
            RaiseEvent QueueLengthChanged(e.RequestQueueLength)
        End Sub

        ''' <summary>
        ''' A failed upload is only logged, with its request id and the result description.
        ''' </summary>
        Private Sub mUploadClientServicesManager_UploadFailed(ByVal sender As Object, ByVal e As UploadRequestEventArgs) Handles mUploadClientServicesManager.UploadFailed
            EnsureServicesManager().LogException(New ApplicationException(String.Format(StringTable.CachedString468(), e.RequestId.ToString, e.RequestResultDescription)), String.Empty, StringTable.CachedString430())
        End Sub

        ''' <summary>
        ''' Both account handlers show the message with the user name and then start the normal
        ''' exit, which a Closing handler can still cancel.
        ''' </summary>
        Private Sub cc_UserAccountLocked(ByVal sender As Object, ByVal e As EventArgs) Handles mUploadClientServicesManager.UserAccountLocked
            MessageBox.Show(downloadForm, String.Format(LibraryResources.MSG_USER_ACCOUNT_LOCKED, EnsureServicesManager().Username, StringTable.CachedString278(), StringTable.CachedString278()), UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ExitApplication()
        End Sub

        Private Sub cc_UserNotAuthenticated(ByVal sender As Object, ByVal e As EventArgs) Handles mUploadClientServicesManager.UserNotAuthenticated
            MessageBox.Show(downloadForm, String.Format(LibraryResources.MSG_USER_ACCOUNT_NOT_AUTHENTICATED, EnsureServicesManager().Username, StringTable.CachedString278(), StringTable.CachedString278()), UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ExitApplication()
        End Sub

        ''' <summary>
        ''' Stores the answer, forces shift selection for a new driver, marks the current download,
        ''' and clears the flag last, which ends the polling loops in the card flow.
        ''' </summary>
        Private Sub UploadClientServicesManager_GetIsNewDriverAsyncCompleted(ByVal sender As Object, ByVal e As GetIsNewDriverResult) Handles mUploadClientServicesManager.GetIsNewDriverAsyncCompleted
            Me.isNewDriver = e.IsNewDriver
            Me.mandateSelectShifts = e.IsNewDriver
            If Me.driverCardDownloadInfo IsNot Nothing Then
                Me.driverCardDownloadInfo.IsNewDriver = e.IsNewDriver
            End If
            Me.asyncIsNewDriverChecking = False
        End Sub
#End Region

#Region "Smartcard Reader Events"

        Private Sub mSmartcardReader_FileReadProgress(ByVal sender As Object, ByVal e As FileReadProgressEventArgs) Handles mSmartcardReader.FileReadProgress
            downloadForm.UpdateCardReadProgress(e)
        End Sub

        Private Sub mSmartcardReader_DeviceRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles mSmartcardReader.DeviceRemoved
            RefreshMainForm()
            downloadForm.OnCardRemoved()
        End Sub

        ''' <summary>
        ''' Clears the previous card's downloads and new-driver results before the read begins, so
        ''' the card flow works only with this card.
        ''' </summary>
        Private Sub mSmartcardReader_DeviceInserted(ByVal sender As Object, ByVal e As EventArgs) Handles mSmartcardReader.DeviceInserted
            'Clear the downloads database
            GetDownloads().Clear()

            ' Reset the GetIsNewDriver information
            ResetGetIsNewDriverCardResult()

            RefreshMainForm()
            downloadForm.OnCardInserted()
        End Sub

        ''' <summary>
        ''' The lower-cased exception message is matched against three marker strings, in order, to
        ''' pick a specific prompt. An unmatched error is dropped without refreshing while the form
        ''' is closing, and otherwise shown as a generic read error.
        ''' </summary>
        Private Sub mSmartcardReader_DeviceException(ByVal sender As Object, ByVal e As SourceDeviceExceptionEventArgs) Handles mSmartcardReader.DeviceException
            If e IsNot Nothing AndAlso e.SmartcardException IsNot Nothing AndAlso e.SmartcardException.Message IsNot Nothing Then
                If e.SmartcardException.Message.ToLower.IndexOf(StringTable.CachedString469()) >= 0 Then
                    downloadForm.OnSmartcardReadException(LibraryResources.PROMPT_SMARTCARD_NOT_FOUND)
                ElseIf e.SmartcardException.Message.ToLower.IndexOf(StringTable.CachedString470()) >= 0 Then
                    downloadForm.OnSmartcardReadException(LibraryResources.PROMPT_SMARTCARD_NOT_RECOGNISED)
                ElseIf e.SmartcardException.Message.ToLower.IndexOf(StringTable.CachedString471()) >= 0 Then
                    downloadForm.OnSmartcardReadException(LibraryResources.PROMPT_CARD_REMOVED_PREMATURELY)
                Else
                    If downloadForm.IsClosing Then
                        Exit Sub
                    End If
                    downloadForm.OnSmartcardReadException(LibraryResources.PROMPT_SMARTCARD_READ_ERROR)
                End If
            Else
                downloadForm.OnSmartcardReadException(LibraryResources.PROMPT_SMARTCARD_READ_ERROR)
            End If

            RefreshMainForm()
        End Sub

        ''' <summary>
        ''' A live read passes False, so the card flow writes the download date back to the card.
        ''' </summary>
        Private Sub mSmartcardReader_DeviceReadComplete(ByVal sender As Object, ByVal e As DeviceReadCompleteEventArgs) Handles mSmartcardReader.DeviceReadComplete
            Me.MoveTachographCardToCorrectFlow(False, StringTable.CachedString79())
        End Sub

#End Region

#Region "VU Reader Events"

        Private Sub VUReader_DeviceException(ByVal sender As Object, ByVal e As SourceDeviceExceptionEventArgs) Handles mVUReader.DeviceException
            RefreshMainForm()
            downloadForm.OnDeviceException(e)
        End Sub

        ''' <summary>
        ''' Valnenix insertion is also handled by device_DeviceInserted, so the downloads are
        ''' cleared twice.
        ''' </summary>
        Private Sub VUReader_DeviceInserted(ByVal sender As Object, ByVal e As EventArgs) Handles mVUReader.DeviceInserted, mValnenixVUReader.DeviceInserted
            'Clear the downloads database
            GetDownloads().Clear()

            RefreshMainForm()
            downloadForm.OnDeviceInserted()
        End Sub

        ''' <summary>
        ''' Both VU readers add each completed file as a download. Unlike the file-open path, demo
        ''' mode is not checked here.
        ''' </summary>
        Private Sub VUReader_FileReadComplete(ByVal sender As Object, ByVal e As FileReadCompleteEventArgs) Handles mVUReader.FileReadComplete, mValnenixVUReader.FileReadComplete
            Me.AddDownload(e.File, e.OriginalFilename, False)
        End Sub

        ''' <summary>
        ''' Only the plain VU reader moves temporary files. The Valnenix completion handler queues
        ''' without moving.
        ''' </summary>
        Private Sub VUReader_DeviceReadComplete(ByVal sender As Object, ByVal e As DeviceReadCompleteEventArgs) Handles mVUReader.DeviceReadComplete
            ' In demo mode the temporary files stay where they are, but the reads are still queued
            ' below.
            If Not EnsureServicesManager().IsDemo Then
                'Move temp vu downloads into correct place if downloading for real
                Me.DownloadTempVUsToCorrectDirectory()
            End If

            RefreshMainForm()
            downloadForm.OnDeviceReadComplete(e)
            'queue vu reading for upload
            Me.QueueVUDownloads()
        End Sub

        Private Sub VUReader_DeviceRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles mVUReader.DeviceRemoved
            RefreshMainForm()
            downloadForm.OnDeviceRemoved()
        End Sub

        Private Sub VUReader_FileReadProgress(ByVal sender As Object, ByVal e As FileReadProgressEventArgs) Handles mVUReader.FileReadProgress, mValnenixVUReader.FileReadProgress
            downloadForm.UpdateVUReadProgress(e)
        End Sub

        Private Sub VUReader_DeviceLowFreeSpace(ByVal sender As Object, ByVal freespace As ULong) Handles mVUReader.DeviceLowFreeSpace, mValnenixVUReader.DeviceLowFreeSpace
            downloadForm.OnDeviceLowFreeSpace(freespace)
        End Sub

#End Region

#Region "VALNENIX VEHICLEUNIT READER EVENTS"

        ''' <summary>
        ''' Queues the Valnenix read without moving any temporary files.
        ''' </summary>
        Private Sub device_DeviceReadComplete(ByVal sender As Object, ByVal e As DeviceReadCompleteEventArgs) Handles mValnenixVUReader.DeviceReadComplete
            RefreshMainForm()
            downloadForm.OnDeviceReadComplete(e)
            Me.QueueVUDownloads()
        End Sub

        Private Sub device_DeviceInserted(ByVal sender As Object, ByVal e As EventArgs) Handles mValnenixVUReader.DeviceInserted
            GetDownloads().Clear()
        End Sub

        Private Sub device_DeviceRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles mValnenixVUReader.DeviceRemoved
            RefreshMainForm()
            downloadForm.OnDeviceRemoved()
        End Sub

#End Region
#End Region

#Region "Disposal"
        ''' <summary>
        ''' Disposes the three reader singletons, which are then unusable for the rest of the
        ''' process. A single Try covers all three, so an exception in one Dispose skips the readers
        ''' after it.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                If Me.mSmartcardReader IsNot Nothing Then
                    Me.mSmartcardReader.Dispose()
                End If
                If Me.mVUReader IsNot Nothing Then
                    Me.mVUReader.Dispose()
                End If
                If Me.mValnenixVUReader IsNot Nothing Then
                    Me.mValnenixVUReader.Dispose()
                End If
            Catch ex As Exception
                'suppress the exception
            End Try
        End Sub
#End Region

#Region "DELEGATES"
        Friend Delegate Sub LocationChangedHandler(p0 As LocationChangedEventArgs)
        Friend Delegate Sub AgencyDriverSettingsChanged(pAgencyDriverSettings As AgencyDriverSettingsEventArgs)
        Friend Delegate Sub AllowSelectShiftSettingsChanged(pAllowSelectShifts As Boolean)
        Friend Delegate Sub ShowConnectionMessagesChangedHandler(p0 As Boolean)
        Friend Delegate Sub OpenDigitalFilesChangedHandler(p0 As Boolean)
        ''' <summary>
        ''' ByRef on a CancelEventArgs reference lets handlers set Cancel, and ExitApplication reads
        ''' that value after raising Closing.
        ''' </summary>
        Friend Delegate Sub ClosingHandler(ByRef p0 As CancelEventArgs)
        Friend Delegate Sub QueueLengthChangedHandler(p0 As Integer)
        Friend Delegate Sub FlagChangedHandler(p0 As Boolean)
        Friend Delegate Sub OnlineStatusChangedHandler(p0 As OnlineStatusChangedEventArgs)
        Friend Delegate Sub MandatorySelectShiftsChangedHandler(p0 As Boolean)
#End Region

    End Class
End Namespace
