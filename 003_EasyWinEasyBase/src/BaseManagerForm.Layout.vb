' Fills the main grid with the auxiliary-data types from t_SubMesType that sit under a group whose
' node key starts with @. Names are translated when the user's language is not the default.
' Columns, SQL and connection are rebuilt only when CurGridID names another grid. The title, label
' tag and data load run on every call.
Imports Easy.Win.Input
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyUser

Partial Public Class BaseManagerForm
  Inherits Form

#Region " Windows Form 设计器生成的变量 "
#End Region

#Region "填充表格或树（和表格）组合的实现过程－辅助资料相关"
#Region "填充表格的实现过程"
  Private Sub FillGridAss(ByVal NodeKey As String)
    ' 标题设置
    Me.lblLeft.Text = EasyUser.GetLanguageText("Basic.Ass", "辅助资料")  '辅助资料
    With Me.Grid
      .Redraw = False
      ' When this grid is already current, the rebuild is skipped, so repeated loads keep the
      ' existing columns and SQL.
      If Me.CurGridID <> "EasyBase-t_SubMesType" Then
        ' 清除
        Me.RemoveUDFCommand()
        .Cols.Clear()
        .ShowFooter = False
        ' 列初始化
        Dim col As EasyGrid.Column
        ' FTypeID stays in the grid as a key column but is hidden under both Visible flags.
        col = .Cols.Add
        col.FieldName = "FTypeID"
        col.Visible = False
        col.Visible2 = False
        col = Nothing
        col = .Cols.Add
        col.Caption = EasyUser.GetLanguageText("Basic.frmBase.Grid.FName", "名称")
        col.FieldName = "FName"
        col = Nothing
        col = .Cols.Add
        col.Caption = EasyUser.GetLanguageText("Basic.frmBase.Grid.FComment", "备注")
        col.FieldName = "FComment"
        col = Nothing

        ' 数据源设置
        .UpdateTableName = "t_SubMesType"
        If EasyUser.IsDefaultLanguage Then
          .SourceString = "SELECT a.FTypeID,a.FName,a.FNumFormat,a.FComment FROM t_SubMesType a left outer join t_menu_tvw_group t on a.FParentID=t.FID And t.FClass='Ass' Where isnull(t.FNodeKey,'') like '@%' And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") & " ORDER BY t.FCode,a.FIndex"
        Else
          ' Uses the t_LanguageData text when a row exists and falls back to FName otherwise;
          ' single quotes in the language name are doubled so it stays one SQL literal.
          .SourceString = "SELECT  a.FTypeID,IsNull(l.FText,a.FName) as FName,a.FNumFormat,a.FComment" _
                & " FROM t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType.'+a.FTypeID And l.FLanguageName='" + Replace(EasyUser.Language, "'", "''") _
                & "' And l.FClass=1 left outer join t_menu_tvw_group t on a.FParentID=t.FID And t.FClass='Ass' where isnull(t.FNodeKey,'') like '@%'" _
                & " And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") _
                & " ORDER BY t.FCode,a.FIndex"
        End If

        .Connection = ModMain.CnnMain
      End If
      Me.lblRight.Tag = "[" & Me.lblLeft.Text & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ")

      ' 装载数据
      .Retrieve(NodeKey)
    End With
    ' 上边以上内容每次表格变化都必须执行；以下内容仅第一次执行
    '-----------------------------------------
    If Me.CurGridID <> "EasyBase-t_SubMesType" Then
      ' Set before ReadGridSetting so that the settings are read under this grid's ID rather than
      ' the previous one.
      Me.CurGridID = "EasyBase-t_SubMesType"
      Me.Grid.AutoSizeCols(False)

      ' 读取用户自定义设置
      EasyUser.ReadGridSetting(Me.Grid, Me.CurGridID)
      Me.Grid.SetFilterRow()
    End If
    ' Redraw was turned off at the start so that the rebuild and the load paint once.
    Me.Grid.Redraw = True
  End Sub
#End Region
#End Region

End Class
