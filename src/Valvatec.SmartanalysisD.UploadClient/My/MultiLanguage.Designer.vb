Option Strict On
Option Explicit On

''' <summary>The strings of My/MultiLanguage.resx.</summary>
Friend Module MultiLanguage

    Private resourceMan As Global.System.Resources.ResourceManager

    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If resourceMan Is Nothing Then
                resourceMan = New Global.System.Resources.ResourceManager("Valvatec.SmartanalysisD.UploadClient.MultiLanguage", GetType(MultiLanguage).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    Friend ReadOnly Property uiHeaderGroup1_ValuesPrimary_Heading() As String
        Get
            Return ResourceManager.GetString("uiHeaderGroup1_ValuesPrimary_Heading")
        End Get
    End Property
End Module
