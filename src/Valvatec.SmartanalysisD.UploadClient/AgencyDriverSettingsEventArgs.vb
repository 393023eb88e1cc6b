''' <summary>
''' Carries one flag, whether the driver type is asked again after each card read, set once through
''' the constructor.
''' </summary>
Friend Class AgencyDriverSettingsEventArgs
    Public AskDriverTypeAfterEachCardRead As Boolean

    Public Sub New(pAskDriverTypeAfterEachCardRead As Boolean)
        AskDriverTypeAfterEachCardRead = pAskDriverTypeAfterEachCardRead
    End Sub

End Class
