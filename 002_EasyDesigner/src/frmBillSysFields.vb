''' <summary>
''' Shows a fixed, read-only catalogue of the standard columns that a designed table can carry, with
''' each grid row giving a display name, SQL column name, data type, size, default and null rule.
''' The Load handler fills the grid from one of two hard-coded lists, chosen by the [Class] field,
''' so the caller must set [Class] before the form loads. The bill list covers bill type, red/blue
''' flag, modification stamps, four check levels, closing and copy flags. Any other [Class] value
''' gives the base-data list of entry, modification, disable and approval stamps. OK and a grid
''' double-click close the form with DialogResult.OK, while Cancel only closes it.
''' </summary>
Public Class frmBillSysFields
    ''' <summary>
    ''' Selects which list Load builds: 0 gives the bill-field list, and every other value gives the
    ''' base-data list and changes the title. Load reads it only once, so a change made after the
    ''' form has loaded does not rebuild the grid.
    ''' </summary>
    Friend [Class] As Short
    ''' <summary>
    ''' Every row is appended with Rows.Add, and nothing is cleared beforehand. The grid holds only
    ''' these rows if it starts empty and Load runs once.
    ''' </summary>
    Private Sub frmBillSysFields_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' One variable is reused for every row. Each block takes a fresh row from Rows.Add, so
        ' setting it to Nothing between blocks only drops the old reference.
        Dim Row As Easy.Win.EasyGrid.RowCollection.Row
        If [Class] = 0 Then
            ' Each block follows the same pattern: add a row, write FName, FSQLColumnName,
            ' FDataType, FSize, FDefault and FAllowNull, then release the row. Rows appear in the
            ' order the blocks run.
            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "单据类型"
            Row("FSQLColumnName", True) = "FBillType"
            Row("FDataType", True) = "文本"
            ' Only text rows get a size, 50 here. Integer, date and logic rows leave FSize empty.
            Row("FSize", True) = 50
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "红蓝字标记"
            Row("FSQLColumnName", True) = "FType"
            Row("FDataType", True) = "整数"
            Row("FSize", True) = ""
            ' This integer flag defaults to "1" and has FAllowNull 0, so a new record always gets
            ' a value for it.
            Row("FDefault", True) = "1"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "修改时间"
            Row("FSQLColumnName", True) = "FModifyDate"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "修改人"
            Row("FSQLColumnName", True) = "FModifiedBy"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "终审"
            ' Logic rows in this list default to "0" and usually have FAllowNull 0. FIsCopy
            ' further down is the exception, with FAllowNull 1.
            Row("FSQLColumnName", True) = "FCheck"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            '一审
            Row = EasyGrid1.Rows.Add
            ' Check levels 1 to 4 each get the same trio of columns: a logic flag FCheckN, a
            ' 50-character checker FCheckerN and a date FCheckDateN. The numeric suffix ties the
            ' three together, so for level 3 the trio is FCheck3, FChecker3 and FCheckDate3.
            Row("FName", True) = "一审"
            Row("FSQLColumnName", True) = "FCheck1"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "一审人"
            Row("FSQLColumnName", True) = "FChecker1"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "一审日期"
            Row("FSQLColumnName", True) = "FCheckDate1"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            '二审
            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "二审"
            Row("FSQLColumnName", True) = "FCheck2"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "二审人"
            Row("FSQLColumnName", True) = "FChecker2"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "二审日期"
            Row("FSQLColumnName", True) = "FCheckDate2"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            '三审
            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "三审"
            Row("FSQLColumnName", True) = "FCheck3"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "三审人"
            Row("FSQLColumnName", True) = "FChecker3"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "三审日期"
            Row("FSQLColumnName", True) = "FCheckDate3"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            '四审
            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "四审"
            Row("FSQLColumnName", True) = "FCheck4"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "四审人"
            Row("FSQLColumnName", True) = "FChecker4"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "四审日期"
            Row("FSQLColumnName", True) = "FCheckDate4"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing


            ' Comment columns are text with size 500, ten times the 50 used for names. Level 1 has
            ' only a comment, while levels 2 to 4 also get a FReturnN logic flag right after their
            ' comment.
            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "一审批注"
            Row("FSQLColumnName", True) = "FCheckComment1"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "500"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "二审批注"
            Row("FSQLColumnName", True) = "FCheckComment2"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "500"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "二审退回"
            Row("FSQLColumnName", True) = "FReturn2"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "三审批注"
            Row("FSQLColumnName", True) = "FCheckComment3"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "500"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "三审退回"
            Row("FSQLColumnName", True) = "FReturn3"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "四审批注"
            Row("FSQLColumnName", True) = "FCheckComment4"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "500"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "四审退回"
            Row("FSQLColumnName", True) = "FReturn4"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "关闭"
            Row("FSQLColumnName", True) = "FClosed"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 0
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            ' Unlike the other logic rows, this one has FAllowNull 1, although it still defaults
            ' to "0".
            Row("FName", True) = "复制新增"
            Row("FSQLColumnName", True) = "FIsCopy"
            Row("FDataType", True) = "逻辑"
            Row("FSize", True) = ""
            Row("FDefault", True) = "0"
            Row("FAllowNull", True) = 1
            Row = Nothing
        Else
            ' The base-data list replaces the form title. The bill list keeps whatever title the
            ' form already had.
            Me.Text = "基础资料系统字段"
            '录入时间
            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "录入时间"
            Row("FSQLColumnName", True) = "FEntryDate"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            ' Only this branch fills FDefaultValue, and only for the two entry columns. The
            ' "@DateTime" and "@LoginUserName" tokens are stored as plain text and are not
            ' resolved on this form.
            Row("FDefaultValue", True) = "@DateTime"
            Row("FAllowNull", True) = 1
            Row = Nothing
            '录入人
            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "录入人"
            Row("FSQLColumnName", True) = "FEntryBy"
            Row("FDataType", True) = "文本"
            ' As in the bill list, FSize is written here as the number 50, while the later text
            ' rows use the string "50".
            Row("FSize", True) = 50
            Row("FDefault", True) = ""
            Row("FDefaultValue", True) = "@LoginUserName"
            Row("FAllowNull", True) = 1
            Row = Nothing
            '修改时间
            Row = EasyGrid1.Rows.Add
            ' FModifyDate and FModifiedBy appear in both lists with identical settings. A change
            ' to one copy has to be repeated in the other.
            Row("FName", True) = "修改时间"
            Row("FSQLColumnName", True) = "FModifyDate"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "修改人"
            Row("FSQLColumnName", True) = "FModifiedBy"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing


            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "禁用时间"
            ' The disable stamp pairs a date with a 50-character user name, and both allow null.
            Row("FSQLColumnName", True) = "FDisabledDate"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "禁用人"
            Row("FSQLColumnName", True) = "FDisabledBy"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "审批时间"
            ' Base data has a single approval level, so FCheckDate and FChecker carry no numeric
            ' suffix and there is no logic flag, unlike the four numbered levels in the bill list.
            Row("FSQLColumnName", True) = "FCheckDate"
            Row("FDataType", True) = "日期"
            Row("FSize", True) = ""
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

            Row = EasyGrid1.Rows.Add
            Row("FName", True) = "审批人"
            Row("FSQLColumnName", True) = "FChecker"
            Row("FDataType", True) = "文本"
            Row("FSize", True) = "50"
            Row("FDefault", True) = ""
            Row("FAllowNull", True) = 1
            Row = Nothing

        End If
        ' Makes the first added row current after either branch. That is FBillType for the bill
        ' list and FEntryDate for the base-data list.
        EasyGrid1.Row = 0
    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult. When the form is shown modally, WinForms then reports
    ''' Cancel to the caller.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets OK before closing, so a modal caller can tell confirmation apart from Cancel or the
    ''' window's close box. No row data is copied out here.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' A double-click anywhere on the grid confirms just as the OK button does. It does not check
    ''' which row, if any, is current.
    ''' </summary>
    Private Sub EasyGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
