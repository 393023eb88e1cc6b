' Event data naming a selected record by Cnum and driving date.
Imports System

Public Class TachoRecordSelectedEventArgs : Inherits EventArgs
    Public Cnum As Long
    Public DrivingDate As Date

    Public Sub New()

    End Sub

End Class
