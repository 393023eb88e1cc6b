Public Class frmSplashScreen

#Region " Construction "

    ''' <summary>
    ''' Logo-only splash with no logic beyond designer setup.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

End Class
