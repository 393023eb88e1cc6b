' Shows a set of exceptions as text that the user can copy to the clipboard or dismiss. Setting
' Exceptions, including from the constructor, rebuilds the text box on the UI thread.
Imports System.Text

Public Class TestMessageBoxForm
    Private errors() As Exception

    Public Sub New(ByVal e() As Exception)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Exceptions = e
    End Sub

    Public Property Exceptions() As System.Exception()
        Get
            Return errors
        End Get
        Set(ByVal Value As System.Exception())
            errors = Value
            FillErrorMessage()
        End Set
    End Property

    Private Sub FillErrorMessage()
        ' Control members must run on the thread that created the form, so a call from another
        ' thread re-enters this method through a blocking Invoke.
        If (Me.InvokeRequired) Then
            Dim d As New MethodInvoker(AddressOf FillErrorMessage)
            Me.Invoke(d)
        Else
            Dim sbErrors As New Text.StringBuilder
            For Each ex As Exception In Me.errors
                ' The format gets message, newline, source, newline and stack trace in that order,
                ' and AppendLine separates each exception's block.
                sbErrors.AppendLine(String.Format(My.Resources.ERROR_DETAIL_STRING_FORMAT, ex.Message, ControlChars.NewLine, ex.Source, ControlChars.NewLine, ex.StackTrace))
            Next

            Me.MessageTextBox.Text = sbErrors.ToString
        End If

    End Sub

    Private Sub CopyMessageToClipboard(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        ' Passing True keeps the text on the clipboard after the application exits.
        Clipboard.SetDataObject(Me.MessageTextBox.Text, True)
    End Sub

    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub


End Class
