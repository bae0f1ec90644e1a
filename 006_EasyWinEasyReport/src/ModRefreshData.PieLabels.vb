Option Strict Off
Option Explicit On

Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyPrint
Imports Easy.Win.FC
' Imports Easy.Win.EasyGrid: EasyGrid is the grid class now; importing it hid Strings.Left and Right behind Control.Left and Right.
Imports Easy.Win.EasyWhere

Partial Friend Module ModRefreshData
	
       ''' <summary>
       ''' Positions coordinate-attached chart labels, merges pipe-separated captions, and fills
       ''' bracketed placeholders in a related report's SQL from the current grid. PositionPieLabels
       ''' pairs label i with data point i of the first chart group and asks GetPieLabelPosition for
       ''' its point. SetRelReportInitFilter runs SetPara first when parameters are given, then
       ''' replaces each bracket token.
       ''' </summary>
       Private Function GetPieLabelPosition(ByVal c1Chart1 As C1.Win.C1Chart.C1Chart, ByVal i As Integer) As System.Drawing.Point

           Dim x As Integer
           Dim y As Integer
           Dim index As Integer
           Dim p As System.Drawing.Point
           Dim r As System.Drawing.Rectangle

           Dim ds As Integer

           ' Series are tried in order, and the first one whose point i has a non-empty rectangle
           ' decides the position; if none has one, Nothing gives the point (0,0).
           For ds = 0 To c1Chart1.ChartGroups(0).ChartData.SeriesList.Count - 1
               r = c1Chart1.ChartGroups(0).DataIndexToRect(ds, i)
               If Not r.IsEmpty Then
                   p = r.Location

                   ' Starting at the rectangle's top-left, the point steps down 10 pixels while
                   ' CoordToDataIndex reports 0 in its last argument, then moves back up by the
                   ' reported value and 5 further down. Example: from (100,40), 0 at 40 and 50,
                   ' then 3 at 60, gives (100,57) and then (100,62).
                   Do
                       x = 0
                       y = 0
                       index = 0
                       c1Chart1.ChartGroups(0).CoordToDataIndex(p.X, p.Y, C1.Win.C1Chart.CoordinateFocusEnum.XCoord, x, y, index)
                       If index = 0 Then
                           p.Offset(0, 10)
                       Else
                           p.Offset(0, -index)
                           Exit Do
                       End If
                   Loop
                   p.Offset(0, 5)
                   Return p
               End If
           Next ds
           Return Nothing

       End Function

       '--------------------------------------------------------------
       '@Method : 定位饼图的标签
       '--------------------------------------------------------------
       Public Sub PositionPieLabels(ByVal c1Chart1 As C1.Win.C1Chart.C1Chart)

           Dim i As Integer
           Dim lbl As C1.Win.C1Chart.Label
           Dim p As System.Drawing.Point

           For i = 0 To c1Chart1.ChartLabels.LabelsCollection.Count - 1
               lbl = c1Chart1.ChartLabels.LabelsCollection(i)
               ' Only Coordinate-attached labels are moved and made visible; the others keep their
               ' settings.
               If lbl.AttachMethod = C1.Win.C1Chart.AttachMethodEnum.Coordinate Then
                   p = GetPieLabelPosition(c1Chart1, i)
                   lbl.AttachMethodData.X = p.X
                   lbl.AttachMethodData.Y = p.Y
                   lbl.Visible = True
               End If
           Next i

       End Sub
	
	'@Method: 去掉前后一样的字符串
	Private Function GetColCaption(ByVal Caption As String) As String
		Dim tmp As String
		Dim part As String
		Dim i As Integer
		Dim n As Integer
		
		' Adjacent equal parts are merged and all parts are joined with no separator:
		' "Sales|Sales|Qty" gives "SalesQty", while "A|B|A" stays "ABA".
		n = GetSubStringN(Caption, "|")
		If n > 1 Then
			tmp = GetSubString(Caption, "|", 1)
			GetColCaption = tmp
			For i = 2 To n
				part = GetSubString(Caption, "|", i)
				If part <> tmp Then
					GetColCaption = GetColCaption & part
					tmp = part
				End If
			Next 
		Else
			GetColCaption = Caption
		End If
	End Function
	
	'@Method: 取设置关联报表时用于在第一次显示过滤器时加载默认值的SQL
	Public Function SetRelReportInitFilter(ByVal strSQL As String, ByVal Parameters As ParameterCollection, ByVal Grid As Win.EasyGrid, Optional ByVal AttachFilter As String = "", Optional ByVal Descript As Boolean = False) As String
		Dim temp As String
		Dim i1, i2, i3, i4 As Integer
		Dim Row As Object
		Dim Col As String
		Dim Ch As Char
		
		If Not Parameters Is Nothing Then
			strSQL = SetPara(strSQL, Parameters, AttachFilter, "", Descript)
		End If
		
		i1 = InStr(strSQL, "[")
		Do While i1 > 0
			i2 = i1
			For i2 = i1 To Len(strSQL)
				Ch = Mid(strSQL, i2, 1)
				If CStr(Ch) = "]" Then
					Exit For
				End If
			Next 
			i2 = i2 - 1
			
			If i2 >= i1 Then
				temp = Mid(strSQL, i1 + 1, i2 - i1)
				If temp = "" Then
					'给出默认参数时取格上的默认参数
					temp = Grid.Cols(Grid.Col).DB_AttachFilter
					strSQL = Left(strSQL, i1 - 1) & temp & Mid(strSQL, i2 + 2)
				Else
					' "[row,col]" reads that cell, and a blank row means the current row; "[col]"
					' uses the current row. Example: "FID=[2,FItemID]" with 15 in that cell gives
					' "FID=15". A row out of range leaves the token untouched.
					If InStr(temp, ",") > 0 Then
						Row = Trim(GetSubString(temp, ",", 1))
						If Row = "" Then
							Row = Grid.Row
						Else
							Row = CInt(Val(Row))
						End If
						Col = Trim(GetSubString(temp, ",", 2))
					Else
						Row = Grid.Row
						Col = temp
					End If
					
					If Row >= 0 And Row < Grid.Rows.Count Then
						If Grid.Cols.IndexOf(Col, True) >= 0 Then
							temp = Grid.Item(Row, Col, Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)
							strSQL = Left(strSQL, i1 - 1) & temp & Mid(strSQL, i2 + 2)
						Else
							MsgBox("没有定义的表格列：" & Col & "，请修改关联设置！", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "提示")
							' Resuming the search at i1+1 leaves the token in place and does not
							' read it again.
							temp = "["
						End If
					End If
				End If
				i1 = InStr(i1 + Len(temp), strSQL, "[")
			Else
				i1 = InStr(i1 + 1, strSQL, "[")
			End If
		Loop 
		
		SetRelReportInitFilter = strSQL
		
	End Function
	
End Module
