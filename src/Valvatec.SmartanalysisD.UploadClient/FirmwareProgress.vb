' Runs a device firmware update as soon as the form is shown, and reports each stage on a progress
' bar and label. The stages are: back up the device, upload the firmware file, restore from the
' returned file handle, wait for the same device to reconnect, then delete the uploaded file. The
' bar goes 20, 40, 60, 80, 100. Device and FirmwarePath are read when the form is shown, so they
' are set beforehand. A disabled close button marks the update as running, and the closing handler
' reads it to keep the form open.
Option Strict Off

Imports Owf.Controls
Imports Valnenix.digiDevice
Imports Valvatec.SmartanalysisD.UploadClient.Library.Properties
Imports System.Threading

Public Class FirmwareProgress

    ''' <summary>
    ''' The device being updated. After the reboot it is replaced by the reconnected instance,
    ''' through the Device setter in the connection handler.
    ''' </summary>
    Private _device As Device
    Private _firmwarePath As String
    ''' <summary>
    ''' Set by the connection handler and polled by WaitForReinit. It is reset to False at the start
    ''' of each wait.
    ''' </summary>
    Dim deviceIsConnected As Boolean
    ''' <summary>
    ''' Serial number taken before the update, used to recognise the same device after it
    ''' reconnects.
    ''' </summary>
    Dim connectedDeviceSn As String

    Friend WriteOnly Property FirmwarePath As String
        Set(value As String)
            _firmwarePath = value
        End Set
    End Property

    Friend Property Device As Device
        Get
            Return _device
        End Get
        Set(value As Device)
            _device = value
        End Set
    End Property

    ''' <summary>
    ''' Subscribes to device connections, then polls every 100 ms with DoEvents so the form keeps
    ''' painting. After 60 seconds without a match it throws an ApplicationException into the
    ''' caller's Catch block. The caller ignores the return value.
    ''' </summary>
    Private Function WaitForReinit() As Boolean
        deviceIsConnected = False

        ' Subscribing before the loop means a reconnection during the wait is not missed.
        AddHandler DeviceManager.Devices.DeviceConnected, AddressOf DeviceManager_DeviceConnected

        Try
            Dim timeout As DateTime = DateTime.Now.AddSeconds(60)
            Do While Not deviceIsConnected
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(100)

                If DateTime.Now > timeout Then
                    'Timeout reached, exit with exception
                    Throw New ApplicationException("Should not have a timeout here")
                End If
            Loop
        Finally
            ' Removing the handler in Finally, on success or timeout, stops later connections from
            ' changing Device.
            RemoveHandler DeviceManager.Devices.DeviceConnected, AddressOf DeviceManager_DeviceConnected
        End Try
    End Function

    Private Sub DeviceManager_DeviceConnected(sender As Object,
                                              e As DeviceConnectionEventArgs)
        ' Devices with another serial number are ignored, so only the updated unit ends the wait.
        If e.Device.Identity.SerialNumber = connectedDeviceSn Then
            deviceIsConnected = True
            ' Later calls such as DeleteFile must go to the new instance rather than the one that
            ' was connected before the restore.
            Device = e.Device

        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread once the form is displayed. Each DoEvents call lets the label and
    ''' marquee repaint before the next blocking device call.
    ''' </summary>
    Private Sub UpdateFirmware(sender As Object, e As EventArgs) Handles Me.Shown
        ProgressLabel.Text = String.Empty
        ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
        CloseButton.Enabled = False

        ' Handle returned by the upload. Restore and DeleteFile both use it to refer to the same
        ' file on the device.
        Dim FileHandle As Integer = 0

        Try
            ' The serial number must be captured before Restore, because the device object is
            ' replaced once it reconnects.
            connectedDeviceSn = _device.Identity.SerialNumber
            ProgressBarFirmware.Maximum = 100
            If Not _device Is Nothing Then
                ProgressBarFirmware.MarqueeAnimationSpeed = 500
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Marquee
                ProgressLabel.Text = Resources.PROMPT_BACKUP_FIRMWARE
                Application.DoEvents()
                'Backup
                _device.Backup()
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
                ProgressBarFirmware.Value = 20
                ProgressLabel.Text = Resources.PROMPT_BACKUP_COMPLETE

                'Upload new firmware
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Marquee
                Application.DoEvents()
                ProgressLabel.Text = Resources.PROMPT_UPLOAD_NEW_FIRMWARE
                ' The returned handle is the only reference to the uploaded file for the later
                ' steps.
                FileHandle = _device.UploadFile(_firmwarePath)

                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
                ProgressLabel.Text = Resources.PROMPT_UPLOAD_COMPLETE
                ProgressBarFirmware.Value = 40

                'Install new firmware
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Marquee
                Application.DoEvents()
                ProgressLabel.Text = Resources.PROMPT_INSTALL_NEW_FIRMWARE
                Me.Device.Restore(FileHandle)
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
                ProgressBarFirmware.Value = 60
                ProgressLabel.Text = Resources.PROMPT_INSTALL_COMPLETE

                'wait until device is connected again
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Marquee
                Application.DoEvents()

                ProgressLabel.Text = Resources.PROMPT_DIGIVU_REBOOT

                ' When this returns, Device refers to the reconnected unit. A timeout jumps to the
                ' Catch block.
                WaitForReinit()


                ProgressBarFirmware.Value = 80
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
                ProgressLabel.Text = Resources.PROMPT_DIGIVU_REBOOT_COMPLETE

                'Delete firmware
                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Marquee
                Application.DoEvents()

                ProgressLabel.Text = Resources.PROMPT_DELETING_FIRMWARE

                Me.Device.DeleteFile(FileHandle)
                ProgressBarFirmware.Value = 100

                ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
                ProgressLabel.Text = Resources.PROMPT_FIRMWARE_UPDATE_COMPLETE
                CloseButton.Enabled = True
            End If
        Catch ex As Exception
            ' Acknowledge timeouts show a fixed communication error message. Any other exception
            ' shows its own message under the form's caption.
            If TypeOf (ex) Is Valnenix.digiDevice.AcknowledgeTimeoutException Then
                MessageBox.Show(Resources.PROMPT_DIGIVU_COMMUNICATION_ERROR,
                                Resources.WORD_COMMUNICATION_ERROR,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error,
                                MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show(ex.Message,
                                Me.Text,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error,
                                MessageBoxDefaultButton.Button1)
            End If
            ProgressBarFirmware.Style = Windows.Forms.ProgressBarStyle.Blocks
        Finally
            ' Re-enabling the button here on every path lets the user close the form after success
            ' or failure.
            CloseButton.Enabled = True
        End Try
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        Me.Close()
    End Sub

    'Prevents the form from being closed if the update is in progress.
    Private Sub frmFirmwareProgress_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels every close request, including the title bar button, while the button is
        ' disabled.
        If (Not CloseButton.Enabled) Then
            e.Cancel = True
        End If
    End Sub

End Class
