' Declares a single project-wide, shared field of type frmPrintProperty.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyPrint
Imports System.Drawing.Drawing2D
Partial Module ModPrintDesign
    ''' <summary>
    ''' Module members are shared, so every caller reads and replaces one reference.
    ''' </summary>
    Public PropForm As frmPrintProperty
End Module
