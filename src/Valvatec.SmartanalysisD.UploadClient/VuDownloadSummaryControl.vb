' Shows a download summary: a Krypton header group with an editable heading and description above
' a grid of downloads fetched from the application controller. Every setter and the reload call
' check InvokeRequired and, off the UI thread, re-enter the same method through Invoke, so callers
' may use them from any thread.
Imports System.ComponentModel
Imports ComponentFactory.Krypton.Toolkit

Public Class VuDownloadSummaryControl

    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Browsable(True)> _
    Public Property Heading() As String
        Get
            Return _uiHeaderGroup1.ValuesPrimary.Heading
        End Get
        Set(ByVal value As String)
            ' Writes go through SetHeading for thread marshaling, while the getter reads the
            ' header directly.
            SetHeading(value)
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Browsable(True)> _
    Public Property Description() As String
        Get
            Return _uiHeaderGroup1.ValuesPrimary.Description
        End Get
        Set(ByVal value As String)
            SetDescription(value)
        End Set
    End Property

#Region "Public Methods"
    Public Sub LoadDownloads()
        If Not Me.InvokeRequired Then
            ' The grid is re-read only after its binding source gets the new list.
            _uiDownloadsBindingSource.DataSource = UploadClientApp.Controller.GetDownloads()

            If (_uiDownloadsBindingSource IsNot Nothing) Then
                _uiGrdFileList.Refetch()
            End If
        Else
            ' Invoke blocks the calling thread until this same method finishes on the UI thread.
            Me.Invoke(New MethodInvoker(AddressOf LoadDownloads))
        End If
    End Sub

    Public Sub Placeholder()

    End Sub
#End Region

#Region "Private methods"

    Private Delegate Sub SetHeadingDelegate(ByVal text As String)
    Private Sub SetHeading(ByVal text As String)
        If Not Me.InvokeRequired Then
            _uiHeaderGroup1.ValuesPrimary.Heading = text
        Else
            Dim d As New SetHeadingDelegate(AddressOf SetHeading)
            ' The text is passed in an object array that matches the delegate's single parameter.
            Me.Invoke(d, New Object() {text})
        End If
    End Sub

    Private Delegate Sub SetDescriptionDelegate(ByVal text As String)
    Private Sub SetDescription(ByVal text As String)
        If Not Me.InvokeRequired Then
            _uiHeaderGroup1.ValuesPrimary.Description = text
        Else
            Dim d As New SetDescriptionDelegate(AddressOf SetDescription)
            Me.Invoke(d, New Object() {text})
        End If
    End Sub


#End Region
End Class
