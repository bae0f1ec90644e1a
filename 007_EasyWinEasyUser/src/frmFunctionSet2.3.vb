Imports Easy.Win.Input

Partial Friend Class frmFunctionSet2
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码"

#End Region

#Region " 可用用户和用户组 "


    Private Sub tvwModule_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwModule.AfterSelect
        tvwModule.Tag = "set"
        Dim sAble As String
        Select Case True

#Region "基础资料按钮"
            Case e.Node.Name = "BasicView"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicAdd"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FAddableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicEdit"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicLogicDel"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FLogicDelableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicDelete"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDelableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicCheck"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FCheckableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicUnCheck"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FUnCheckableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")

            Case e.Node.Name = "BasicGroupAdd"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FGroupAddableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicGroupEdit"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FGroupEditableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicGroupDel"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FGroupDelableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")

            Case Microsoft.VisualBasic.Left(e.Node.Name, 15) = "BasicFieldView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_ItemPropDesc Where FItemClassID='" & e.Node.Tag & "'" & " And FSQLColumnName='" & Mid(e.Node.Name, 16) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 15) = "BasicFieldEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_ItemPropDesc Where FItemClassID='" & e.Node.Tag & "'" & " And FSQLColumnName='" & Mid(e.Node.Name, 16) & "'")

            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "BasicDataView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from " & GetSubString(e.Node.Tag, vbTab, 2) & " Where FID=" & Val(Mid(e.Node.Name, 15)))

            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "BasicCommand0:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_ItemCommand Where FItemClassID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 15) & "' And FForm=0")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "BasicCommand1:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_ItemCommand Where FItemClassID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 15) & "' And FForm=1")
#End Region
#Region "直接组装"
            Case e.Node.Name = "AssView"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssAdd"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FAddableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssEdit"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssLogicDel"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FLogicDelableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssDelete"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDelableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")

            Case e.Node.Name = "BillView"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_form Where FTemplateID='" & e.Node.Tag & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 12) = "BillCommand:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_m_Command Where FTemplateID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 13) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 11) = "BillButton:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_m_ctl_button Where FTemplateID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 12) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseObjView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_base Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseObjEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_base Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseImgView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_image Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseImgEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_image Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")

            Case Microsoft.VisualBasic.Left(e.Node.Name, 13) = "BillGridView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_grid Where FTemplateID='" & e.Node.Tag & "' And FGridID=" & Mid(e.Node.Name, 14))
            Case Microsoft.VisualBasic.Left(e.Node.Name, 13) = "BillGridEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_grid Where FTemplateID='" & e.Node.Tag & "' And FGridID=" & Mid(e.Node.Name, 14))
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillGridColView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_gridcol Where FTemplateID='" & GetSubString(e.Node.Tag, vbTab, 1) & "' And FGridID=" & Mid(e.Node.Name, 17) & " And FFieldName='" & GetSubString(e.Node.Tag, vbTab, 2) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillGridColEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_gridcol Where FTemplateID='" & GetSubString(e.Node.Tag, vbTab, 1) & "' And FGridID=" & Mid(e.Node.Name, 17) & " And FFieldName='" & GetSubString(e.Node.Tag, vbTab, 2) & "'")
#End Region
#Region "报表"
            Case e.Node.Name = "ReportView"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_main Where FReportID='" & e.Node.Tag & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "ReportColView:" '报表ID+vbtab&过程返回表名为数字+指定记录字段+列集合编号
                Dim sReportID As String = GetSubString(e.Node.Tag, vbTab, 1) '报表ID
                Dim sComesFrom As String = GetSubString(e.Node.Tag, vbTab, 2)
                If sComesFrom = "0" Then
                    sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_sql_query_field Where FQueryID='" & sReportID & "' And FIndex=" & Mid(e.Node.Name, 15) & " And FQueryType=0")
                ElseIf sComesFrom = "1" Then
                    '过程的返回表是存储过程返回值，返回表名为基础表名
                    sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_sp_colset Where FReportID='" & sReportID & "' And FFieldName='" & Mid(e.Node.Name, 15) & "'")
                ElseIf sComesFrom = "2" Then
                    sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_ud_grid_col Where FReportID='" & sReportID & "' And FFieldName='" & Mid(e.Node.Name, 15) & "'")
                End If
#End Region
            Case e.Node.Name = "CustomFunction"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FAbleUsers,'') from t_CustomFunctions Where FID=" & Val(e.Node.Tag))
            Case Else
                tvwModule.Tag = ""
        End Select

        '可用用户
        lstAbleUsers.Clear()
        lstAbleGroups.Clear()
        If sAble <> "" Then
            Dim sUserIDs As String = GetSubString(sAble, ";", 1)
            Dim dt As DataTable
            If sUserIDs <> "" Then
                dt = m_Cnn.GetDataTable("Select a.FID,FUserName=a.FUserName+case when not e.FName is null and a.FUserName<>e.FName then '['+e.FName+']' else '' end from t_User a left outer join t_Employee e on a.FEmpID=e.FID Where a.FID In (" & sUserIDs & ")" & " Order by a.FID")
                For Each theRow As DataRow In dt.Rows
                    lstAbleUsers.AddItem(theRow.Item("FUserName"), theRow.Item("FID"))
                Next
                dt.Dispose()
                dt = Nothing
            End If
            sUserIDs = GetSubString(sAble, ";", 2)
            If sUserIDs <> "" Then
                dt = m_Cnn.GetDataTable("Select FID,FFullName from t_UserGroup Where FID In (" & sUserIDs & ")" & " Order By FIndex,FID")
                For Each theRow As DataRow In dt.Rows
                    lstAbleGroups.AddItem(theRow.Item("FFullName"), theRow.Item("FID"))
                Next
                dt.Dispose()
                dt = Nothing
            End If
        End If
    End Sub
#End Region

End Class
