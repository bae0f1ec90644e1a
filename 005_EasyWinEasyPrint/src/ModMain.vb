Imports System.Windows.Forms
Imports C1.C1PrintDocument

''' <summary>
''' What EasyPrint shares with its callers: the connection, the user, the event handler and the
''' screen scale, plus the small conversions the print routines use.
''' </summary>
Module ModMain

    '主库数据库连接
    Public CnnMain As EasyDBConnection
    '权限管理
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public AppPath As String = Application.StartupPath
    Public UserID As Integer
    '打印人
    Public UserName As String = ""
    'EventHandler
    Public IEventHandler As New EventHandler
    '单据管理器(打印模板的数据窗体)
    Public MiriBex As New Easy.Win.MiriBex.MiriBex

    ''' <summary>
    ''' Screen scale relative to 96 DPI, never below 1: form positions are divided by it to get
    ''' document units. An AppliedDPI of 144 gives 1.5; no setting, or 96 or less, gives 1.
    ''' </summary>
    Public rt As Double = ScreenScale()

    Private Function ScreenScale() As Double
        Dim dpi As Integer = 96
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Control Panel\Desktop\WindowMetrics")
            If key IsNot Nothing Then dpi = CInt(key.GetValue("AppliedDPI", 96))
        Catch ex As Exception
        End Try
        Return IIf(dpi > 96, dpi, 96) / 96
    End Function

    ''' <summary>
    ''' The horizontal part of a grid alignment (C1FlexGrid.TextAlignEnum, or the grid column's
    ''' AlignEnum, which has the same numbers): LeftTop..LeftBottom give Left, Center* Center,
    ''' Right* Right, General* General.
    ''' </summary>
    Public Function GetAlignHorz(ByVal TextAlign As C1.Win.C1FlexGrid.TextAlignEnum) As AlignHorzEnum
        Select Case CInt(TextAlign) \ 3
            Case 1
                Return AlignHorzEnum.Center
            Case 2
                Return AlignHorzEnum.Right
            Case 3
                Return AlignHorzEnum.General
            Case Else
                Return AlignHorzEnum.Left
        End Select
    End Function

    ''' <summary>The horizontal part of a label's ContentAlignment.</summary>
    Public Function GetLblAlignHorz(ByVal TextAlign As ContentAlignment) As AlignHorzEnum
        Select Case TextAlign
            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                Return AlignHorzEnum.Center
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                Return AlignHorzEnum.Right
            Case Else
                Return AlignHorzEnum.Left
        End Select
    End Function

    ''' <summary>The vertical part of a label's ContentAlignment.</summary>
    Public Function GetLblAlignVert(ByVal TextAlign As ContentAlignment) As AlignVertEnum
        Select Case TextAlign
            Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                Return AlignVertEnum.Center
            Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                Return AlignVertEnum.Bottom
            Case Else
                Return AlignVertEnum.Top
        End Select
    End Function

    ''' <summary>
    ''' Index of the paper named PaperName in the printer's list; when it is not there, the paper
    ''' named DefaultName, else the first paper (0).
    ''' </summary>
    Public Function GetPaperSizeIndex(ByVal PaperSizes As System.Drawing.Printing.PrinterSettings.PaperSizeCollection, ByVal PaperName As Object, ByVal DefaultName As String) As Integer
        Dim i As Integer
        Dim Name As String = IIf(IsDBNull(PaperName) OrElse PaperName Is Nothing, "", CStr(PaperName))
        For i = 0 To PaperSizes.Count - 1
            If String.Compare(PaperSizes(i).PaperName, Name, True) = 0 Then Return i
        Next
        For i = 0 To PaperSizes.Count - 1
            If String.Compare(PaperSizes(i).PaperName, DefaultName, True) = 0 Then Return i
        Next
        ' A paper the printer does not list (a template's own page such as 凭证(210×140)) becomes the
        ' printer's default paper: the first entry can be one without a size (Mono lists "Custom"
        ' 0×0 first), and a page of no size prints nothing.
        Dim PrinterDefault As String = Nothing
        Try
            PrinterDefault = New System.Drawing.Printing.PrinterSettings().DefaultPageSettings.PaperSize.PaperName
        Catch ex As Exception
        End Try
        For i = 0 To PaperSizes.Count - 1
            If PrinterDefault IsNot Nothing AndAlso String.Compare(PaperSizes(i).PaperName, PrinterDefault, True) = 0 Then Return i
        Next
        For i = 0 To PaperSizes.Count - 1
            If PaperSizes(i).Width > 0 AndAlso PaperSizes(i).Height > 0 Then Return i
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Fills the fields of a bill into a page header or footer text: every [Name] that names an
    ''' editor of the data window becomes that editor's text. Other bracketed words (the page
    ''' macros [页号], [日期], ...) are left for ExplainStr.
    ''' </summary>
    Public Function SetDataText(ByVal DataWindow As Object, ByVal Text As Object) As String
        Dim Result As String = IIf(IsDBNull(Text) OrElse Text Is Nothing, "", CStr(Text))
        If DataWindow Is Nothing OrElse Result = "" Then Return Result
        Dim StartPos As Integer = Result.IndexOf("["c)
        While StartPos >= 0
            Dim EndPos As Integer = Result.IndexOf("]"c, StartPos + 1)
            If EndPos < 0 Then Exit While
            Dim Name As String = Result.Substring(StartPos + 1, EndPos - StartPos - 1)
            Dim Value As String = Nothing
            If Name <> "" Then
                Try
                    Dim Editor As Object = DataWindow.BaseItemEditor(Name)
                    If Editor IsNot Nothing Then Value = CStr(Editor.Text)
                Catch ex As Exception
                End Try
            End If
            If Value Is Nothing Then
                StartPos = Result.IndexOf("["c, EndPos + 1)
            Else
                Result = Result.Substring(0, StartPos) & Value & Result.Substring(EndPos + 1)
                StartPos = Result.IndexOf("["c, StartPos + Value.Length)
            End If
        End While
        Return Result
    End Function

    ''' <summary>
    ''' Special formats of an input control: a Format starting with 中文金额 prints the amount in
    ''' Chinese capitals; text after it, wrapped in one delimiter on each side, is a number format
    ''' applied first (中文金额(#0.00)), as C1Report fields do in RenderReport.
    ''' </summary>
    Public Sub ExplainSpecFormat(ByVal obj As Object, ByVal Style As C1DocStyle, ByRef Text As String)
        Dim SpecFormat As String
        Try
            SpecFormat = CStr(obj.Format)
        Catch ex As Exception
            Exit Sub
        End Try
        If SpecFormat Is Nothing OrElse Left(SpecFormat, 4) <> "中文金额" OrElse Trim(Text) = "" Then Exit Sub
        Dim NumberFormat As String = Mid(SpecFormat, 5)
        If NumberFormat <> "" Then NumberFormat = Mid(NumberFormat, 2, Len(NumberFormat) - 2)
        Dim Value As Object = Text
        If NumberFormat <> "" Then Value = Format(Val(Text), NumberFormat)
        Text = EasyFC.ToRMB(Val(Value), False)
    End Sub

    ''' <summary>Merges the cells from (Row1, Col1) to (Row2, Col2) of an Excel sheet.</summary>
    Public Sub MergCells(ByVal Sheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal Row1 As Integer, ByVal Col1 As Integer, ByVal Row2 As Integer, ByVal Col2 As Integer)
        Sheet.Range(Sheet.Cells(Row1, Col1), Sheet.Cells(Row2, Col2)).Merge()
    End Sub

End Module

''' <summary>A control to print and its position on the print container (form units).</summary>
Public Structure StruObjInfo
    Dim obj As Object
    Dim Top As Integer
    Dim Left As Integer
End Structure
