''' <summary>
''' Dialog for choosing a location: on load it fills a combo box either with the operator's depots
''' sorted by name or, for an internal installation, with two fixed entries valued 1 and 2. The
''' chosen entry's value and text are read back through the two properties after the dialog returns
''' OK.
''' </summary>
Public Class ChooseLocationDialog

    Public Property SelectedDepotId() As Integer
        Get
            Return CInt(LocationComboBox.SelectedValue)
        End Get
        Set(ByVal value As Integer)
            ' Routed through the marshalling helper so code on a worker thread can preselect a
            ' location.
            SelectLocationOnUiThread(value)
        End Set
    End Property

    Public ReadOnly Property SelectedDepotName() As String
        Get
            Return LocationComboBox.SelectedItem.Text
        End Get
    End Property

    Private Sub OkButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancelButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        ' Setting DialogResult on a modally shown form closes it, so no Close call is needed here.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub LocationDialogLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        'If it is not an internal installation
        If Not UploadClientApp.Controller.isInternalLanvirel() Then

            'we want to sort them
            Dim sorted = From depot As Library.DigitalSmartManagerWcf.DepotInfo In UploadClientApp.Controller.EnsureServicesManager().OperatorDepotInfos.Values
                         Order By depot.Name

            DepotsBindingSource.DataSource = sorted.ToList()
            ' An empty depot list leaves nothing selected.
            If LocationComboBox.Items.Count > 0 Then
                LocationComboBox.SelectedIndex = 0
            End If

            'If it is an internal installation, there is only the supervisor OR the partial vehicle class
        Else

            ' The binding is detached so items can be added by hand; their values 1 and 2 become
            ' SelectedDepotId.
            LocationComboBox.DataSource = Nothing

            LocationComboBox.Items.Add("Partial vehicles", 1)
            LocationComboBox.Items.Add("Supervisor device", 2)
            LocationComboBox.SelectedIndex = 0

        End If

    End Sub

    Private Delegate Sub SetDepotIdDelegate(ByVal locationId As Integer)
    Private Sub SelectLocationOnUiThread(ByVal locationId As Integer)
        If InvokeRequired Then
            Dim wk As New SetDepotIdDelegate(AddressOf SelectLocationOnUiThread)
            ' Invoke blocks and re-enters this method on the UI thread, where it takes the Else
            ' branch.
            Invoke(wk, New Object() {locationId})
        Else
            LocationComboBox.SelectedValue = locationId

        End If
    End Sub


End Class
