' Pairs a page number with the rectangle that bounds the table header on that page.
Imports System.Runtime.InteropServices
''' <summary>
''' Sequential layout keeps PageIndex before Bound in memory.
''' </summary>
<StructLayoutAttribute(LayoutKind.Sequential)> _
Public Structure HeaderBoundStru
    ''' <summary>页号.</summary>
    Dim PageIndex As Integer
    ''' <summary>表头范围.</summary>
    Dim Bound As Rectangle
End Structure
