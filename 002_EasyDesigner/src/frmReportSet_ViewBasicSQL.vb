''' <summary>
''' Declares a class that has no members, fields or behavior.
''' </summary>
Public Class frmReportSet_ViewBasicSQL

End Class
