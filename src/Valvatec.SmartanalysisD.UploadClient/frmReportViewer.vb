''' <summary>
''' Declares an empty class with no members or event handlers.
''' </summary>
Public Class frmReportViewer


End Class
