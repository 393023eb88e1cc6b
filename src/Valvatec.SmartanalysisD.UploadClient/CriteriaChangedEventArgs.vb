' Event data holding a selected date, a fixed week range and a data type.
Imports System

Public Class CriteriaChangedEventArgs : Inherits EventArgs

    Public SelectedDate As Date
    Public FixedWeekStartDate As Date
    Public FixedWeekEndDate As Date
    Public DataType As String

    Public Sub New()

    End Sub

    Public Sub Reset()

    End Sub

End Class
