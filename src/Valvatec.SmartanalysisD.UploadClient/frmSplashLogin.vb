' Runs the login splash: the constructor sets the header text and runs an operating-system check,
' and the login button authenticates the trimmed username and password through the shared
' controller. A successful login closes the form with OK. A rejected or locked account shows a
' message and keeps the form open. With diagnostics ticked, a login exception is stored in
' LoginError and the form closes with No; otherwise the exception is logged and reported.
Imports Janus.Windows.UI
Imports Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf

Public Class frmSplashLogin
    Private _Exception As Exception = Nothing
    Private _showConnectionDiagnostics As Boolean = False
    Private _systemCheckPassed As Boolean = True

#Region " Construction "

    Public Sub New(ByVal checkOperatingsystem As Boolean)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        HeaderLabel.Text = String.Format(My.Resources.Copyright, UploadClientApp.Copyright, Application.ProductVersion.ToString())
        ' CheckSystem runs before the form is shown, so any system-check dialog appears first. Its
        ' result is only stored here, and callers read it through SystemCheckPassed.
        _systemCheckPassed = CheckSystem(Me, checkOperatingsystem)
    End Sub

#End Region

#Region " Eventhandlers "

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoginButton.Click
        Try
            ' Cleared so LoginError never returns an exception from an earlier attempt.
            _Exception = Nothing

            ' The third argument is the negation of the diagnostics box. The username and password
            ' are trimmed here, while the Username and Password properties return the untrimmed
            ' text.
            Dim authResult As AuthenticateUserResult = UploadClientApp.Controller.AuthenticateUser(UsernameBox.Text.Trim(), PasswordBox.Text.Trim(), Not DiagnosticsChecked)
            If authResult.IsAuthenticated Then
                DialogResult = DialogResult.OK
                Close()
                Return
            ElseIf authResult.IsAccountLocked Then
                ' The message format receives the trimmed username and the web admin link twice.
                MessageBox.Show(Me, String.Format(Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.MSG_USER_ACCOUNT_LOCKED, UsernameBox.Text.Trim(), My.Resources.webAdminLink, My.Resources.webAdminLink), UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show(Me, Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.MSG_LOGIN_FAILED_INVALID_CREDENTIALS, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Only the password is cleared; the username stays for the next attempt.
                PasswordBox.Clear()
            End If

        Catch ex As Exception
            ' With diagnostics ticked, the exception is neither logged nor shown. The caller gets
            ' it through LoginError after DialogResult.No.
            If DiagnosticsChecked Then
                _Exception = ex
                DialogResult = DialogResult.No
                Close()
                Return
            Else
                UploadClientApp.Controller.EnsureServicesManager().LogException(ex, String.Empty, "A1A10D6C-076C-45FB-81EB-FE14201FF409")
                MessageBox.Show(Me, Valvatec.SmartanalysisD.UploadClient.Library.Properties.Resources.MSG_LOGIN_FAILED_PROBLEM, UploadClientApp.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try

        ' The form stays open after a failed or rejected attempt.
        DialogResult = DialogResult.None
    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Username() As String
        Get
            Return UsernameBox.Text
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return PasswordBox.Text
        End Get
    End Property

    Public ReadOnly Property DiagnosticsChecked() As Boolean
        Get
            Return ShowDiagnosticsCheckBox.Checked
        End Get
    End Property

    Public Property DiagnosticsVisible() As Boolean
        Get
            Return _showConnectionDiagnostics
        End Get
        Set(ByVal value As Boolean)
            SetShowConnectionDiagnosticsVisible(value)
        End Set
    End Property

    Public ReadOnly Property LoginError() As Exception
        Get
            Return _Exception
        End Get
    End Property

    Public Property SystemCheckPassed() As Boolean
        Get
            Return _systemCheckPassed
        End Get
        Set(ByVal Value As Boolean)
            _systemCheckPassed = Value
        End Set
    End Property

    Private Delegate Sub VisibilityDelegate(ByVal value As Boolean)
    ''' <summary>
    ''' Off the UI thread, this method calls itself again through Invoke, so the field and the
    ''' checkbox change only on the form's own thread.
    ''' </summary>
    Private Sub SetShowConnectionDiagnosticsVisible(ByVal value As Boolean)
        If Not Me.InvokeRequired Then
            _showConnectionDiagnostics = value
            ShowDiagnosticsCheckBox.Visible = _showConnectionDiagnostics
        Else
            Dim d As New VisibilityDelegate(AddressOf SetShowConnectionDiagnosticsVisible)
            Me.Invoke(d, New Object() {value})
        End If
    End Sub
#End Region

#Region " Methods "

    ''' <summary>
    ''' Checks the operating system before running the application
    ''' </summary>
    Function CheckSystem(ByVal parent As Form, ByVal check As Boolean) As Boolean
        Dim result As Boolean = True

        ' If check is False, or the OS reports version 6.1 or later, no dialog is shown and the
        ' result stays True.
        If check = True Then
            Dim OS As System.OperatingSystem = Environment.OSVersion

            If Not OS Is Nothing Then
                ' Versions up to 6.0 (5.1, 5.2, 6.0) match this test, while 6.1 and 10.0 do not.
                If OS.Version.Major < 6 OrElse (OS.Version.Major = 6 AndAlso OS.Version.Minor <= 0) Then

                    Dim splash_check As New frmSplashSystemCheck()
                    ' The flag is set before the dialog opens, from a comparison of the current
                    ' date against a fixed date.
                    splash_check.UseNotShowAgain = Date.Compare(Date.Now, New Date(2021, 6, 14)) >= 0

                    splash_check.ShowDialog(parent)

                    ' The flag is read after the modal dialog closes, and the result is its
                    ' negation: a set flag makes the check fail.
                    result = Not splash_check.UseNotShowAgain
                    splash_check.Dispose()

                End If
            End If
        End If

        Return result
    End Function

#End Region

End Class
