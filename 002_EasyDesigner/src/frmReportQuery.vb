' Fills in dependent settings on a report field grid whenever one of its cells changes, as part of
' a form for designing report queries. When a field name is chosen, the row's table alias is
' resolved through GridTable and the table's source style is classified. The matching metadata row
' is then read from one of several definition tables, and it sets the caption, data type, edit
' mask and lookup settings: source table, source SQL, filter, source and display fields, and
' column layout. Changes to the data type, output flag or source table columns adjust related
' cells in the same row. Every change ends by raising the form's Edited and SQLDefineEdited flags.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Imports IrisSkin2

Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyReport

Partial Public Class frmReportQuery
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Handles a cell change in GridField by comparing e.Col with column indexes in the order
    ''' FFieldName, FDataType, FOutPut, FSrcTable. A change to any other column only sets the two
    ''' edited flags at the end. Lookup settings are written as plain strings: column layouts are
    ''' Tab-separated specs such as "Name:FID;Visible:False", and list sources carry a "List:"
    ''' prefix. Most writes omit the row argument of Item, while the FDataType and FOutPut branches
    ''' pass e.Row explicitly.
    ''' </summary>
    Private Sub GridField_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        Dim rowT As DataRow, strSrcType As String, lngRec As Integer, lngRec1 As Integer, strArrT() As String, strArrColInfo() As String, lngI As Integer, sKeyValue As String, sKeyText As String, lngStr As Integer, sColumnText As String, sSourceString As String, sFieldList As String, bListIsValue As Boolean, sListStr As String, sListStr1 As String
        Dim strColInfo As String, lngPos As Integer, sOrderByStr As String, strParam As String, strArr() As String, rowC As DataRow, lngCol As Integer, sOrderByStr1 As String, rowC1 As DataRow, lngCol1 As Integer
        Dim grid As Win.EasyGrid

        grid = GridField
        With grid
            Select Case e.Col
                Case .Cols.IndexOf("FFieldName")
                    ' Resolve the row's FTableAlias to a physical table name. It is tried first as
                    ' an alias in GridTable and then as a table name itself, so rows that store
                    ' the table name directly still resolve. If neither matches, strParam is left
                    ' unassigned.
                    lngRec = GridTable.FindRow(.Item(e.Row, "FTableAlias"), 0, "FTableAlias")
                    If lngRec >= 0 Then
                        strParam = GridTable.Item(lngRec, "FTableName")
                    Else
                        lngRec = GridTable.FindRow(.Item(e.Row, "FTableAlias"), 0, "FTableName")
                        If lngRec >= 0 Then
                            strParam = GridTable.Item(lngRec, "FTableName")
                        End If
                    End If

                    sSourceString = ""
                    ' Only when the table is the grid's own source table is the metadata
                    ' restricted to the bill type held in DB_SourceFilter; otherwise an empty
                    ' filter is passed.
                    If VB.LCase(strParam) = VB.LCase(GridField.DB_SourceString) Then
                        sSourceString = "FBillType='" & GridField.DB_SourceFilter & "'"
                    End If

                    ' The source style of the table decides which metadata table describes the
                    ' chosen column. strColInfo is not assigned anywhere else in this handler, so
                    ' the template or item class key used by the queries below comes from this
                    ' call.
                    Select Case ModReportDesign.GetSrcDataStyle(strParam, Win.EasyFC.Sqlencode(e.NewValue), sSourceString, strColInfo)
                        Case Win.EasyWhere.QueryTypeEnum.BillBase
                            ' Caption precedence is FDescript, then FLabelText with one trailing
                            ' ASCII or full-width colon removed, then FFieldName. For example, an
                            ' empty FDescript with a FLabelText of 'Date:' gives 'Date'.
                            rowT = Cnn.GetSingleRow("Select *,FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end from t_m_ctl_base Where FTemplateID='" & strColInfo & "' And FFieldName='" & Win.EasyFC.Sqlencode(e.NewValue) & "'")
                            ' Exit Select leaves only the style Select, so a field missing from
                            ' the template changes nothing on the row but still sets the edited
                            ' flags.
                            If rowT Is Nothing Then Exit Select

                            ' For CheckBox controls the caption comes from FColumnInfo rather than
                            ' the computed FCaption.
                            .Item(, "FCaption") = IIf(rowT("FCtlClass") = "CheckBox", rowT("FColumnInfo"), rowT("FCaption"))
                            ' Clear every lookup setting first, so that control classes not
                            ' handled below, and TextBoxes without a list, end up with no lookup
                            ' rather than the previous field's settings.
                            .Item(, "FSrcTable") = ""
                            .Item(, "FSourceString") = ""
                            .Item(, "FFilterField") = ""
                            .Item(, "FSrcField") = ""
                            .Item(, "FDisplayField") = ""
                            .Item(, "FColumnInfo") = ""
                            .Item(, "FEditMask") = ""

                            ' Select Case True runs the first Case whose comparison holds, which
                            ' makes this a branch on the control class.
                            Select Case True
                                Case rowT("FCtlClass") = "TextBox"
                                    ' A TextBox only gets a lookup when its source string starts
                                    ' with 'list:' in any case; the text after the five-character
                                    ' prefix is the list body.
                                    If VB.LCase(VB.Left(Trim(Win.EasyFC.IsNull(rowT("FSourceString"), "", "")), 5)) = "list:" Then
                                        .Item(, "FSrcTable") = Trim(rowT("FSourceString"))
                                        .Item(, "FSourceString") = Trim(rowT("FSourceString"))

                                        sListStr = VB.Mid(Trim(rowT("FSourceString")), 6)
                                        ' The layout follows the number of ';'-separated parts in
                                        ' the first '|' item, which is the shape the RadioButton
                                        ' branch below builds. One part gives a single visible
                                        ' FName column; two give a hidden FID value plus a visible
                                        ' FName. Any other count only shows a message pointing to
                                        ' the F2 detail setup, and the lookup columns stay blank
                                        ' from the clearing above.
                                        Select Case Win.EasyFC.GetSubStringN(Win.EasyFC.GetSubString(sListStr, "|", 1), ";")
                                            Case 1
                                                .Item(, "FFilterField") = "FName"
                                                .Item(, "FSrcField") = "FName"
                                                .Item(, "FDisplayField") = "FName"
                                                .Item(, "FColumnInfo") = "Name:FName;Visible:True"
                                            Case 2
                                                .Item(, "FFilterField") = "FName"
                                                .Item(, "FSrcField") = "FID"
                                                .Item(, "FDisplayField") = "FName"
                                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FName;Visible:True"
                                            Case Else
                                                MsgBox("过多的列，请按F2进行详细设置！", MsgBoxStyle.Information, "提示")
                                        End Select
                                    End If

                                    ' TextBoxes copy the template's edit mask whether or not a
                                    ' list was found.
                                    .Item(, "FEditMask") = rowT("FEditMask")
                                Case rowT("FCtlClass") = "DatePicker"
                                    ' A DatePicker's display format is kept in FFormat, which
                                    ' becomes the edit mask.
                                    .Item(, "FEditMask") = rowT("FFormat")
                                Case rowT("FCtlClass") = "ComboBox"
                                    ' A ComboBox list source is copied as is; any other source
                                    ' keeps its SELECT and ORDER BY but has its WHERE replaced.
                                    If VB.LCase(VB.Left(Trim(Win.EasyFC.IsNull(rowT("FSourceString"), "", "")), 5)) = "list:" Then
                                        .Item(, "FSrcTable") = Trim(rowT("FSourceString"))
                                        .Item(, "FSourceString") = Trim(rowT("FSourceString"))
                                    Else
                                        .Item(, "FSrcTable") = rowT("FSrcTable")

                                        sSourceString = Trim(rowT("FSourceString"))
                                        ' Split off the trailing ORDER BY, drop the WHERE clause,
                                        ' then append FFilterAttachFilter as the new WHERE.
                                        ' InStrRev finds the last ' order ' and ' where ', and
                                        ' lowercasing keeps positions aligned with the original
                                        ' text. Example: 'Select FID,FName From T Where FX=1 Order
                                        ' by FName' with the filter 'FY=2' becomes 'Select
                                        ' FID,FName From T Where FY=2 Order by FName'. With an
                                        ' empty filter it becomes 'Select FID,FName From T Order
                                        ' by FName'.
                                        lngPos = InStrRev(VB.LCase(sSourceString), " order ")
                                        If lngPos > 0 Then
                                            sOrderByStr = VB.Mid(sSourceString, lngPos)
                                            sSourceString = VB.Left(sSourceString, lngPos - 1)
                                        End If

                                        lngPos = InStrRev(VB.LCase(sSourceString), " where ")
                                        If lngPos > 0 Then sSourceString = VB.Left(sSourceString, lngPos - 1)
                                        If Trim(rowT("FFilterAttachFilter")) <> "" Then sSourceString = sSourceString & " Where " & rowT("FFilterAttachFilter")

                                        .Item(, "FSourceString") = sSourceString & sOrderByStr
                                    End If

                                    ' For ComboBoxes, FTextField becomes the filter field and
                                    ' FFormat the display field; these are copied for list sources
                                    ' as well.
                                    .Item(, "FFilterField") = rowT("FTextField")
                                    .Item(, "FSrcField") = rowT("FSrcField")
                                    .Item(, "FDisplayField") = rowT("FFormat")
                                    .Item(, "FColumnInfo") = rowT("FColumnInfo")
                                Case rowT("FCtlClass") = "RadioButton"
                                    ' Turn the radio options into a 'List:' source. Each
                                    ' Tab-separated option is split on ';' and read for its Text
                                    ' and Value keys, and options are joined with '|' as either
                                    ' 'text' or 'value;text'. For example, options with values 1
                                    ' and 0 and texts Yes and No give 'List:1;Yes|0;No'.
                                    strArr = Split(rowT("FColumnInfo"), Chr(9))
                                    For lngRec = 0 To strArr.Length - 1
                                        strArrColInfo = Split(strArr(lngRec), ";")
                                        sColumnText = GetKeyValue(strArrColInfo, "Text")
                                        sKeyValue = GetKeyValue(strArrColInfo, "Value")

                                        If sKeyValue = "" Then
                                            sFieldList = sFieldList & IIf(sFieldList <> "", "|", "") & sColumnText
                                        Else
                                            ' A single option with a non-empty Value is enough to
                                            ' switch the whole list to the two-column value/name
                                            ' layout.
                                            bListIsValue = True
                                            sFieldList = sFieldList & IIf(sFieldList <> "", "|", "") & sKeyValue & ";" & sColumnText
                                        End If
                                    Next

                                    .Item(, "FSrcTable") = "List:" & sFieldList
                                    .Item(, "FSourceString") = "List:" & sFieldList

                                    If bListIsValue = True Then
                                        .Item(, "FFilterField") = "FName"
                                        .Item(, "FSrcField") = "FID"
                                        .Item(, "FDisplayField") = "FName"
                                        .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FName;Visible:True"
                                    Else
                                        .Item(, "FFilterField") = "FName"
                                        .Item(, "FSrcField") = "FName"
                                        .Item(, "FDisplayField") = "FName"
                                        .Item(, "FColumnInfo") = "Name:FName;Visible:True"
                                    End If

                            End Select

                            ' The control's FDataType is stored unconverted, unlike the Basic and
                            ' fallback branches, which pass it through ConvertSQLDataType.
                            .Item(, "FDataType") = rowT("FDataType")
                        ' Detail fields are looked up as grid columns. The grid whose
                        ' FUpdateTableName equals the table supplies FGridID, and the column is
                        ' then matched within template strColInfo by field name.
                        Case Win.EasyWhere.QueryTypeEnum.BillDetail
                            '不应该：最大顺序取
                            rowT = Cnn.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & strColInfo & "' And FGridID=" & Cnn.GetSingleValue("Select FGridID from t_m_ctl_grid Where FUpdateTableName='" & Replace(strParam, "'", "''") & "'") & " And FFieldName='" & Win.EasyFC.Sqlencode(e.NewValue) & "'")  '获取模板定义信息
                            If rowT Is Nothing Then Exit Select

                            ' The caption prefers a non-blank FDescript over FCaption.
                            .Item(, "FCaption") = IIf(Trim(rowT("FDescript")) <> "", rowT("FDescript"), rowT("FCaption"))
                            .Item(, "FSrcTable") = rowT("FSrcTable")

                            .Item(, "FEditMask") = rowT("FEditMask")
                            ' A column whose own source string is a list keeps it verbatim;
                            ' otherwise a lookup is only built when the column names a source
                            ' table.
                            If VB.LCase(VB.Left(Trim(Win.EasyFC.IsNull(rowT("FSourceString"), "", "")), 5)) = "list:" Then
                                .Item(, "FSrcTable") = Trim(rowT("FSourceString"))
                                .Item(, "FSourceString") = Trim(rowT("FSourceString"))
                            Else
                                If Trim(rowT("FSrcTable")) <> "" Then
                                    ' The source table itself is classified so that basic and
                                    ' bill-based sources get different filter and display fields.
                                    Select Case ModReportDesign.GetSrcDataStyle(rowT("FSrcTable"), "", Nothing, Nothing)
                                        Case Win.EasyWhere.QueryTypeEnum.Basic
                                            ' Borrow the source string and column layout of
                                            ' another column in the same template that uses the
                                            ' same source table and has a non-empty FSourceString.
                                            ' Only its SELECT and ORDER BY are kept, and this
                                            ' column's FFilterAttachFilter becomes the WHERE.
                                            rowC1 = Cnn.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & strColInfo & "' And FSrcTable='" & rowT("FSrcTable") & "' And not FSourceString like ''") '获取模板定义信息   '可能没有排除自己
                                            If Not rowC1 Is Nothing Then
                                                .Item(, "FSrcTable") = rowT("FSrcTable")
                                                sSourceString = Trim(rowC1("FSourceString"))
                                                lngPos = InStrRev(VB.LCase(sSourceString), " order ")
                                                If lngPos > 0 Then
                                                    ' sOrderByStr1 starts unassigned, so a borrowed
                                                    ' source with no ORDER BY contributes nothing to the
                                                    ' concatenation below.
                                                    sOrderByStr1 = VB.Mid(sSourceString, lngPos)
                                                    sSourceString = VB.Left(sSourceString, lngPos - 1)
                                                End If

                                                lngPos = InStrRev(VB.LCase(sSourceString), " where ")
                                                If lngPos > 0 Then sSourceString = VB.Left(sSourceString, lngPos - 1)
                                                If Trim(rowT("FFilterAttachFilter")) <> "" Then sSourceString = sSourceString & " Where " & rowT("FFilterAttachFilter")

                                                .Item(, "FSourceString") = sSourceString & sOrderByStr1
                                                .Item(, "FFilterField") = "FCode"
                                                .Item(, "FSrcField") = "FID"
                                                .Item(, "FDisplayField") = "FName"
                                                .Item(, "FColumnInfo") = rowC1("FColumnInfo")
                                            Else
                                                ' With no sibling definition, fall back to a generic
                                                ' code/name query on the source table that hides FID
                                                ' and shows FCode and FName. FSrcField comes from
                                                ' the column definition rather than a fixed FID.
                                                .Item(, "FSourceString") = "Select FID,FCode,FName from " & rowT("FSrcTable") & " Order by FCode"
                                                .Item(, "FFilterField") = "FCode"
                                                .Item(, "FSrcField") = rowT("FSrcField")
                                                .Item(, "FDisplayField") = "FName"
                                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FCode;Visible:True" & Chr(9) & "Name:FName;Visible:True"
                                            End If
                                        Case Win.EasyWhere.QueryTypeEnum.BillBase
                                            ' Bill-based sources reuse a sibling definition the
                                            ' same way, but the lookup filters and displays by
                                            ' FBillNo and stores FBillID.
                                            rowC = Cnn.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & strColInfo & "' And FSrcTable='" & rowT("FSrcTable") & "' And not FSourceString like ''") '获取模板定义信息   '可能没有排除自己

                                            If Not rowC Is Nothing Then
                                                .Item(, "FSrcTable") = rowT("FSrcTable")

                                                sSourceString = Trim(rowC("FSourceString"))
                                                lngPos = InStrRev(VB.LCase(sSourceString), " order ")
                                                If lngPos > 0 Then
                                                    sOrderByStr = VB.Mid(sSourceString, lngPos)
                                                    sSourceString = VB.Left(sSourceString, lngPos - 1)
                                                End If

                                                lngPos = InStrRev(VB.LCase(sSourceString), " where ")
                                                If lngPos > 0 Then sSourceString = VB.Left(sSourceString, lngPos - 1)
                                                If Trim(rowT("FFilterAttachFilter")) <> "" Then sSourceString = sSourceString & " Where " & rowT("FFilterAttachFilter")

                                                .Item(, "FSourceString") = sSourceString & sOrderByStr
                                                .Item(, "FFilterField") = "FBillNo"
                                                .Item(, "FSrcField") = "FBillID"
                                                .Item(, "FDisplayField") = "FBillNo"
                                                .Item(, "FColumnInfo") = rowC("FColumnInfo")
                                            Else
                                                ' The fallback here is the same code/name query as
                                                ' for basic sources, not a bill-number query.
                                                .Item(, "FSourceString") = "Select FID,FCode,FName from " & rowT("FSrcTable") & " Order by FCode"
                                                .Item(, "FFilterField") = "FCode"
                                                .Item(, "FSrcField") = rowT("FSrcField")
                                                .Item(, "FDisplayField") = "FName"
                                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FCode;Visible:True" & Chr(9) & "Name:FName;Visible:True"
                                            End If
                                    End Select
                                End If
                            End If

                            ' Detail columns hold their type in FFieldType, which is stored
                            ' unconverted.
                            .Item(, "FDataType") = rowT("FFieldType")
                        Case Win.EasyWhere.QueryTypeEnum.Basic
                            ' Basic sources need an item class key from the classification;
                            ' without one, nothing on the row changes.
                            If strColInfo = "" Then Exit Select
                            ' Item properties are matched by item class and SQL column name.
                            rowT = Cnn.GetSingleRow("Select * from t_itempropdesc Where FItemClassID='" & strColInfo & "' And FSQLColumnName='" & Win.EasyFC.Sqlencode(e.NewValue) & "'")
                            If rowT Is Nothing Then Exit Select

                            .Item(, "FCaption") = rowT("FName")
                            .Item(, "FEditMask") = rowT("FEditMask")

                            ' A property without a source table gets no lookup, and all lookup
                            ' cells are cleared.
                            If Win.EasyFC.IsNull(rowT("FSrcTable"), "", "") = "" Then
                                .Item(, "FSrcTable") = ""
                                .Item(, "FFilterField") = ""
                                .Item(, "FSrcField") = ""
                                .Item(, "FDisplayField") = ""
                                .Item(, "FSourceString") = ""
                                .Item(, "FColumnInfo") = ""
                            Else
                                .Item(, "FSrcTable") = rowT("FSrcTable")
                                .Item(, "FFilterField") = rowT("FFilterField")
                                .Item(, "FSrcField") = rowT("FSrcField")
                                .Item(, "FDisplayField") = rowT("FDisplayField")

                                ' Without FSrcFilter the whole source table is offered; t_Item is
                                ' limited to FDetail=1 rows and ordered by item class FIndex, then
                                ' by code.
                                If Trim(rowT("FSrcFilter")) = "" Then
                                    If VB.LCase(Trim(rowT("FSrcTable"))) = "t_item" Then
                                        .Item(, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                    Else
                                        .Item(, "FSourceString") = "Select FID,FCode,FName From " & rowT("FSrcTable") & " Order by FCode"
                                    End If
                                Else
                                    ' FSrcFilter is used differently for each source table: as the
                                    ' item class for t_ItemGroup, as a list inside IN (...) for
                                    ' t_Item, as the type id for t_SubMessage, and as the bill
                                    ' type for any other table. For t_Item, a value of 1,2 yields
                                    ' 'FItemClassID In (1,2)'.
                                    Select Case VB.LCase(Trim(rowT("FSrcTable")))
                                        Case "t_itemgroup"
                                            .Item(, "FSourceString") = "Select FID,FCode,FName From t_ItemGroup Where FItemClassID='" & rowT("FSrcFilter") & "' Order by FCode"
                                        Case "t_item"
                                            .Item(, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FItemClassID In (" & rowT("FSrcFilter") & ") And t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                        Case "t_submessage"
                                            .Item(, "FSourceString") = "Select FID,FCode,FName From t_SubMessage Where FTypeID='" & rowT("FSrcFilter") & "' Order by FCode"
                                        Case Else
                                            .Item(, "FSourceString") = "Select FID,FCode,FName From " & rowT("FSrcTable") & " Where FBillType='" & rowT("FSrcFilter") & "' Order by FCode"
                                    End Select
                                End If

                                ' Every basic lookup hides FID and shows FCode and FName.
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FCode;Visible:True" & Chr(9) & "Name:FName;Visible:True"
                            End If

                            .Item(, "FDataType") = ConvertSQLDataType(rowT("FDataType"))
                        ' Any other source style is looked up as a table in t_m_DBTable first and,
                        ' only if it is not registered there, in t_CustomTable. In both cases the
                        ' field is then matched by FTableID and SQL column name, and its FDataType
                        ' goes through ConvertSQLDataType.
                        Case Else
                            rowT = Cnn.GetSingleRow("Select FTableID from t_m_DBTable Where FSQLTableName='" & Replace(strParam, "'", "''") & "'")
                            If Not rowT Is Nothing Then
                                rowT = Cnn.GetSingleRow("Select * from t_m_DBField Where FTableID=" & rowT("FTableID") & " And FSQLColumnName='" & Win.EasyFC.Sqlencode(e.NewValue) & "'")

                                If Not rowT Is Nothing Then
                                    .Item(, "FCaption") = rowT("FName")

                                    If Win.EasyFC.IsNull(rowT("FSrcTable"), "", "") = "" Then
                                        .Item(, "FSrcTable") = ""
                                        .Item(, "FFilterField") = ""
                                        .Item(, "FSrcField") = ""
                                        .Item(, "FDisplayField") = ""
                                        .Item(, "FSourceString") = ""
                                        .Item(, "FColumnInfo") = ""
                                    Else
                                        ' A field with a source table in these registries always
                                        ' gets a bill-number lookup: FBillNo is filtered and
                                        ' shown, and FBillID is stored. When FSrcFilter is set, it
                                        ' limits rows to that bill type.
                                        .Item(, "FSrcTable") = rowT("FSrcTable")
                                        .Item(, "FFilterField") = "FBillNo"
                                        .Item(, "FSrcField") = "FBillID"
                                        .Item(, "FDisplayField") = "FBillNo"

                                        If Win.EasyFC.IsNull(rowT("FSrcFilter"), "", "") <> "" Then
                                            .Item(, "FSourceString") = "Select FBillID,FBillNo From " & rowT("FSrcTable") & " Where FBillType='" & rowT("FSrcFilter") & "' Order by FBillNo"
                                        Else
                                            .Item(, "FSourceString") = "Select FBillID,FBillNo From " & rowT("FSrcTable") & " Order by FBillNo"
                                        End If

                                        .Item(, "FColumnInfo") = "Name:FBillID;Visible:False" & Chr(9) & "Name:FBillNo;Visible:True"
                                    End If

                                    .Item(, "FDataType") = ConvertSQLDataType(rowT("FDataType"))
                                End If
                            Else
                                ' Custom tables follow the same rules as registered tables; a
                                ' table found in neither registry leaves the row as it was.
                                rowT = Cnn.GetSingleRow("Select FTableID from t_CustomTable Where FSQLTableName='" & Replace(strParam, "'", "''") & "'")
                                If Not rowT Is Nothing Then
                                    rowT = Cnn.GetSingleRow("Select * from t_CustomTableField Where FTableID=" & rowT("FTableID") & " And FSQLColumnName='" & Win.EasyFC.Sqlencode(e.NewValue) & "'")

                                    If Not rowT Is Nothing Then
                                        .Item(, "FCaption") = rowT("FName")

                                        If Win.EasyFC.IsNull(rowT("FSrcTable"), "", "") = "" Then
                                            .Item(, "FSrcTable") = ""
                                            .Item(, "FFilterField") = ""
                                            .Item(, "FSrcField") = ""
                                            .Item(, "FDisplayField") = ""
                                            .Item(, "FSourceString") = ""
                                            .Item(, "FColumnInfo") = ""
                                        Else
                                            .Item(, "FSrcTable") = rowT("FSrcTable")
                                            .Item(, "FFilterField") = "FBillNo"
                                            .Item(, "FSrcField") = "FBillID"
                                            .Item(, "FDisplayField") = "FBillNo"

                                            If Win.EasyFC.IsNull(rowT("FSrcFilter"), "", "") <> "" Then
                                                .Item(, "FSourceString") = "Select FBillID,FBillNo From " & rowT("FSrcTable") & " Where FBillType='" & rowT("FSrcFilter") & "' Order by FBillNo"
                                            Else
                                                .Item(, "FSourceString") = "Select FBillID,FBillNo From " & rowT("FSrcTable") & " Order by FBillNo"
                                            End If

                                            .Item(, "FColumnInfo") = "Name:FBillID;Visible:False" & Chr(9) & "Name:FBillNo;Visible:True"
                                        End If

                                        .Item(, "FDataType") = ConvertSQLDataType(rowT("FDataType"))
                                    End If
                                End If
                            End If
                    End Select
                Case .Cols.IndexOf("FDataType")
                    ' Data type values 6, 7 and 8 turn off FFilter for the row.
                    If e.NewValue = 6 OrElse e.NewValue = 7 OrElse e.NewValue = 8 Then
                        .Item(e.Row, "FFilter") = 0
                    End If

                    If e.NewValue = 6 OrElse e.NewValue = 7 Then
                        ' For 6 and 7, frmDocStoreSet is shown modally with GridField as its grid
                        ' and disposed once closed.
                        Dim frmT As frmDocStoreSet = New frmDocStoreSet
                        frmT.pGrid = GridField
                        frmT.ShowDialog()
                        frmT.Dispose()
                        frmT = Nothing
                    ElseIf e.OldValue = 6 OrElse e.OldValue = 7 OrElse e.OldValue = 8 Then
                        .Item(e.Row, "FSrcEditorType") = 0
                        .Item(e.Row, "FSrcTable") = ""
                        .Item(e.Row, "FFilter") = 1
                    End If
                Case .Cols.IndexOf("FOutPut")
                    ' Turning output off also hides the column; turning it on leaves FVisible
                    ' unchanged.
                    If e.NewValue = 0 Then .Item(e.Row, "FVisible") = 0
                Case .Cols.IndexOf("FSrcTable")
                    ' Clearing the source table clears every dependent lookup setting, including
                    ' the source SQL.
                    If Win.EasyFC.IsNull(e.NewValue, "", "") = "" Then
                        .Item(, "FFilterField") = ""
                        .Item(, "FSrcField") = ""
                        .Item(, "FDisplayField") = ""
                        .Item(, "FColumnInfo") = ""
                        .Item(, "FSourceString") = ""
                    Else
                        ' With a 'LIST:' prefix in any case, the typed text itself becomes the
                        ' source string, untrimmed. The first item's part count picks the one- or
                        ' two-column layout, as in the field-name branch. Any other count only
                        ' shows a message and leaves the earlier filter, source, display and
                        ' column settings in place.
                        If UCase(VB.Left(Trim(e.NewValue), 5)) = "LIST:" Then
                            sListStr1 = VB.Mid(Trim(e.NewValue), 6)

                            Select Case Win.EasyFC.GetSubStringN(Win.EasyFC.GetSubString(sListStr1, "|", 1), ";")
                                Case 1
                                    .Item(, "FFilterField") = "FName"
                                    .Item(, "FSrcField") = "FName"
                                    .Item(, "FDisplayField") = "FName"
                                    .Item(, "FColumnInfo") = "Name:FName;Visible:True"
                                Case 2
                                    .Item(, "FFilterField") = "FName"
                                    .Item(, "FSrcField") = "FID"
                                    .Item(, "FDisplayField") = "FName"
                                    .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FName;Visible:True"
                                Case Else
                                    MsgBox("过多或过少的列，请按F2进行详细设置！", MsgBoxStyle.Information, "提示")
                            End Select

                            .Item(, "FSourceString") = e.NewValue
                        Else
                            ' Otherwise the kind of table is read from CmbSrcTable's FType. 1 and
                            ' 4 give a code/name query on the table; 1.5 gives the detail-only
                            ' t_Item query whatever table was chosen; 2 filters by FTypeID taken
                            ' from the combo's FSrcFilter; and 3 builds a bill-number lookup,
                            ' optionally limited by bill type. Any other FType leaves the lookup
                            ' cells unchanged.
                            Select Case CmbSrcTable.Field("FType")
                                Case 1, 4
                                    .Item(, "FFilterField") = "FCode"
                                    .Item(, "FSrcField") = "FID"
                                    .Item(, "FDisplayField") = "FName"
                                    .Item(, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Order by FCode"
                                    .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FCode;Visible:True" & Chr(9) & "Name:FName;Visible:True"
                                ' This case only matches when FType equals 1.5.
                                Case 1.5
                                    .Item(, "FFilterField") = "FCode"
                                    .Item(, "FSrcField") = "FID"
                                    .Item(, "FDisplayField") = "FName"
                                    .Item(, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                    .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FCode;Visible:True" & Chr(9) & "Name:FName;Visible:True"
                                Case 2
                                    .Item(, "FFilterField") = "FCode"
                                    .Item(, "FSrcField") = "FID"
                                    .Item(, "FDisplayField") = "FName"
                                    .Item(, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Where FTypeID='" & CmbSrcTable.Field("FSrcFilter") & "' Order by FCode"
                                    .Item(, "FColumnInfo") = "Name:FID;Visible:False" & Chr(9) & "Name:FCode;Visible:True" & Chr(9) & "Name:FName;Visible:True"
                                Case 3
                                    .Item(, "FFilterField") = "FBillNo"
                                    .Item(, "FSrcField") = "FBillID"
                                    .Item(, "FDisplayField") = "FBillNo"
                                    If CmbSrcTable.Field("FSrcFilter") <> "" Then
                                        .Item(, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Where FBillType='" & CmbSrcTable.Field("FSrcFilter") & "' Order by FBillNo"
                                    Else
                                        .Item(, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Order by FBillNo"
                                    End If
                                    .Item(, "FColumnInfo") = "Name:FBillID;Visible:False" & Chr(9) & "Name:FBillNo;Visible:True"
                            End Select
                        End If
                    End If
            End Select
        End With

        ' Both flags are set after every cell change in this grid, whether or not a branch above
        ' handled the column.
        Edited = True
        SQLDefineEdited = True
    End Sub

End Class
