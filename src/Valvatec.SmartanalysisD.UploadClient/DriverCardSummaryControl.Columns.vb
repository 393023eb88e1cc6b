Imports Valvatec.Smartanalysis.Dtco.BusinessObjects

''' <summary>
''' Column keys of the three grid layouts (see DriverCardSummaryControl.resx) and the layout key
''' that DisplayDataTypeStringToId maps to the shifts item. Bound columns carry the name of the
''' record property they show; the non-rest and activity totals are unbound and filled in
''' LoadingRow.
''' </summary>
Partial Class DriverCardSummaryControl
    Private Const COL_ACTIVITYDATE As String = NameOf([ReadOnly].DailyRecord.ActivityRecordDate)
    Private Const COL_ACTIVITY As String = NameOf(ActivityChangeInfo.Activity)
    Private Const COL_TOTALDRIVETIME As String = NameOf([ReadOnly].DailyRecord.TotalDriveMinutes)
    Private Const COL_TOTALWORKTIME As String = NameOf([ReadOnly].DailyRecord.TotalWorkMinutes)
    Private Const COL_TOTALPOATIME As String = NameOf([ReadOnly].DailyRecord.TotalPoaMinutes)
    Private Const COL_TOTALRESTTIME As String = NameOf([ReadOnly].DailyRecord.TotalRestMinutes)
    Private Const COL_TOTALAVAILABILITYTIME As String = NameOf([ReadOnly].DailyRecord.TotalUnknownMinutes)
    Private Const COL_TOTALNONRESTTIME As String = "TotalNonRestMinutes"
    Private Const COL_TOTALACTIVITYTIME As String = "TotalActivityMinutes"
    Private Const LAYOUT_DRIVERSHIFTS As String = "DriverShifts"
End Class
