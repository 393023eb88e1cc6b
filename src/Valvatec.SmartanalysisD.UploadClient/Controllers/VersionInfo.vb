' Holds two version strings as Friend constants, visible only within this assembly.
Imports Valvatec.SmartanalysisD.UploadClient
Namespace Global.Controllers

    Friend Class VersionInfo

        Friend Const ReleaseVersion As String = "6.8.1.0"

        Friend Const LegacyVersion As String = "5.7.0"

    End Class


End Namespace
