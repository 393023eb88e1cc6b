Imports TestData
Imports Valvatec.SmartanalysisD.UploadClient
Imports Xunit
Imports LibraryResources = Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources
Imports ProgramResources = Valvatec.SmartanalysisD.UploadClient.My.Resources.Resources
Imports ProgramSettings = Valvatec.SmartanalysisD.UploadClient.My.MySettings

''' <summary>The program's start through its Sub Main: login window, location, main window.</summary>
<Collection("StandIn")>
Public Class StartTests
    Private ReadOnly StandIn As StandInFixture

    Public Sub New(standIn As StandInFixture)
        Me.StandIn = standIn
    End Sub

    <Fact>
    Public Sub StartsToTheLoginWindow()
        Dim loginShown As Boolean = False
        ' Run calls this callback for each window it passes in; the callback drives the window,
        ' and the returned list is what the test checks for message texts.
        Dim messages As List(Of String) = ProgramRun.Run(Sub(window)
                                                              If TypeOf window Is frmSplashLogin Then
                                                                  loginShown = True
                                                                  ' Closing the login window without logging in ends
                                                                  ' the run before any location or main window.
                                                                  window.Close()
                                                              ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                                                  ' Any message box is answered Yes, which lets a
                                                                  ' close prompt end the run instead of keeping it
                                                                  ' open.
                                                                  window.DialogResult = DialogResult.Yes
                                                              End If
                                                          End Sub)
        Assert.True(loginShown)
        ' Closing at login produces no message at all, not even the close prompt.
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub LoginReachesTheMainWindowWithTheChosenLocation()
        Dim depots As New List(Of String)
        Dim location As String = Nothing
        Dim status As String = Nothing
        ProgramRun.Run(Sub(window)
                           If TypeOf window Is frmSplashLogin Then
                               LogIn(window, "operator", "secret")
                           ElseIf TypeOf window Is ChooseLocationDialog Then
                               Dim combo As ComboBox = DirectCast(window, ChooseLocationDialog).LocationComboBox
                               depots.AddRange(From item In combo.Items Select combo.GetItemText(item))
                               DirectCast(window, ChooseLocationDialog).OkButton.PerformClick()
                           ElseIf TypeOf window Is MessagesForm Then
                               ' Server messages are dismissed so that the main window can come
                               ' up.
                               window.Close()
                           ElseIf TypeOf window Is DownloadForm AndAlso depots.Count > 0 Then
                               location = DirectCast(window, DownloadForm).uiLblLocationName.Text
                               status = DirectCast(window, DownloadForm).uiStbStatus.Panels(0).Text
                               window.Close()
                           ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                               window.DialogResult = DialogResult.Yes
                           End If
                       End Sub)
        Assert.Equal({"North depot", "South depot"}, depots)
        Assert.Equal("North depot", location)
        Assert.Equal(LibraryResources.WORD_ONLINE, status)
        ' OK with the first entry saves its id, 10, which the upload records also carry as
        ' DepotId.
        Assert.Equal(10, ProgramSettings.Default.selectedLocationId)
    End Sub

    <Theory>
    <InlineData("operator", "wrong")>
    <InlineData("locked", "secret")>
    Public Sub FailedLoginGivesItsMessageAndStaysAtLogin(user As String, password As String)
        ' The first login window gets the failing credentials; the second one proves the program
        ' returned to login and is closed, so exactly 2 are expected.
        Dim logins As Integer = 0
        Dim messages As List(Of String) = ProgramRun.Run(Sub(window)
                                                              If TypeOf window Is frmSplashLogin Then
                                                                  logins += 1
                                                                  If logins = 1 Then LogIn(window, user, password) Else window.Close()
                                                              ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                                                  window.DialogResult = DialogResult.OK
                                                              Else
                                                                  ' After a failed login only the error message and
                                                                  ' the login window may appear; a main window or
                                                                  ' location dialog fails the test here.
                                                                  Assert.Fail("Unexpected window " & window.Name)
                                                              End If
                                                          End Sub)
        Assert.Equal(2, logins)
        ' The locked-account text takes the user name and the web admin link twice; a wrong
        ' password gives the fixed invalid-credentials text, and exactly one message must have
        ' been shown.
        Assert.Equal(If(user = "locked", String.Format(LibraryResources.MSG_USER_ACCOUNT_LOCKED, user, ProgramResources.webAdminLink, ProgramResources.webAdminLink), LibraryResources.MSG_LOGIN_FAILED_INVALID_CREDENTIALS), messages.Single())
    End Sub

    <Fact>
    Public Sub DemoModeStartsWithoutTheService()
        Dim title As String = Nothing
        Dim status As String = Nothing
        StandIn.Stop()
        Try
            ProgramRun.Run(Sub(window)
                               If TypeOf window Is frmSplashLogin Then
                                   ' In demo mode the login goes through with any user and an
                                   ' empty password.
                                   LogIn(window, "anyone", "")
                               ElseIf TypeOf window Is DownloadForm Then
                                   title = window.Text
                                   status = DirectCast(window, DownloadForm).uiStbStatus.Panels(0).Text
                                   window.Close()
                               ElseIf ProgramRun.MessageText(window) IsNot Nothing Then
                                   window.DialogResult = DialogResult.Yes
                               End If
                           End Sub, demo:=True)
        Finally
            StandIn.Start()
        End Try
        Assert.EndsWith(" " & LibraryResources.WORD_DEMO, title)
        Assert.Equal(LibraryResources.WORD_OFFLINE, status)
    End Sub

    ''' <summary>
    ''' Fills both boxes and clicks the button, the same way a user logs in, so the form's own click
    ''' handler runs.
    ''' </summary>
    Private Shared Sub LogIn(window As Form, user As String, password As String)
        Dim login As frmSplashLogin = DirectCast(window, frmSplashLogin)
        login.UsernameBox.Text = user
        login.PasswordBox.Text = password
        login.LoginButton.PerformClick()
    End Sub
End Class
