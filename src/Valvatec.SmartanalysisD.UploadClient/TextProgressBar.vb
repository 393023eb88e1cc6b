' Draws a progress bar whose filled part covers a percentage of the control's width. The fill is a
' solid fore-colour layer under a white-to-orange diagonal gradient, and a caption is shown in a
' label.
Imports System.Drawing.Drawing2D
Public Class TextProgressBar
    Inherits System.Windows.Forms.UserControl

    Protected Progress As Single = 0
    Protected Caption As String = ""

    Public Sub New()
        Me.InitializeComponent()
        Me.ProgressLabel.ForeColor = Color.Black
        Me.ForeColor = SystemColors.Highlight
    End Sub

    Public Function GetMaximum() As Integer
        Return 100
    End Function

    ''' <summary>
    ''' This only stores the caption; the label shows it on the next SetProgress call.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return Caption
        End Get
        Set(ByVal value As String)
            Caption = value
        End Set
    End Property

    Public Function GetProgress() As Single
        Return Progress
    End Function

    ''' <summary>
    ''' Values are clamped to 0–100, the fixed scale that GetMaximum reports.
    ''' </summary>
    Public Sub SetProgress(ByVal value As Single)
        If value < 0 Then
            value = 0
        ElseIf value > 100 Then
            value = 100
        End If
        Progress = value
        Me.ProgressLabel.Text = Caption
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)
        Dim fillBrush As New SolidBrush(Me.ForeColor)
        Dim fillGradient As LinearGradientBrush = New LinearGradientBrush(New Rectangle(0, 0, Me.Width, Me.Height), Color.FromArgb(255, Color.White), Color.Orange, LinearGradientMode.ForwardDiagonal)
        ' For example, 37.5 on a 200-pixel control fills 75 pixels. The gradient spans the whole
        ' control, so only its left part shows.
        Dim iWidth As Integer = CInt(Progress / 100 * Me.Width)
        pe.Graphics.FillRectangle(fillBrush, 0, 0, iWidth, Me.Height)
        pe.Graphics.FillRectangle(fillGradient, 0, 0, iWidth, Me.Height)
        fillBrush.Dispose()
        fillGradient.Dispose()
    End Sub
End Class
