Imports System.IO
Imports System.Reflection
Imports System.Text
Imports TestData
Imports Valvatec.SmartanalysisD.UploadClient
Imports Valvatec.Smartanalysis.Dtco.BusinessObjects.ReadOnly
Imports Valvatec.TestData
Imports Xunit
Imports LibraryResources = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources
Imports ProgramSettings = Valvatec.SmartanalysisD.UploadClient.My.MySettings

''' <summary>
''' A driver card in the stand-in card reader (the card emulator on pcscd's virtual reader), read by
''' the program from its Sub Main, through the new-driver check, the pre-shift check and the shift
''' selection, to the upload the stand-in records.
''' </summary>
<Collection("StandIn")>
Public Class DriverCardJobTests
    ''' <summary>
    ''' Fixture shared by the "StandIn" collection. Each recorded upload becomes an upload-*.txt
    ''' file in its RecordsFolder, and the tests count and read those files.
    ''' </summary>
    Private ReadOnly StandIn As StandInFixture

    ''' <summary>
    ''' xUnit gives every test a new instance but the same fixture. The records folder therefore
    ''' already holds uploads from earlier tests, so each run compares against a snapshot of it.
    ''' </summary>
    Public Sub New(standIn As StandInFixture)
        Me.StandIn = standIn
    End Sub

    <Fact>
    Public Sub NewDriversCardIsReadDatedAndUploadedOnce()
        Dim card As New CardInReader()
        Dim messages As List(Of String) = Nothing
        Dim uploads As List(Of String) = RunWithCard(card, 10, Sub(dialog)
                                                                   ' The grid's current cell is cleared before the
                                                                   ' check values are written, so no cell is in edit
                                                                   ' mode while they are set as data.
                                                                   Dim grid As Janus.Windows.GridEX.GridEX = dialog._uiSelectShiftsControl.TachoRecordsGrid
                                                                   grid.CurrentCell = Nothing
                                                                   For row As Integer = 0 To grid.RowCount - 1
                                                                       grid.Rows(row).Cells("__RowCheck").Value = True
                                                                   Next
                                                                   ' Every row is ticked, then the download starts. The
                                                                   ' callback runs on each call for the dialog, and it
                                                                   ' re-ticks the same rows.
                                                                   dialog._uiDownloadNowButton.PerformClick()
                                                               End Sub, messages)
        ' The messages list is filled through RunWithCard's ByRef parameter. The first message is
        ' the new-driver notice, built from the builder's full name and this card's number.
        Assert.Equal(String.Format(LibraryResources.MSG_NEW_DRIVER, TachoFileBuilder.FirstNames & " " & TachoFileBuilder.Surname, card.Number), messages.First())
        ' Single fails the test when no upload, or more than one, carries this card's driver
        ' number.
        Dim upload As String = uploads.Single()
        Assert.Contains("Operation: QueueSmartcardUpload", upload)
        Assert.Contains("DepotId: 10", upload)
        ' Every shift is ticked, all of the depot's journey type: the whole card goes, with no shift list.
        Assert.Contains("TachoRecordInfos: 0", upload)
        ' The download date is written to the card, and the upload carries the date written.
        For Each image As Byte() In {File.ReadAllBytes(card.Path), File.ReadAllBytes(Path.ChangeExtension(card.UploadFile, ".ddd"))}
            ' The four bytes of the EF 050E payload are read big-endian as seconds since 1970. For
            ' example, bytes 00 00 01 00 give 256.
            Dim written As Byte() = DownloadDate(image)
            Dim seconds As Long = (CLng(written(0)) << 24) Or (CLng(written(1)) << 16) Or (CLng(written(2)) << 8) Or written(3)
            ' The window covers the last three minutes in UTC. A date written during this run
            ' passes, and one written earlier than that fails.
            Assert.InRange(seconds, CLng((DateTime.UtcNow.AddMinutes(-3) - New DateTime(1970, 1, 1)).TotalSeconds), CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds))
        Next
        ' RunWithCard sets HeadingAfterRemoval to the main window's heading once the card has been
        ' taken out and the read-success prompt is gone.
        Assert.Equal(LibraryResources.PROMPT_INSERT_SMARTCARD, card.HeadingAfterRemoval)
    End Sub

    <Fact>
    Public Sub RenewedCardWithoutActivityOfAKnownDriverIsUploaded()
        ' The image is built with no activity data.
        Dim card As New CardInReader(withActivity:=False)
        ' The service has this driver's uploads from the old card.
        File.WriteAllText(Path.Combine(StandIn.RecordsFolder, "upload-old-card.txt"), "Driver: " & TachoFileBuilder.IssuingMemberState & "/" & card.Number.Substring(0, TachoFileBuilder.DriverIdentification.Length) & vbLf)
        ' No dialog callback is passed, so this run must reach its upload without the driver-card
        ' dialog opening.
        Dim uploads As List(Of String) = RunWithCard(card, 10, Nothing, Nothing)
        Assert.Contains("Operation: QueueSmartcardUpload", uploads.Single())
    End Sub

    <Fact>
    Public Sub CardInTheReaderAtTheFirstStartIsUploadedForTheDepotThenChosen()
        Dim card As New CardInReader()
        ' The card is in the reader before the program starts, and no depot is saved yet.
        card.Insert()
        ' Depot 11 selects the second entry of the location box in RunWithCard. That choice is
        ' skipped until the card has been in the reader for 10 seconds.
        Dim uploads As List(Of String) = RunWithCard(card, 11, Sub(dialog)
                                                                   dialog._uiDownloadNowButton.PerformClick()
                                                               End Sub, Nothing)
        Assert.Contains("DepotId: 11", uploads.Single())
    End Sub

    <Fact>
    Public Sub PreShiftCheckShowsTheAnalysisAndTheShiftReportThenMandatedShiftSelection()
        ' RunWithCard ticks the main window's pre-shift check button from this flag before it
        ' inserts the card.
        Dim card As New CardInReader() With {.PreShiftCheck = True}
        Dim report As String = Nothing
        Dim pageShown As Integer = -1
        Dim remainingDailyDrive As String = Nothing
        Dim buttonText As String = Nothing
        ' The callback works in three phases keyed on report. While it is Nothing, it records the
        ' first page, the remaining drive time and the button text, then queues a Back click.
        ' While it is empty, the report viewer has not closed yet and nothing is done. Once it is
        ' filled, the download starts. BeginInvoke runs the Back click after this handler returns.
        Dim uploads As List(Of String) = RunWithCard(card, 10, Sub(dialog)
                                                                   If report Is Nothing Then
                                                                       pageShown = dialog._uiTabControl.SelectedIndex
                                                                       remainingDailyDrive = dialog._uiPreShiftCheckControl.RemainingDailyDriveTimeLabel.Text
                                                                       buttonText = dialog._uiDownloadNowButton.Text
                                                                       report = String.Empty
                                                                       dialog.BeginInvoke(New MethodInvoker(AddressOf dialog._uiBackButton.PerformClick))
                                                                   ElseIf report.Length > 0 Then
                                                                       dialog._uiDownloadNowButton.PerformClick()
                                                                   End If
                                                               End Sub, Nothing,
                                                               Sub(viewer)
                                                                   ' The viewer's first child control supplies the
                                                                   ' report text. Closing the viewer returns to the
                                                                   ' dialog, whose next call then sees a non-empty
                                                                   ' report.
                                                                   report = viewer.ReportViewer.Controls(0).Text
                                                                   viewer.Close()
                                                               End Sub)
        ' Page 0 is the page the dialog opens on, before Back leads to the report.
        Assert.Equal(0, pageShown)
        ' The card's last day has 1h45 of driving: 7h15 of the 9 hours are left.
        Assert.Contains("07h15", remainingDailyDrive)
        ' A new driver's shifts must be selected, so the first page leads to the selection.
        Assert.Equal(LibraryResources.LABEL_SELECT_SHIFTS, buttonText)
        ' The report names the card's second vehicle and repeats the remaining drive time shown on
        ' the first page.
        Assert.Contains(TachoFileBuilder.Vehicle2, report)
        Assert.Contains("07h15", report)
        ' The three shifts of a new driver are sent as a shift list.
        Assert.Contains("TachoRecordInfos: 3", uploads.Single())
    End Sub

    <Fact>
    Public Sub SelectedShiftsOnlyAreSentAfterTheUnknownVehicleWarning()
        Dim card As New CardInReader()
        Dim label As String = Nothing
        Dim journeyType As String = Nothing
        Dim messages As List(Of String) = Nothing
        ' Everything happens on the first call only, while label is still Nothing; later calls for
        ' the dialog do nothing.
        Dim uploads As List(Of String) = RunWithCard(card, 11, Sub(dialog)
                                                                   Dim grid As Janus.Windows.GridEX.GridEX = dialog._uiSelectShiftsControl.TachoRecordsGrid
                                                                   If label Is Nothing Then
                                                                       ' No cell is in edit while two shifts are ticked as data; the third is ticked with the
                                                                       ' mouse (left button down and up, as the window gets them), and the count follows at once.
                                                                       grid.CurrentCell = Nothing
                                                                       For row As Integer = 0 To grid.RowCount - 1
                                                                           grid.Rows(row).Cells("__RowCheck").Value = row < 2
                                                                       Next
                                                                       ' The message's lParam packs the centre of row 2's
                                                                       ' check cell, with Y in the high 16 bits and X in
                                                                       ' the low 16. For example, X=10, W=20, Y=40, H=16
                                                                       ' gives (48 << 16) Or 20. A wParam of 1 on the down
                                                                       ' message marks the left button as held.
                                                                       Dim bounds As Rectangle = grid.GetCellDisplayRectangle(grid.Columns("__RowCheck").Index, 2, False)
                                                                       For Each mouseMessage As Integer In {&H201, &H202}
                                                                           ' WndProc is not public, so reflection calls it on
                                                                           ' the grid. Each message is then handled at once, in
                                                                           ' order.
                                                                           GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {Message.Create(grid.Handle, mouseMessage, New IntPtr(If(mouseMessage = &H201, 1, 0)), New IntPtr(((bounds.Y + bounds.Height \ 2) << 16) Or (bounds.X + bounds.Width \ 2)))})
                                                                       Next
                                                                       ' The selected-shift count is the description of a
                                                                       ' header group that is not public, so it is read by
                                                                       ' reflection.
                                                                       label = CType(GetType(SelectShiftsControl).GetProperty("uiHeaderGroup3", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog._uiSelectShiftsControl), ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup).ValuesPrimary.Description
                                                                       ' The journey type column is found by the
                                                                       ' TachoRecord property name. Row 1 gets the second
                                                                       ' item of its list, and the bound record's
                                                                       ' JourneyType is read back to show the edit reached
                                                                       ' the data.
                                                                       Dim journeyColumn As DataGridViewComboBoxColumn = CType(grid.Columns(TachoRecord.GetJourneyTypeProperty.Name), DataGridViewComboBoxColumn)
                                                                       grid.Rows(1).Cells(journeyColumn.Index).Value = journeyColumn.Items(1)
                                                                       journeyType = CType(grid.GetRows()(1).DataRow, TachoRecord).JourneyType
                                                                       dialog._uiDownloadNowButton.PerformClick()
                                                                   End If
                                                               End Sub, messages)
        ' Two rows ticked as data plus one by mouse make 3.
        Assert.Equal(String.Format(LibraryResources.LBL_NUMBER_OF_SELECTED_SHIFTS, 3), label)
        Assert.Equal("1", journeyType)
        ' Depot 11 knows none of the card's vehicles.
        Assert.Contains(LibraryResources.MSG_WARNING_UNKOWN_VEHICLES_SELECTED, messages)
        Dim upload As String = uploads.Single()
        Assert.Contains("DepotId: 11", upload)
        Assert.Contains("TachoRecordInfos: 3", upload)
    End Sub

    <Fact>
    Public Sub CardWithoutTachographApplicationShowsAReadErrorAndUploadsNothing()
        Dim card As New CardInReader()
        ' Only the chip files stay on the card: its tachograph application cannot be read.
        Dim image As Byte() = File.ReadAllBytes(card.Path)
        ' Each record in the image has a five-byte header: bytes 0 and 1 identify it, and bytes 3
        ' and 4 hold a big-endian payload length. For example, 01 02 gives 258, so the next record
        ' starts 263 bytes later. Records with first byte 0 and second byte 2 or 5 are kept whole,
        ' header included.
        Dim chipFiles As New List(Of Byte)
        Dim position As Integer = 0
        Do While position + 5 <= image.Length
            Dim length As Integer = (image(position + 3) << 8) Or image(position + 4)
            If image(position) = 0 AndAlso (image(position + 1) = 2 OrElse image(position + 1) = 5) Then chipFiles.AddRange(image.Skip(position).Take(5 + length))
            position += 5 + length
        Loop
        File.WriteAllBytes(card.Path, chipFiles.ToArray())
        ' The number of upload records before the run, compared at the end to show nothing new was
        ' recorded.
        Dim before As Integer = Directory.GetFiles(StandIn.RecordsFolder, "upload-*.txt").Length
        Dim heading As String = Nothing
        Try
            ' ProgramRun.Run is used directly because this run ends on the read-error heading, not
            ' on an upload.
            ProgramRun.Run(Sub(window)
                               If TypeOf window Is frmSplashLogin Then
                                   Dim login As frmSplashLogin = DirectCast(window, frmSplashLogin)
                                   UseCardReaderOnly()
                                   login.UsernameBox.Text = "operator"
                                   login.PasswordBox.Text = "secret"
                                   login.LoginButton.PerformClick()
                               ElseIf TypeOf window Is ChooseLocationDialog Then
                                   ' No depot is chosen here; whatever the dialog shows by default
                                   ' is accepted.
                                   DirectCast(window, ChooseLocationDialog).OkButton.PerformClick()
                               ElseIf TypeOf window Is MessagesForm Then
                                   window.Close()
                               ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                   window.DialogResult = DialogResult.Yes
                               ElseIf TypeOf window Is DownloadForm Then
                                   ' The card is inserted on the first call for the main window,
                                   ' after login, so the read starts from an empty reader.
                                   If card.Emulator Is Nothing Then card.Insert()
                                   ' The main window is closed as soon as its heading shows one of
                                   ' the read errors, and that heading is kept for the assertion.
                                   If ReadErrors.Contains(DirectCast(window, DownloadForm)._uiCardDownloadHeaderGroup.ValuesPrimary.Heading) Then
                                       heading = DirectCast(window, DownloadForm)._uiCardDownloadHeaderGroup.ValuesPrimary.Heading
                                       window.Close()
                                   End If
                               End If
                           End Sub)
        Finally
            ' The emulator is stopped even if the run throws.
            card.Remove()
        End Try
        Assert.Equal(LibraryResources.PROMPT_SMARTCARD_READ_ERROR, heading)
        ' No upload record was added by this run.
        Assert.Equal(before, Directory.GetFiles(StandIn.RecordsFolder, "upload-*.txt").Length)
    End Sub

    ''' <summary>
    ''' Runs the program with the driver card: logs in at the depot, inserts the card once the main
    ''' window stands alone, hands the driver-card dialog to the test, answers message boxes (Yes/OK),
    ''' takes the card out once an upload is recorded and ends the program. Returns the uploads.
    ''' </summary>
    Private Function RunWithCard(card As CardInReader, depotId As Integer, onDialog As Action(Of DriverCardDownloadForm), ByRef messages As List(Of String), Optional onReport As Action(Of frmReportViewer) = Nothing) As List(Of String)
        ' Snapshot of the existing upload files. Only files added during this run can count as its
        ' uploads.
        Dim before As New HashSet(Of String)(Directory.GetFiles(StandIn.RecordsFolder, "upload-*.txt"))
        Dim uploads As New List(Of String)
        ' MaxValue means no upload has been seen yet.
        Dim uploadSeen As DateTime = DateTime.MaxValue
        Try
            ' The handler is called again and again for each window. On the main window, each call
            ' takes at most one branch, so the card's insert, retry, remove and close happen
            ' across successive calls.
            messages = ProgramRun.Run(Sub(window)
                                          If TypeOf window Is frmSplashLogin Then
                                              Dim login As frmSplashLogin = DirectCast(window, frmSplashLogin)
                                              UseCardReaderOnly()
                                              login.UsernameBox.Text = "operator"
                                              login.PasswordBox.Text = "secret"
                                              login.LoginButton.PerformClick()
                                          ElseIf TypeOf window Is ChooseLocationDialog Then
                                              ' A card already in the reader has the time of a user's choice to be read.
                                              If card.Emulator IsNot Nothing AndAlso DateTime.Now - card.InsertedAt < TimeSpan.FromSeconds(10) Then Return
                                              Dim dialog As ChooseLocationDialog = DirectCast(window, ChooseLocationDialog)
                                              ' Depot id 10 picks the first location entry; any
                                              ' other id picks the second.
                                              dialog.LocationComboBox.SelectedIndex = If(depotId = 10, 0, 1)
                                              dialog.OkButton.PerformClick()
                                          ElseIf TypeOf window Is MessagesForm Then
                                              window.Close()
                                          ElseIf TypeOf window Is DriverCardDownloadForm Then
                                              ' The test's callback is invoked each time the
                                              ' driver-card dialog comes up.
                                              onDialog(DirectCast(window, DriverCardDownloadForm))
                                          ElseIf TypeOf window Is frmReportViewer Then
                                              onReport(DirectCast(window, frmReportViewer))
                                          ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                              ' Any message box is answered Yes.
                                              window.DialogResult = DialogResult.Yes
                                          ElseIf TypeOf window Is DownloadForm AndAlso Application.OpenForms.Cast(Of Form).Count(Function(f) f.Visible) = 1 Then
                                              Dim main As DownloadForm = DirectCast(window, DownloadForm)
                                              Dim heading As String = main._uiCardDownloadHeaderGroup.ValuesPrimary.Heading
                                              ' The new upload files are recomputed on every call,
                                              ' in name order.
                                              uploads = (From f In Directory.GetFiles(StandIn.RecordsFolder, "upload-*.txt") Where Not before.Contains(f) Order By f).ToList()
                                              ' If no card is in yet, the pre-shift flag is set
                                              ' first so the first read already uses it. If a read
                                              ' error persists with no upload, the card is removed
                                              ' once 5 seconds have passed since InsertedAt.
                                              If card.Emulator Is Nothing Then
                                                  main._uiBtnPreShiftCheck.Checked = card.PreShiftCheck
                                                  card.Insert()
                                              ElseIf uploads.Count = 0 AndAlso ReadErrors.Contains(heading) AndAlso Not card.Emulator.HasExited AndAlso DateTime.Now - card.InsertedAt > TimeSpan.FromSeconds(5) Then
                                                  ' The virtual reader is shared with other programs on this machine: take the card out and read it again.
                                                  card.Remove()
                                              ElseIf uploads.Count = 0 AndAlso card.Emulator.HasExited AndAlso DateTime.Now - card.InsertedAt > TimeSpan.FromSeconds(8) Then
                                                  ' Re-inserted 8 seconds after the last insert once
                                                  ' the emulator has ended, whether it was removed
                                                  ' above or stopped by itself. Insert resets
                                                  ' InsertedAt, which restarts the 5 and 8 second
                                                  ' timers.
                                                  card.Insert()
                                              ElseIf uploads.Count > 0 AndAlso uploadSeen = DateTime.MaxValue Then
                                                  ' The first call that sees an upload stamps the
                                                  ' time. The card stays in until uploads have been
                                                  ' seen for over 3 seconds.
                                                  uploadSeen = DateTime.Now
                                              ElseIf uploads.Count > 0 AndAlso DateTime.Now - uploadSeen > TimeSpan.FromSeconds(3) AndAlso card.UploadFile Is Nothing Then
                                                  ' The first new upload file is kept, and its .ddd
                                                  ' companion is read by the first test. A non-null
                                                  ' UploadFile also stops this branch from running
                                                  ' again.
                                                  card.UploadFile = uploads(0)
                                                  card.Remove()
                                              ElseIf card.UploadFile IsNot Nothing AndAlso heading <> LibraryResources.PROMPT_READ_SUCCESS_REMOVE_SMARTCARD Then
                                                  ' After removal, the first heading other than the
                                                  ' read-success prompt is recorded, and closing the
                                                  ' main window ends the run.
                                                  card.HeadingAfterRemoval = heading
                                                  main.Close()
                                              End If
                                          End If
                                      End Sub)
        Finally
            ' Remove does nothing for an emulator that has already exited, so this repeat after an
            ' in-run removal is harmless.
            card.Remove()
        End Try
        ' Other programs on this machine may put their cards in the shared reader too: only this card's uploads count.
        Return uploads.Select(Function(f) File.ReadAllText(f)).Where(Function(text) text.Contains("Driver: " & TachoFileBuilder.IssuingMemberState & "/" & card.Number.Substring(0, TachoFileBuilder.DriverIdentification.Length) & vbLf)).ToList()
    End Function

    ''' <summary>
    ''' Before the login applies the settings: no vehicle-unit readers (other programs' removable-drive
    ''' stand-ins may be mounted here), and no depot yet, so the depot chooser asks for one.
    ''' </summary>
    Private Shared Sub UseCardReaderOnly()
        ' These settings are written before the login applies them.
        ProgramSettings.Default.doVUDownloads = False
        ProgramSettings.Default.selectedLocationId = -1
    End Sub

    ''' <summary>
    ''' Main-window headings that count as a failed read. RunWithCard retries the card on them, and
    ''' the read-error test stops on them.
    ''' </summary>
    Private Shared ReadOnly ReadErrors As String() = {LibraryResources.PROMPT_SMARTCARD_READ_ERROR, LibraryResources.PROMPT_SMARTCARD_NOT_RECOGNISED, LibraryResources.PROMPT_CARD_REMOVED_PREMATURELY, LibraryResources.PROMPT_SMARTCARD_NOT_FOUND}

    ''' <summary>The 4 bytes of the card's download date file (EF 050E) in a driver card image.</summary>
    Private Shared Function DownloadDate(image As Byte()) As Byte()
        ' Uses the same record walk as the read-error test. It matches id bytes 05 0E with byte 2
        ' equal to 0, and returns the payload after the five-byte header.
        Dim position As Integer = 0
        Do While position + 5 <= image.Length
            Dim length As Integer = (image(position + 3) << 8) Or image(position + 4)
            If image(position) = &H5 AndAlso image(position + 1) = &HE AndAlso image(position + 2) = 0 Then Return image.Skip(position + 5).Take(length).ToArray()
            position += 5 + length
        Loop
        ' Nothing when no record matches before the data runs out.
        Return Nothing
    End Function

    ''' <summary>
    ''' A generation 1 driver card of a driver the service has not seen (a number of its own), served
    ''' by the card emulator while it runs.
    ''' </summary>
    Private Class CardInReader
        ''' <summary>
        ''' A random file name in the temp folder gives each card its own image.
        ''' </summary>
        Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".ddd")
        Public ReadOnly Number As String
        Public Property PreShiftCheck As Boolean
        Public Property Emulator As Process
        Public Property UploadFile As String
        Public Property HeadingAfterRemoval As String
        Public Property InsertedAt As DateTime

        Public Sub New(Optional withActivity As Boolean = True)
            ' Twelve digits taken from the current tick count give each card built a driver number
            ' of its own.
            Dim driver As String = "DB" & DateTime.UtcNow.Ticks.ToString().Substring(6, 12)
            ' The card number keeps the builder's suffix after the driver identification, placed
            ' behind the new driver string.
            Number = driver & TachoFileBuilder.CardNumber.Substring(TachoFileBuilder.DriverIdentification.Length)
            Dim image As Byte() = TachoFileBuilder.DriverCard(False, withActivity)
            Dim from As Byte() = Encoding.ASCII.GetBytes(TachoFileBuilder.DriverIdentification)
            ' Every occurrence of the builder's driver identification, as ASCII bytes, is
            ' overwritten in place with the new driver string.
            For position As Integer = 0 To image.Length - from.Length
                If image.Skip(position).Take(from.Length).SequenceEqual(from) Then Encoding.ASCII.GetBytes(driver).CopyTo(image, position)
            Next
            File.WriteAllBytes(Path, image)
        End Sub

        Public Sub Insert()
            ' Stamped before the emulator starts. RunWithCard measures its retry and depot timers
            ' from this value.
            InsertedAt = DateTime.Now
            ' The emulator runs under mono with the image path as its argument, and both paths are
            ' quoted. The card counts as present while the process lives.
            Emulator = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CardEmulator.exe") & """ """ & Path & """") With {.UseShellExecute = False})
        End Sub

        Public Sub Remove()
            ' Removal kills the emulator and waits for it to end. Calling this when the emulator
            ' was never started or has already ended does nothing, so it can be called any number
            ' of times.
            If Emulator IsNot Nothing AndAlso Not Emulator.HasExited Then
                Emulator.Kill()
                Emulator.WaitForExit()
            End If
        End Sub
    End Class
End Class
