Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.Input
Imports Xunit

' Easy.Win (parts 009, 010, 012, 013): the input controls and the grid that every form places.
Public Class EasyWinTests

    ''' <summary>
    ''' Gives the shown form about twenty short rounds (roughly 100 ms) to work through its queued
    ''' window messages, so that showing, focus changes and the drop-down opening have taken effect
    ''' before a test checks them.
    ''' </summary>
    Friend Shared Sub Pump()
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub

    ''' <summary>
    ''' Builds the three-row source that both filled controls read: FID holds the values 1 to 3 and
    ''' FName holds the names.
    ''' </summary>
    Private Shared Function Fruits() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("FID", GetType(Integer))
        dt.Columns.Add("FName", GetType(String))
        dt.Rows.Add(1, "Apple")
        dt.Rows.Add(2, "Pear")
        dt.Rows.Add(3, "Plum")
        Return dt
    End Function

    <Fact>
    Public Sub ComboBoxPickFromItsListSetsValueAndRaisesValueChanged()
        Using f As New Form
            Dim cb As New EasyComboBox
            cb.TextField = "FName"
            cb.ValueField = "FID"
            f.Controls.Add(cb)
            Dim events As New List(Of String)
            ' Records each NewValue as a string, so the test can check both what was raised and
            ' how many times.
            AddHandler cb.ValueChanged, Sub(s, e) events.Add(CStr(e.NewValue))
            cb.Fill(Fruits())
            f.Show()
            Pump()

            cb.OpenDropDown()
            Pump()
            ' The drop-down is a separate top-level form, so it is found among the open forms, and
            ' Single also checks that exactly one is open.
            Dim dd As Form = Application.OpenForms.OfType(Of EasyComboBoxDropDownForm)().Single()
            ' The list grid is read by reflection, with both public and non-public flags, so the
            ' test works whatever the property's visibility.
            Dim list = CType(dd.GetType.GetProperty("FlexGrid1", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(dd, Nothing), C1.Win.C1FlexGrid.C1FlexGrid)
            ' The three fruits come with one more row ahead of them, so row 2 is the second fruit,
            ' Pear, whose FID is 2.
            Assert.Equal(4, list.Rows.Count)
            list.Row = 2
            ' Calls the grid's protected OnClick to stand in for a mouse click on the selected
            ' row.
            list.GetType.GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, New Object() {EventArgs.Empty})
            Pump()

            ' One click closes the drop-down, copies FID and FName into Value and Text, and raises
            ' ValueChanged exactly once.
            Assert.False(dd.Visible)
            Assert.Equal("2", CStr(cb.Value))
            Assert.Equal("Pear", cb.Text)
            Assert.Equal({"2"}, events.ToArray())

            ' a typed name is looked up when the box is left; an unknown one is refused
            Dim other As New TextBox
            f.Controls.Add(other)
            ' Focusing the box and then another control makes the box be left, which starts the
            ' lookup of the typed name.
            cb.TextBox.Focus() : Pump()
            cb.TextBox.Text = "Kiwi"
            other.Focus() : Pump()
            ' Kiwi matches no FName, so DataError is set and the earlier value 2 is kept.
            Assert.True(cb.DataError)
            Assert.Equal("2", CStr(cb.Value))
        End Using
    End Sub

    <Fact>
    Public Sub GridEditMarksTheRowModified()
        Using f As New Form
            Dim g As New EasyGrid
            f.Controls.Add(g)
            With g.Cols.Add
                .Name = "FID" : .FieldName = "FID" : .FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
            End With
            With g.Cols.Add
                .Name = "FName" : .FieldName = "FName" : .FieldType = EasyGrid.Column.FieldTypeEnum.String
            End With
            Dim changed As String = ""
            AddHandler g.ItemChanged, Sub(s, e) changed = e.Row & "," & e.Col
            g.Fill(Fruits())
            f.Show()
            Pump()

            ' Unlike the drop-down list, this grid holds exactly the three data rows.
            Assert.Equal(3, g.Rows.Count)
            Assert.Equal(EasyGrid.ModifiedStateEnum.NotModified, g.ItemState(1, 1))
            ' The search starts after the given index, so passing -1 covers every row, and -1
            ' comes back when no row is modified.
            Assert.Equal(-1, g.GetNextModified(-1))
            ' FName was added second, so it is column 1; setting it by name marks cell (1,1) and
            ' raises ItemChanged with that row and column.
            g.Item(1, "FName") = "Pear2"
            Assert.Equal(EasyGrid.ModifiedStateEnum.DataModified, g.ItemState(1, 1))
            Assert.Equal(1, g.GetNextModified(-1))
            Assert.Equal("1,1", changed)
        End Using
    End Sub

    ' A name with an apostrophe, looked up through the quoted "@" of the grid's source, finds its row.
    <Fact>
    Public Sub GridRetrieveFindsANameWithAnApostrophe()
        ' An in-memory SQLite database lasts only as long as its connection, so AlwaysOpen keeps
        ' the table alive between calls.
        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        Cnn.ConnectionString = "Data Source=:memory:"
        Cnn.Execute("create table t_Name (FID int, FName varchar(50))")
        ' The doubled quote stores O'Brien with its apostrophe.
        Cnn.Execute("insert into t_Name values (1, 'O''Brien')")
        Using g As New EasyGrid
            g.Connection = Cnn
            ' The '@' inside the quotes takes Retrieve's argument, and the returned count of 1
            ' shows the apostrophe did not break the query.
            g.SourceString = "Select FID,FName from t_Name Where FName='@'"
            Assert.Equal(1, g.Retrieve("O'Brien"))
        End Using
        Cnn.Dispose()
    End Sub

    ' Rows cleared from a grid are deleted from its table by the next Update.
    <Fact>
    Public Sub GridUpdateDeletesTheRowsThatClearRemoved()
        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        Cnn.ConnectionString = "Data Source=:memory:"
        Cnn.Execute("create table t_Fruit (FID int primary key, FName varchar(50))")
        Cnn.Execute("insert into t_Fruit values (1, 'Apple')")
        Cnn.Execute("insert into t_Fruit values (2, 'Pear')")
        Using g As New EasyGrid
            g.Connection = Cnn
            With g.Cols.Add
                ' DBKey marks FID as the key column for the rows that Update writes to t_Fruit.
                .Name = "FID" : .FieldName = "FID" : .FieldType = EasyGrid.Column.FieldTypeEnum.Numeric : .DBKey = True
            End With
            With g.Cols.Add
                .Name = "FName" : .FieldName = "FName" : .FieldType = EasyGrid.Column.FieldTypeEnum.String
            End With
            g.SourceString = "Select FID,FName from t_Fruit"
            g.UpdateTableName = "t_Fruit"
            Assert.Equal(2, g.Retrieve())
            ' Clearing removes both retrieved rows, so the next Update has two deletions to send.
            g.Rows.Clear()
            ' inside an open transaction Update throws its errors instead of showing them
            Cnn.BeginTrans()
            Assert.True(g.Update())
            Cnn.CommitTrans()
        End Using
        Assert.Equal(0, CInt(Cnn.GetSingleValue("select count(*) from t_Fruit")))
        Cnn.Dispose()
    End Sub

    <Fact>
    Public Sub EvaluateComputesTheExpressionsThatReportsBuild()
        ' Multiplication binds first, giving 1+6=7 and not 9.
        Assert.Equal("7", CStr(EasyFC.Evaluate("1+2*3")))
    End Sub

    <Fact>
    Public Sub ToRMBKeepsTheYuanOfAnAmountWithZeroTenths()
        ' The amount has no tenths, and the expected text marks that empty place with a zero
        ' between the yuan and the fen.
        Assert.Equal("伍圆零伍分", EasyFC.ToRMB(5.05))
    End Sub

End Class
