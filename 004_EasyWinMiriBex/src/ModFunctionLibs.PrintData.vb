' Fills the controls of a print layout window (dw) from a source window (bdw), then works out what
' depends on those values. The first loop copies data into the controls. Grids are refilled, and
' text boxes, check boxes, radio buttons, images and barcodes are read either from a grid's
' current row or from a same-named source item. The second loop runs grid column expressions,
' draws barcode columns as cell images, updates subtotals and evaluates control expressions.
' SetPrintVisible runs last, so visibility sees the final values.
Imports System.Data.SqlClient
Imports Easy.Win.DB
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.FC
Imports Easy.Win.Input
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyReport
Imports System.IO

Partial Module ModFunctionLibs

#Region "单据"

    ''' <summary>
    ''' bdw may be Nothing. In that case the first loop changes nothing except loading multi-field
    ''' images, and the second loop works on the values the controls already hold.
    ''' </summary>
    Public Sub SetPrintData(ByVal bdw As DataWindow, ByVal dw As DataWindow)
        Dim c As Object '控件
        Dim bar As C1.Win.C1BarCode.C1BarCode = Nothing
        Dim str As String
        Dim p As Integer
        Dim td, tf As String
        Dim otd As EasyGrid
        Dim sto As Object, i As Integer
        Dim xtd, xf As String
        Dim otx As EasyGrid
        Dim sti As EasyImage
        Dim ptd, pf As String
        Dim optd As EasyGrid
        Dim stp As Integer
        Dim stb As Object, j As Integer
        Dim bc2 As BarCode2 = Nothing
        '绑定控件数据
        For Each c In dw.ControlsX
            If TypeOf c Is EasyGrid Then
                '得到关联网格
                If Not bdw Is Nothing Then
                    ' Only source strings that contain "[" are passed through
                    ' SetRelReportInitFilter against bdw and refilled. Other grids keep their
                    ' current content.
                    str = c.SourceString
                    '获取初始状态下的字符串
                    If InStr(str, "[") > 0 Then
                        str = SetRelReportInitFilter(str, bdw)
                        c.Fill(str)
                    End If
                End If
            ElseIf TypeOf c Is EasyTextBox Or TypeOf c Is EasyCheckBox Or TypeOf c Is EasyRadioButton Then
                '设置初始值
                If c.DB_FieldName <> "" Then
                    If Not bdw Is Nothing Then
                        '正常显示，则找到绑定网状状态下的值
                        p = InStr(c.DB_FieldName, ".")
                        ' A DB_FieldName of the form "grid.column" reads from the current row of
                        ' that grid in bdw. For example, "Detail.Qty" gives p=7, td="Detail" and
                        ' tf="Qty". A name without a dot is read from bdw.Item only while
                        ' dw.CurDataID is 0.
                        If p > 0 Then
                            '从主网格缓冲区中获取数据
                            td = Strings.Left(c.DB_FieldName, p - 1)
                            otd = bdw.Grid(td)
                            ' Without a current row (Row < 0), or if the grid is not found, the
                            ' control keeps its existing value. The same happens when the column
                            ' is missing (i < 0).
                            If Not otd Is Nothing AndAlso otd.Row >= 0 Then
                                '得到截取字符串
                                tf = Mid(c.DB_FieldName, p + 1)
                                i = otd.Cols.IndexOf(tf, False)
                                If i >= 0 Then c.Value = otd.Item(, i)
                            End If
                        ElseIf dw.CurDataID = 0 Then
                            '显示第一笔记录
                            sto = bdw.Item(c.DB_FieldName)
                            If Not sto Is Nothing Then
                                c.Value = sto.Value
                            End If
                        End If
                    End If
                End If
            ElseIf TypeOf c Is EasyImage Then
                '获取图像字段
                If c.DB_FieldName <> "" Then
                    If Not bdw Is Nothing Then
                        '获取数据
                        p = InStr(c.DB_FieldName, ".")
                        If p > 0 Then
                            '从主网格缓冲区中获取数据
                            xtd = Strings.Left(c.DB_FieldName, p - 1)
                            otx = bdw.Grid(xtd)
                            If Not otx Is Nothing AndAlso otx.Row >= 0 Then
                                '得到截取字符串
                                xf = Mid(c.DB_FieldName, p + 1)
                                i = otx.Cols.IndexOf(xf, False)
                                If i >= 0 Then
                                    '初始化文本字段
                                    If otx.Cols(i).DB_EditorType = EasyGrid.Column.EditorTypeEnum.Standard Then
                                        '设置图像字段
                                        c.Image = otx.Item(, i)
                                    Else
                                        If otx.Item(, i) <> "" Then
                                            c.ImageLocation = EasyFC.ImageLoadServer(CnnMain) & "/" _
                                             & EasyFC.GetSubString(otx.Cols(i).DB_TempAttachFilter, "|", 1) & "/" _
                                             & otx.Item(, i)
                                        Else
                                            ' An empty file name clears both the location and the
                                            ' image, so nothing from a previous fill remains.
                                            c.ImageLocation = ""
                                            c.Image = Nothing
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf dw.CurDataID = 0 Then
                            sti = bdw.BaseItemImage(c.DB_FieldName)
                            If Not sti Is Nothing Then
                                ' A single-field source image is copied directly. Otherwise only
                                ' its location is copied, and the image is loaded below.
                                If sti.DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                                    '设置图像字段
                                    c.Image = sti.Image
                                Else
                                    If sti.ImageLocation <> "" Then
                                        c.ImageLocation = sti.ImageLocation
                                    Else
                                        c.ImageLocation = ""
                                        c.Image = Nothing
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' This check runs for every image control, even when bdw is Nothing. Any
                ' multi-field image that has a location is therefore loaded here.
                If c.DB_StoreType = EasyImage.StoreTypeEnum.MultiField AndAlso c.ImageLocation <> "" Then
                    c.Load()
                End If
            ElseIf TypeOf c Is BarCode Or TypeOf c Is BarCode2 Then
                '获取字段数据
                If c.DB_FieldName <> "" Then
                    If Not bdw Is Nothing Then
                        p = InStr(c.DB_FieldName, ".")
                        ' Barcode controls follow the same dotted-name and CurDataID rules as text
                        ' boxes, but they set Text instead of Value.
                        If p > 0 Then
                            '从主网格缓冲区中获取数据
                            ptd = Strings.Left(c.DB_FieldName, p - 1)
                            optd = bdw.Grid(ptd)
                            If Not optd Is Nothing AndAlso optd.Row >= 0 Then
                                '得到截取字符串
                                pf = Mid(c.DB_FieldName, p + 1)
                                i = optd.Cols.IndexOf(pf, False)
                                If i >= 0 Then c.Text = optd.Item(, i)
                            End If
                        ElseIf dw.CurDataID = 0 Then
                            stb = bdw.Item(c.DB_FieldName)
                            If Not stb Is Nothing Then c.Text = stb.Text
                        End If
                    End If
                End If
            End If
        Next c
        '解析表达式
        For Each c In dw.ControlsX
            ' This second pass runs after every control has its data, so expressions and subtotals
            ' see the filled values.
            If TypeOf c Is EasyGrid Then
                ExplanGridColExpressionForExpand(dw, c)
                ' Columns are recalculated before the barcode step, so computed values are what
                ' get encoded.
                c.ReCalculate()  '重新计算
                '设置格子的颜色（主要是考虑带出下来的数据,主要是设置条码的颜色）
                For stp = 0 To c.Cols.Count - 1
                    ' FieldType 50 draws a linear barcode with C1BarCode, and 51 draws one with
                    ' BarCode2. Format is a comma list. For 50 its pieces 1 to 5 are code type,
                    ' direction, height, narrow width and wide width; each is passed through Val,
                    ' so a non-numeric piece becomes 0.
                    Select Case c.Cols(stp).FieldType
                        Case 50
                            ' One C1BarCode is created per grid and reused for all of its type-50
                            ' columns. It is disposed after the column loop.
                            If bar Is Nothing Then bar = New C1.Win.C1BarCode.C1BarCode
                            bar.CodeType = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 1))
                            bar.BarDirection = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 2))
                            bar.BarHeight = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 3))
                            bar.BarNarrow = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 4))
                            bar.BarWide = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 5))
                            ' The column's HideZero flag decides whether the barcode shows its
                            ' text.
                            bar.ShowText = c.Cols(stp).HideZero
                            bar.Font = c.Cols(stp).Font
                            bar.ForeColor = c.Cols(stp).ForeColor
                            bar.BackColor = c.Cols(stp).BackColor
                            '恢复原始条码格式
                            For j = 0 To c.Rows.Count - 1
                                With CType(c, EasyGrid).FlexGrid
                                    bar.Text = .Item(j + .Rows.Fixed, stp + 1)
                                    ' The cell text is cleared so that only the barcode image
                                    ' shows in the cell. An empty cell still receives the image
                                    ' generated from empty text.
                                    If bar.Text <> "" Then .Item(j + .Rows.Fixed, stp + 1) = ""
                                    .SetCellImage(j + .Rows.Fixed, stp + 1, bar.GetImage(Drawing.Imaging.ImageFormat.Bmp))
                                End With
                            Next j
                        Case 51
                            ' bc2 is disposed and reset at the end of this block, so each type-51
                            ' column gets a new BarCode2. Its pieces 1 to 5 are encode mode,
                            ' correction level, version, size and an auto-cut flag that is on only
                            ' when the piece is 1.
                            If bc2 Is Nothing Then
                                bc2 = New BarCode2
                                bc2.CodeEncodeMode = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 1))
                                bc2.CorrectionLevel = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 2))
                                bc2.Version = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 3))
                                bc2.BarSize = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 4))
                                bc2.AutoCutOverText = Val(EasyFC.GetSubString(c.Cols(stp).Format, ",", 5)) = 1
                                For j = 0 To c.Rows.Count - 1
                                    With CType(c, EasyGrid).FlexGrid
                                        bc2.Text = .Item(j + .Rows.Fixed, stp + 1)
                                        If bc2.Text <> "" Then .Item(j + .Rows.Fixed, stp + 1) = ""
                                        .SetCellImage(j + .Rows.Fixed, stp + 1, bc2.Image)
                                    End With
                                Next j
                                bc2.Dispose()
                                bc2 = Nothing
                            End If
                    End Select
                Next stp
                If Not bar Is Nothing Then bar.Dispose()
                bar = Nothing
                ' Subtotals are updated only for grids that name a related field. They run after
                ' recalculation and barcode drawing.
                If c.DB_RelField <> "" Then UpdateSubtotal(c, c.DB_RelField, c.DB_FilterField)
            ElseIf TypeOf c Is EasyTextBox Or TypeOf c Is EasyCheckBox Or TypeOf c Is EasyRadioButton Or TypeOf c Is BarCode Or TypeOf c Is BarCode2 Then
                ' Non-grid controls with an expression are evaluated only now, after the first
                ' loop has filled the values they may refer to.
                If c.DB_Expression <> "" Then
                    SetPrintExpressValue(dw, c)
                End If
            End If
        Next c
        '设置可视性
        SetPrintVisible(dw)
    End Sub

#End Region

End Module
