''' <summary>
''' Data type helpers of the property and object builders. The type codes are those of the
''' designer tables: 1 字符, 2 数值, 3 日期, 4 逻辑, 5 备注, 6 图像, 7 文档, 8 颜色.
''' </summary>
Module ModProperty

    ''' <summary>
    ''' Display name (字符, 数值, …) to type code; the same scale as ModReportDesign.ConvertDataType.
    ''' Unknown names return 0.
    ''' </summary>
    Public Function GetDataTypeID(ByVal DataTypeName As Object) As Integer
        Return ModReportDesign.ConvertDataType(CStr(Easy.Win.EasyFC.IsNull(DataTypeName, "", "", False)))
    End Function

    ''' <summary>
    ''' Type code to display name, the reverse of GetDataTypeID. Codes without a name return "".
    ''' </summary>
    Public Function GetDataTypeName(ByVal DataTypeID As Object) As String
        Select Case Val(Easy.Win.EasyFC.IsNull(DataTypeID, 0, "", False))
            Case 1, 5
                Return "字符"
            Case 2
                Return "数值"
            Case 3
                Return "日期"
            Case 4
                Return "逻辑"
            Case 6
                Return "图像"
            Case 7
                Return "文档"
            Case 8
                Return "颜色"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Storage type name of t_ItemPropDesc/t_m_DBField (文本, 整数, 实数, 货币, 日期, 逻辑, 备注, 图像,
    ''' 文档, 颜色) to the display name GetDataTypeID takes. Memo fields are edited as text.
    ''' </summary>
    Public Function ConverDataType(ByVal DataType As Object) As String
        Select Case Trim(CStr(Easy.Win.EasyFC.IsNull(DataType, "", "", False)))
            Case "文本", "备注", "字符"
                Return "字符"
            Case "整数", "实数", "货币", "数值"
                Return "数值"
            Case "日期"
                Return "日期"
            Case "逻辑"
                Return "逻辑"
            Case "图像"
                Return "图像"
            Case "文档"
                Return "文档"
            Case "颜色"
                Return "颜色"
        End Select
        Return "字符"
    End Function

    ''' <summary>
    ''' Kind of a source table: 1 basic data (t_ItemClass or the shared item tables), 2 a table
    ''' defined in t_m_DBTable, 3 a custom table (t_CustomTable), 0 anything else.
    ''' </summary>
    Public Function GetTableNameType(ByVal TableName As Object) As Integer
        Dim Name As String = Trim(CStr(Easy.Win.EasyFC.IsNull(TableName, "", "", False)))
        If Name = "" Then Return 0
        Select Case LCase(Name)
            Case "t_item", "t_itemgroup", "t_submessage"
                Return 1
        End Select
        ' The connection runs no parameterised selects, so the name is quoted with SQLEncode.
        Name = Easy.Win.EasyFC.SQLEncode(Name)
        If Cnn.GetSingleValue("Select count(*) from t_ItemClass Where FSQLTableName='" & Name & "'") > 0 Then Return 1
        If Cnn.GetSingleValue("Select count(*) from t_m_DBTable Where FSQLTableName='" & Name & "'") > 0 Then Return 2
        If Cnn.GetSingleValue("Select count(*) from t_CustomTable Where FSQLTableName='" & Name & "'") > 0 Then Return 3
        Return 0
    End Function

End Module
