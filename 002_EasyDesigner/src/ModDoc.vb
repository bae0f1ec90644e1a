' Builds lists of the fields a designer can bind to, and cleans names for use as identifiers.
' GetSrc starts from an empty table with a fixed seven-column schema, then picks a branch by
' source type. Each branch reads template, item-class, grid or query metadata through Cnn into a
' temporary table. Rows are patched with dataset and full descriptions where needed, and imported
' into the result. CheckName is independent: it maps a set of ASCII punctuation characters to
' full-width or underscore equivalents.
Imports Easy.Win.EasyWhere

Module ModDoc
    ''' <summary>
    ''' 获得数据源可用字段
    ''' 字段格式：TableAlias,TableDesc,CaptionDesc,TableAlias.CaptionDesc,SQLFieldName,DataType,GridID
    ''' </summary>
    ''' <param name="SrcType"></param>
    ''' <param name="SrcID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSrc(ByVal SrcType As QueryTypeEnum, ByVal SrcID As String) As DataTable
        ' The schema comes from a one-row select of literals, giving five string columns and the
        ' integer FDataType and FGridID columns. The row is then cleared, so every branch imports
        ' into the same empty layout, and an unmatched source type still returns a table with
        ' columns but no rows.
        Dim dt As DataTable = Cnn.GetDataTable("Select FDataSet='',FDataSetDesc='',FFieldDesc='',FFieldFullDesc='',FFieldName='',FDataType=0,FGridID=0")
        dt.Rows.Clear()
        ' Single quotes in SrcID are doubled once here, because SrcID is spliced into quoted
        ' literals in every query below.
        SrcID = Replace(SrcID, "'", "''")
        Dim FSQL As String
        Dim dtTmp As DataTable
        Select Case SrcType
            Case QueryTypeEnum.BillBase
                ' The template name becomes the dataset description for the header and image rows.
                ' Those rows have FFieldFullDesc set in VB, while grid rows build theirs in SQL.
                Dim FDataSetDesc As String = Cnn.GetSingleValue("SELECT FTemplateName FROM t_m_form Where FTemplateID='" & SrcID & "'")
                ' Field description precedence is FDescript, then FLabelText with a trailing ASCII
                ' or full-width colon removed (label "Qty：" gives "Qty"), then, for CheckBox
                ' controls, FColumnInfo unless it is empty, else FFieldName. The bound name
                ' prefers a non-null, non-empty FDisplayField. Only FClass=0 templates match here.
                FSQL = "Select FDataSet=a.FUpdateTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=case b.FDescript when '' then case b.FLabelText when '' then case when b.FCtlClass='CheckBox' then case when b.FColumnInfo like '' then b.FFieldName else b.FColumnInfo end else b.FFieldName end else case when right(b.FLabelText,1)='：' or right(b.FLabelText,1)=':' then left(b.FLabelText,len(b.FLabelText)-1) else b.FLabelText end end else b.FDescript end,FFieldFullDesc='',FFieldName=case isnull(b.FDisplayField,'') when '' then b.FFieldName else b.FDisplayField end,b.FDataType,FGridID=-1 From t_m_form a inner join t_m_ctl_base b on a.FTemplateID=b.FTemplateID where a.FTemplateID='" & SrcID & "' and a.FClass=0 And b.FDataType<>7 And b.FFieldName<>'' Order by b.FTop,b.FLeft,b.FVisible desc"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    ' Example: template name "Order" and field description "Qty" give "Order.Qty".
                    row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                    row.Item("FDataSetDesc") = FDataSetDesc
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
                '添加图片字段
                FSQL = "Select FDataSet=a.FUpdateTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=case b.FDescript when '' then b.FFieldName else b.FDescript end,FFieldFullDesc='',b.FFieldName,FDataType=6,FGridID=-1 from t_m_form a inner join t_m_ctl_image b on a.FTemplateID=b.FTemplateID where a.FTemplateID='" & SrcID & "' And FFieldName<>'' Order by b.FTop,b.FLeft,b.FVisible desc"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                    row.Item("FDataSetDesc") = FDataSetDesc
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
                '添加单据列表
                FSQL = "Select " & _
                        "FDataSet=case when a.FUpdateTableName<>'' then a.FUpdateTableName else a.FName end," & _
                        "FDataSetDesc=case when a.FDescript<>'' then a.FDescript else a.FUpdateTableName end," & _
                        "FFieldDesc=case when b.FDescript<>'' then b.FDescript else b.FCaption end," & _
                        "FFieldFullDesc=case when a.FDescript<>'' then a.FDescript else a.FUpdateTableName end+'.'+case when b.FDescript<>'' then b.FDescript else b.FCaption end," & _
                        "b.FFieldName," & _
                        "b.FFieldType as FDataType," & _
                        "a.FGridID " & _
                        "from t_m_ctl_grid a Inner Join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID and a.FGridID=b.FGridID Where a.FTemplateID='" & SrcID & "'"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
            Case QueryTypeEnum.BillDetail
                ' For item classes the dataset description is the class FName. Properties typed
                ' '文档' are excluded, '图像' maps to 6 and every other type to 1, in FIndex order.
                ' Rows here get FGridID 0, unlike the Basic branch, which uses -1 for the same
                ' query.
                Dim FDataSetDesc As String = Cnn.GetSingleValue("SELECT FName FROM t_ItemClass Where FItemClassID='" & SrcID & "'")
                FSQL = "Select FDataSet=a.FSQLTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=b.FName,FFieldFullDesc='',FFieldName=b.FSQLColumnName,FDataType=case FDataType when '图像' then 6 else 1 end,FGridID=0 From t_ItemClass a inner join t_ItemPropDesc b on a.FItemClassID=b.FItemClassID where a.FItemClassID='" & SrcID & "' and b.FDataType<>'文档' Order by b.FIndex"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                    row.Item("FDataSetDesc") = FDataSetDesc
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
                dtTmp = Nothing
            Case QueryTypeEnum.Basic
                ' A class with FUseFreeEditForm equal to 0 is described by its property list.
                ' Otherwise its free-edit form template is read, as in the BillBase branch.
                If Cnn.GetSingleValue("Select FUseFreeEditForm from t_ItemClass Where FItemClassID='" & SrcID & "'") = 0 Then
                    Dim FDataSetDesc As String = Cnn.GetSingleValue("SELECT FName FROM t_ItemClass Where FItemClassID='" & SrcID & "'")
                    FSQL = "Select FDataSet=a.FSQLTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=b.FName,FFieldFullDesc='',FFieldName=b.FSQLColumnName,FDataType=case FDataType when '图像' then 6 else 1 end,FGridID=-1 From t_ItemClass a inner join t_ItemPropDesc b on a.FItemClassID=b.FItemClassID where a.FItemClassID='" & SrcID & "' and b.FDataType<>'文档' Order by b.FIndex"
                    dtTmp = Cnn.GetDataTable(FSQL)
                    For Each row As DataRow In dtTmp.Rows
                        row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                        row.Item("FDataSetDesc") = FDataSetDesc
                        dt.ImportRow(row)
                    Next
                    dtTmp.Dispose()
                    dtTmp = Nothing
                Else
                    ' Same three queries as BillBase, except the header-control query requires
                    ' FClass=1 instead of 0.
                    Dim FDataSetDesc As String = Cnn.GetSingleValue("SELECT FTemplateName FROM t_m_form Where FTemplateID='" & SrcID & "'")
                    FSQL = "Select FDataSet=a.FUpdateTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=case b.FDescript when '' then case b.FLabelText when '' then case when b.FCtlClass='CheckBox' then case when b.FColumnInfo like '' then b.FFieldName else b.FColumnInfo end else b.FFieldName end else case when right(b.FLabelText,1)='：' or right(b.FLabelText,1)=':' then left(b.FLabelText,len(b.FLabelText)-1) else b.FLabelText end end else b.FDescript end,FFieldFullDesc='',FFieldName=case isnull(b.FDisplayField,'') when '' then b.FFieldName else b.FDisplayField end,b.FDataType,FGridID=-1 From t_m_form a inner join t_m_ctl_base b on a.FTemplateID=b.FTemplateID where a.FTemplateID='" & SrcID & "' and a.FClass=1 And b.FDataType<>7 And b.FFieldName<>'' Order by b.FTop,b.FLeft,b.FVisible desc"
                    dtTmp = Cnn.GetDataTable(FSQL)
                    For Each row As DataRow In dtTmp.Rows
                        row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                        row.Item("FDataSetDesc") = FDataSetDesc
                        dt.ImportRow(row)
                    Next
                    dtTmp.Dispose()
                    '添加图片字段
                    FSQL = "Select FDataSet=a.FUpdateTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=case b.FDescript when '' then b.FFieldName else b.FDescript end,FFieldFullDesc='',b.FFieldName,FDataType=6,FGridID=-1 from t_m_form a inner join t_m_ctl_image b on a.FTemplateID=b.FTemplateID where a.FTemplateID='" & SrcID & "' And FFieldName<>'' Order by b.FTop,b.FLeft,b.FVisible desc"
                    dtTmp = Cnn.GetDataTable(FSQL)
                    For Each row As DataRow In dtTmp.Rows
                        row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                        row.Item("FDataSetDesc") = FDataSetDesc
                        dt.ImportRow(row)
                    Next
                    dtTmp.Dispose()
                    ' Grid columns of the free-edit template, imported without post-processing,
                    ' like the BillBase grid rows.
                    FSQL = "Select " & _
                            "FDataSet=case when a.FUpdateTableName<>'' then a.FUpdateTableName else a.FName end," & _
                            "FDataSetDesc=case when a.FDescript<>'' then a.FDescript else a.FUpdateTableName end," & _
                            "FFieldDesc=case when b.FDescript<>'' then b.FDescript else b.FCaption end," & _
                            "FFieldFullDesc=case when a.FDescript<>'' then a.FDescript else a.FUpdateTableName end+'.'+case when b.FDescript<>'' then b.FDescript else b.FCaption end," & _
                            "b.FFieldName," & _
                            "b.FFieldType as FDataType," & _
                            "a.FGridID " & _
                            "from t_m_ctl_grid a Inner Join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID and a.FGridID=b.FGridID Where a.FTemplateID='" & SrcID & "'"
                    dtTmp = Cnn.GetDataTable(FSQL)
                    For Each row As DataRow In dtTmp.Rows
                        dt.ImportRow(row)
                    Next
                    dtTmp.Dispose()
                End If
            Case QueryTypeEnum.CustomFilter
                ' Only header controls and image controls are listed for a custom filter. Grid
                ' columns are not added in this branch.
                Dim FDataSetDesc As String = Cnn.GetSingleValue("SELECT FTemplateName FROM t_m_form Where FTemplateID='" & SrcID & "'")
                FSQL = "Select FDataSet=a.FUpdateTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=case b.FDescript when '' then case b.FLabelText when '' then case when b.FCtlClass='CheckBox' then case when b.FColumnInfo like '' then b.FFieldName else b.FColumnInfo end else b.FFieldName end else case when right(b.FLabelText,1)='：' or right(b.FLabelText,1)=':' then left(b.FLabelText,len(b.FLabelText)-1) else b.FLabelText end end else b.FDescript end,FFieldFullDesc='',FFieldName=case isnull(b.FDisplayField,'') when '' then b.FFieldName else b.FDisplayField end,b.FDataType,FGridID=-1 From t_m_form a inner join t_m_ctl_base b on a.FTemplateID=b.FTemplateID where a.FTemplateID='" & SrcID & "' and a.FClass=0 And b.FDataType<>7 And b.FFieldName<>'' Order by b.FTop,b.FLeft,b.FVisible desc"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                    row.Item("FDataSetDesc") = FDataSetDesc
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
                '添加图片字段
                FSQL = "Select FDataSet=a.FUpdateTableName,FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=case b.FDescript when '' then b.FFieldName else b.FDescript end,FFieldFullDesc='',b.FFieldName,FDataType=6,FGridID=-1 from t_m_form a inner join t_m_ctl_image b on a.FTemplateID=b.FTemplateID where a.FTemplateID='" & SrcID & "' And FFieldName<>'' Order by b.FTop,b.FLeft,b.FVisible desc"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    row.Item("FFieldFullDesc") = FDataSetDesc & "." & row.Item("FFieldDesc")
                    row.Item("FDataSetDesc") = FDataSetDesc
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
            Case QueryTypeEnum.Report
                ' The dataset code for query fields is the report ID itself, already
                ' quote-doubled, while the description is the report name.
                Dim FDataSetDesc As String = Cnn.GetSingleValue("SELECT FReportName FROM t_r_main Where FReportID='" & SrcID & "'")
                ' Two pseudo-fields, @FilterDesc and @RowNo, are prepended with FIndex 0, and
                ' ORDER BY FIndex applies to the whole union. The real fields take their caption,
                ' and their alias in preference to their field name. FIndex serves only for
                ' ordering, since the result table has no FIndex column.
                FSQL = "Select FDataSet='Form',FDataSetDesc='窗体',FFieldDesc='查询条件文本',FFieldFullDesc='',FFieldName='@FilterDesc',FDataType=1,FGridID=-1,FIndex=0" & _
                        " Union All " & _
                        "Select FDataSet='Form',FDataSetDesc='窗体',FFieldDesc='行号 @RowNo',FFieldFullDesc='',FFieldName='@RowNo',FDataType=1,FGridID=-1,FIndex=0" & _
                        " Union All " & _
                        "Select FDataSet='" & SrcID & "',FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=FCaption,FFieldFullDesc='',FFieldName=case FFieldAlias when '' then FFieldName else FFieldAlias end,FDataType,FGridID=0,FIndex From t_r_sql_query_field where FQueryID='" & SrcID & "' And FQueryType=0 And FDataType<>7 And FFieldName<>'' Order by FIndex"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    ' This loop also runs over the two Form rows (FGridID -1). They keep their own
                    ' FDataSetDesc, so their full description becomes, for example, 窗体.查询条件文本.
                    If CInt(row.Item("FGridID")) <> -1 Then row.Item("FDataSetDesc") = FDataSetDesc
                    ' Query field rows get the report name here. Example: report "Sales" and
                    ' caption "Amount" give "Sales.Amount".
                    row.Item("FFieldFullDesc") = row.Item("FDataSetDesc") & "." & row.Item("FFieldDesc")
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
                dtTmp = Nothing
            Case QueryTypeEnum.CustomQuery
                ' The name lookup is limited to FQueryType=1, matching the field query below. The
                ' Report branch instead reads t_r_main and filters fields with FQueryType=0.
                Dim FDataSetDesc As String = Cnn.GetSingleValue("SELECT FQueryName FROM t_r_sql_query Where FQueryID='" & SrcID & "' And FQueryType=1")
                FSQL = "Select FDataSet='Form',FDataSetDesc='窗体',FFieldDesc='查询条件文本',FFieldFullDesc='',FFieldName='@FilterDesc',FDataType=1,FGridID=-1,FIndex=0" & _
                        " Union All " & _
                        "Select FDataSet='Form',FDataSetDesc='窗体',FFieldDesc='行号 @RowNo',FFieldFullDesc='',FFieldName='@RowNo',FDataType=1,FGridID=-1,FIndex=0" & _
                        " Union All " & _
                        "Select FDataSet='" & SrcID & "',FDataSetDesc='" & Replace(FDataSetDesc, "'", "''") & "',FFieldDesc=FCaption,FFieldFullDesc='',FFieldName=case FFieldAlias when '' then FFieldName else FFieldAlias end,FDataType,FGridID=0,FIndex From t_r_sql_query_field where FQueryID='" & SrcID & "' And FQueryType=1 And FDataType<>7 And FFieldName<>'' Order by FIndex"
                dtTmp = Cnn.GetDataTable(FSQL)
                For Each row As DataRow In dtTmp.Rows
                    ' As in the Report branch, only non-Form rows take the query name as their
                    ' dataset description.
                    If CInt(row.Item("FGridID")) <> -1 Then row.Item("FDataSetDesc") = FDataSetDesc
                    row.Item("FFieldFullDesc") = row.Item("FDataSetDesc") & "." & row.Item("FFieldDesc")
                    dt.ImportRow(row)
                Next
                dtTmp.Dispose()
                dtTmp = Nothing
        End Select
        Return dt
    End Function
    ''' <summary>
    ''' 检测并替换名称中的非法字符
    ''' </summary>
    ''' <param name="src"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckName(ByVal src As String) As String
        ' Replacements run in sequence. No replacement yields a character that a later line
        ' replaces, so order does not change the result. "[" and "]" become full-width angle
        ' brackets, not full-width square brackets.
        src = src.Replace("^", "＾")
        ' Slash and dot both become underscores, so "a/b.c" returns "a_b_c".
        src = src.Replace("/", "_")
        src = src.Replace("*", "＊")
        src = src.Replace("?", "？")
        ' A double quote becomes a single quote, which this function leaves in the returned name.
        src = src.Replace("""", "'")
        src = src.Replace("<", "＜")
        src = src.Replace(">", "＞")
        src = src.Replace(":", "：")
        src = src.Replace("|", "｜")
        src = src.Replace("[", "＜")
        src = src.Replace("]", "＞")
        src = src.Replace("&", "＆")
        src = src.Replace("!", "！")
        src = src.Replace("@", "＠")
        src = src.Replace("%", "％")
        src = src.Replace("`", "·")
        src = src.Replace("#", "＃")
        src = src.Replace("(", "（")
        src = src.Replace(")", "）")
        src = src.Replace("-", "－")
        src = src.Replace("+", "＋")
        src = src.Replace(".", "_")
        Return src
    End Function
End Module
