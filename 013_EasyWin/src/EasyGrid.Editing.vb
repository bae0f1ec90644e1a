' Handles cell editing, navigation and check states for EasyGrid, which sits over a C1FlexGrid.
' Grid-level indexes become flex indexes by adding Rows.Fixed to the row and 1 to the column.
' StartEditing checks that the cell is editable, raises BeforeEdit, loads the column's optional
' editor by field type and opens the flex editor. FinishEditing writes the editor text back to the
' primary buffer. Two shared flags link them: _C1Processing makes FinishEditing do nothing while
' StartEditing runs, and _UserEditorEditing, set by the editor change handlers, decides whether
' FinishEditing writes anything; document and color editors write through their own ValueChanged
' handlers instead.
Option Explicit On 

Imports System
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports Easy.Win.DB
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl
#Region "Member Variables"
#End Region
#Region "StartEditing"
    Public Overloads Function StartEditing() As Boolean
        Return StartEditing(Row, Col)
    End Function
    Public Overloads Function StartEditing(ByVal Row As Integer, ByVal Col As Integer) As Boolean
        ' Editing opens only if the flex grid, the column and the row all allow it and the column
        ' is visible. A ComboList of "..." is excluded. If any check fails, or BeforeEdit is
        ' cancelled, the function returns False, the default value.
        If C1FlexGrid.AllowEditing AndAlso m_Cols(Col).AllowEditing AndAlso m_Cols(Col).Visible AndAlso m_Rows(Row).AllowEditing AndAlso m_Cols(Col).ComboList <> "..." Then
            Dim oRowColEventArgs As New RowColEventArgs
            With oRowColEventArgs
                .m_Row = Row
                .m_Col = Col
            End With
            RaiseEvent BeforeEdit(Me, oRowColEventArgs)
            If oRowColEventArgs.Cancel Then
                oRowColEventArgs = Nothing
            Else
                oRowColEventArgs = Nothing
                ' While this flag is set, FinishEditing returns True at once. Anything it triggers
                ' during setup therefore cannot write a half-loaded editor back into the buffer.
                _C1Processing = True
                ' The editor is late-bound, so the members used below (Text, Value, UserFileName,
                ' CommandLinks) are resolved at run time against whatever control the column
                ' holds.
                Dim UserEditor As Object = m_Cols(Col).Editor
                With m_Cols(Col)
                    Select Case .FieldType
                        Case Column.FieldTypeEnum.String, Column.FieldTypeEnum.Date
                            BeforeEditCellValue = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                            If Not UserEditor Is Nothing Then
                                UserEditor.Text = BeforeEditCellValue
                                ' Setting Text can raise TextChanged, which sets the flag to True.
                                ' Resetting it afterwards makes only the user's own changes count
                                ' as edits in FinishEditing.
                                _UserEditorEditing = False
                            End If
                            C1FlexGrid.StartEditing()
                        Case Column.FieldTypeEnum.Numeric
                            ' Wenn Numerisch % Darstellung geht Multiply by 100
                            If m_Cols(Col).EditMask = "%" Then
                                ' For a percent mask the stored fraction is shown scaled. For
                                ' example, 0.25 is put into the flex cell as 25, so the user edits
                                ' 25 rather than 0.25.
                                BeforeEditCellValue = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) * 100
                                C1FlexGrid.Item(Row + C1FlexGrid.Rows.Fixed, Col + 1) = BeforeEditCellValue
                            Else
                                BeforeEditCellValue = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                            End If
                            If Not UserEditor Is Nothing Then
                                UserEditor.Text = BeforeEditCellValue
                                _UserEditorEditing = False
                            End If
                            C1FlexGrid.StartEditing()
                        Case Column.FieldTypeEnum.Object
                            BeforeEditCellValue = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                            If Not UserEditor Is Nothing Then
                                UserEditor.Text = BeforeEditCellValue
                                _UserEditorEditing = False
                            End If
                            ' A cell that carries a checkbox is toggled by the flex grid itself,
                            ' so the text editor is opened only when the cell has no check state.
                            If C1FlexGrid.GetCellCheck(Row + C1FlexGrid.Rows.Fixed, Col + 1) = C1.Win.C1FlexGrid.CheckEnum.None Then
                                C1FlexGrid.StartEditing()
                            End If
                        ' No flex editor is opened for Boolean columns; the value is only recorded
                        ' and preloaded into the user editor.
                        Case Column.FieldTypeEnum.Boolean
                            BeforeEditCellValue = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                            If Not UserEditor Is Nothing Then
                                UserEditor.Text = BeforeEditCellValue
                                _UserEditorEditing = False
                            End If
                        Case Column.FieldTypeEnum.Document
                            BeforeEditCellValue = ItemDisplay(Row, Col)
                            If Not UserEditor Is Nothing Then
                                ' The document content comes from the EasyGridCell's UserData when
                                ' present, otherwise from the flex cell's own user data.
                                If Me.Cell(Row, Col).UserData Is Nothing Then
                                    UserEditor.Value(False) = C1FlexGrid.GetUserData(Row + C1FlexGrid.Rows.Fixed, Col + 1)
                                Else
                                    UserEditor.Value(False) = Me.Cell(Row, Col).UserData
                                End If
                                ' When the column names a field that stores the user's file name,
                                ' that field of the same row is loaded into the editor; otherwise
                                ' the name is cleared.
                                If UserEditor.DB_UserFileNameStoreField <> "" Then
                                    UserEditor.UserFileName = Item(CObj(Row), UserEditor.DB_UserFileNameStoreField, BufferNameEnum.PrimaryBuffer, True)
                                Else
                                    UserEditor.UserFileName = ""
                                End If
                                UserEditor.ReadOnly = False
                                _UserEditorEditing = False
                            End If
                            C1FlexGrid.StartEditing()
                        Case Column.FieldTypeEnum.Image
                            If Not UserEditor Is Nothing Then
                                UserEditor.BackgroundImage = C1FlexGrid.GetCellImage(Row + C1FlexGrid.Rows.Fixed, Col + 1)
                                Dim oFlexCellStyle As C1.Win.C1FlexGrid.CellStyle = C1FlexGrid.GetCellStyle(Row + C1FlexGrid.Rows.Fixed, Col + 1)
                                Dim iImageAlign As C1.Win.C1FlexGrid.ImageAlignEnum
                                ' The cell's own style sets the image alignment when it has one;
                                ' otherwise the flex column's alignment is used. Scale, Stretch
                                ' and CenterCenter map to Zoom, Stretch and Center; every other
                                ' alignment shows the image unscaled.
                                If oFlexCellStyle Is Nothing Then
                                    iImageAlign = C1FlexGrid.Cols(Col + 1).ImageAlign
                                Else
                                    iImageAlign = oFlexCellStyle.ImageAlign
                                End If
                                Select Case iImageAlign
                                    Case ImageAlignEnum.Scale
                                        UserEditor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
                                    Case ImageAlignEnum.Stretch
                                        UserEditor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
                                    Case ImageAlignEnum.CenterCenter
                                        UserEditor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
                                    Case Else
                                        UserEditor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
                                End Select
                                UserEditor.CommandLinks(0).Command.Visible = True
                                UserEditor.CommandLinks(1).Command.Visible = True
                            End If
                            C1FlexGrid.StartEditing()
                        Case Column.FieldTypeEnum.Color
                            BeforeEditCellValue = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                            If Not UserEditor Is Nothing Then
                                ' Color editors take Value instead of Text, and the edit flag is
                                ' not reset here; EasyColor_ValueChanged writes the color itself.
                                UserEditor.Value = BeforeEditCellValue
                            End If
                            C1FlexGrid.StartEditing()
                        Case Else
                            BeforeEditCellValue = Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True)
                            If Not UserEditor Is Nothing Then
                                UserEditor.Text = BeforeEditCellValue
                                _UserEditorEditing = False
                            End If
                            C1FlexGrid.StartEditing()
                    End Select
                    ' A plain TextBox editor gets its whole text selected, so the first key typed
                    ' replaces the old value.
                    If TypeOf (C1FlexGrid.Editor) Is System.Windows.Forms.TextBox Then
                        'Select Text
                        CType(C1FlexGrid.Editor, System.Windows.Forms.TextBox).SelectAll()
                    End If
                End With
                StartEditing = True
                _C1Processing = False
            End If
        End If
    End Function
#End Region
#Region "FinishEditing"
    Public Function FinishEditing() As Boolean
        FinishEditing = True
        If _C1Processing Then Exit Function

        ' The flex editor is closed whenever the current cell is editable, even when no user
        ' editor value is written back.
        If Me.Row >= 0 And Me.Col >= 0 AndAlso C1FlexGrid.AllowEditing AndAlso m_Cols(Col).AllowEditing AndAlso m_Rows(Row).AllowEditing Then
            Dim UserEditor As Object = m_Cols(Col).Editor
            ' The text is written back only after a real change. Document and color editors are
            ' skipped because their ValueChanged handlers have already stored the value.
            If Not UserEditor Is Nothing AndAlso _UserEditorEditing AndAlso Not TypeOf UserEditor Is Input.EasyDocument AndAlso Not TypeOf UserEditor Is Input.EasyColor Then
                ' A combo looks its typed text up first: a refused text is not written.
                If TypeOf UserEditor Is Input.EasyComboBox Then UserEditor.FinishEditing()
                Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = UserEditor.Text
            End If
            C1FlexGrid.FinishEditing()
            If TypeOf UserEditor Is Easy.Win.Input.EasyComboBox Then
                ' Combo errors add up in m_ItemError by Or, so one failed lookup stays recorded
                ' until m_ItemError is cleared elsewhere. A combo data error also makes this
                ' function return False.
                m_ItemError = m_ItemError Or UserEditor.DataError
                Return Not UserEditor.DataError
            End If
        End If
    End Function
#End Region
#Region "Cell Navigation Methods"
    Public Function ScrollToRow(ByVal Row As Integer) As Integer
        With C1FlexGrid
            ' Out-of-range rows leave the selection alone and return 0, the Integer default. For
            ' example, ScrollNextRow on the last row passes Count and gets 0 back.
            If Row >= 0 And Row < m_Rows.Count Then
                SetCellFocus(Row, Col)
                Return Row
            End If
        End With
    End Function
    Public Function ScrollNextRow() As Integer
        Return ScrollToRow(Row + 1)
    End Function
    Public Function ScrollPriorRow() As Integer
        Return ScrollToRow(Row - 1)
    End Function
    Public Function SetCellFocus(ByVal Row As Integer, ByVal Col As Integer) As Boolean
        'Movement of the currently selected cell with autoscroll
        With C1FlexGrid
            ' Grid rows and columns are moved past the fixed header rows and the flex column 0
            ' before they are assigned to the flex grid.
            .Row = Row + .Rows.Fixed
            .Col = Col + 1
            .Focus()
        End With
        Return ShowCell(Row, Col)
    End Function
    Public Function SetCellFocus(ByVal Row As Integer, ByVal ColName As String) As Boolean
        'Overloaded to allow the method to be used with c1FlexGridl column names
        Return SetCellFocus(Row, m_Cols.IndexOf(ColName, True))
    End Function
    Public Function ShowCell(ByVal Row As Integer, ByVal Col As Integer) As Boolean
        With C1FlexGrid
            ' Rows not yet present in the flex grid are skipped silently, and the function still
            ' returns True.
            If Row + .Rows.Fixed < .Rows.Count Then
                .ShowCell(Row + .Rows.Fixed, Col + 1)
                ' The loop runs TailRow + 1 times and scrolls one row each time the target row's
                ' bottom still reaches into the visible footer. For example, a rect bottom of 380,
                ' a row height of 20, a grid height of 400 and a visible 30-pixel footer give 400
                ' > 370, so TopRow goes up by one. The rect is measured again after each scroll.
                For i As Integer = 0 To m_Rows.TailRow
                    If .GetCellRect(Row + .Rows.Fixed, 0).Bottom + .Rows(Row + .Rows.Fixed).HeightDisplay > .Height - IIf(C1FooterGrid.Visible, C1FooterGrid.Height, 0) Then
                        .TopRow += 1
                    End If
                Next i
            End If
        End With

        ShowCell = True
    End Function
    Public Function ShowCell(ByVal Row As Integer, ByVal ColName As String) As Boolean
        'Overloaded to allow the method to be used with column names
        Return ShowCell(Row, m_Cols.IndexOf(ColName, True))
    End Function
#End Region
#Region "c1FlexGrid checked / unchecked Steuerung"
    Public Sub SetCellCheck(ByVal Row As Integer, ByVal Col As Integer, ByVal check As C1.Win.C1FlexGrid.CheckEnum)
        ' Check state lives only in the flex grid, so the grid indexes are offset the same way as
        ' in SetCellFocus.
        C1FlexGrid.SetCellCheck(Row + C1FlexGrid.Rows.Fixed, Col + 1, check)
    End Sub
    Public Sub SetCellCheck(ByVal Row As Integer, ByVal ColName As String, ByVal check As C1.Win.C1FlexGrid.CheckEnum)
        SetCellCheck(Row, m_Cols.IndexOf(ColName, True), check)
    End Sub
    Public Function GetCellCheck(ByVal Row As Integer, ByVal Col As Integer) As C1.Win.C1FlexGrid.CheckEnum
        Return C1FlexGrid.GetCellCheck(Row + C1FlexGrid.Rows.Fixed, Col + 1)
    End Function
    Public Function GetCellCheck(ByVal Row As Integer, ByVal ColName As String) As C1.Win.C1FlexGrid.CheckEnum
        Return GetCellCheck(Row, m_Cols.IndexOf(ColName, True))
    End Function
#End Region
#Region "Wird für das Abspeichern von False und True Spalten verwendet"
    Public ReadOnly Property Cell(ByVal Row As Integer, ByVal Col As Integer) As EasyGridCell
        Get
            ' Each access builds a new EasyGridCell bound to this grid, row and column. The cell
            ' object is not cached between calls.
            Return New EasyGridCell(Me, Row, Col)
        End Get
    End Property
    Public ReadOnly Property Cell(ByVal Row As Integer, ByVal ColName As String) As EasyGridCell
        Get
            Return New EasyGridCell(Me, Row, m_Cols.IndexOf(ColName, True))
        End Get
    End Property
#End Region
#Region "Private User Controls Events"
    Private Sub UserEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            ' Enter moves to the next editable cell. Up and Down change Row only within 0 to Count
            ' - 1.
            Case Keys.Enter 'Return
                'Move next Edit Cell
                SetNextCellFocus()
            Case Keys.Up
                If Row > 0 Then Row -= 1
            Case Keys.Down
                If Row < m_Rows.Count - 1 Then Row += 1
            Case Keys.Left
                ' Left leaves the column only when the caret is at the start of the text. It walks
                ' to the nearest visible column on the left: with Col 3, column 2 hidden and
                ' column 1 visible, it lands on 1. If columns 0 to 2 are all hidden, it returns to
                ' 3.
                If sender.TextBox.SelectionStart = 0 Then
                    Dim OldCol As Integer = Col
                    While Col > 0
                        Col -= 1
                        If m_Cols(Col).Visible Then Exit While
                    End While
                    If Not m_Cols(Col).Visible Then Col = OldCol
                End If
            Case Keys.Right
                ' Right mirrors Left. It moves only when the caret is after the last character and
                ' skips hidden columns up to the last one.
                If sender.TextBox.SelectionStart = sender.TextBox.TextLength Then
                    Dim OldCol As Integer = Col
                    While Col < m_Cols.Count - 1
                        Col += 1
                        If m_Cols(Col).Visible Then Exit While
                    End While
                    If Not m_Cols(Col).Visible Then Col = OldCol
                End If
        End Select
    End Sub
    Private Sub UserEditor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _UserEditorEditing = True
    End Sub
    Private Sub UserEditor_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        _UserEditorEditing = True
        ' Only combo box changes raise ChangeEdit; other editors just mark the cell as edited.
        If TypeOf sender Is Input.EasyComboBox Then
            RaiseEvent ChangeEdit(Me, New System.EventArgs)
        End If
    End Sub
    Private Sub EasyDocument_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        _UserEditorEditing = True
        ' Row and Col are captured first, because the loop below writes to following rows without
        ' moving the current cell.
        Dim iCol As Integer = Col
        With m_Cols(iCol)
            If .FieldType = Column.FieldTypeEnum.Document Then
                Dim iRow As Integer = Row
                Me.SetDocumentValue(iRow, iCol, DirectCast(sender, Input.EasyDocument))
                ' Single selection, or a multi-selection of at most one file, stops after the
                ' current row. Each further file goes into the next row, and past the last row the
                ' index becomes whatever m_Rows.Insert returns.
                If Not CType(sender, Input.EasyDocument).MultiSel OrElse CType(sender, Input.EasyDocument).OpenFileNames Is Nothing OrElse CType(sender, Input.EasyDocument).OpenFileNames.Length <= 1 Then Exit Sub
                For i As Integer = 1 To CType(sender, Input.EasyDocument).OpenFileNames.Length - 1
                    iRow += 1
                    If iRow = m_Rows.Count Then iRow = m_Rows.Insert
                    ' A file that SetFileValue rejects leaves its row untouched, but iRow has
                    ' already moved on, so the files after it keep their own rows.
                    If Not CType(sender, Input.EasyDocument).SetFileValue(CType(sender, Input.EasyDocument).OpenFileNames(i)) Then Continue For
                    SetDocumentValue(iRow, iCol, DirectCast(sender, Input.EasyDocument))
                Next
            End If
        End With
    End Sub
    Private Sub SetDocumentValue(ByVal Row As Integer, ByVal Col As Integer, ByVal sender As Input.EasyDocument)
        With Me
            ' The editor's display text goes straight into the flex cell, bypassing the buffer.
            .C1FlexGrid.Item(Row + .C1FlexGrid.Rows.Fixed, Col + 1) = sender.Text
            If sender.DB_UserFileNameStoreField <> "" Then
                .Item(Row, sender.DB_UserFileNameStoreField, BufferNameEnum.PrimaryBuffer, True) = sender.UserFileName
            End If
            ' Non-standard editor types keep the content in the cell's UserData. The buffer then
            ' holds "" when there is no content, or "temp" plus the file extension; for example,
            ' "report.pdf" becomes "temp.pdf". Standard editors store the value itself in the
            ' buffer.
            If m_Cols(Col).DB_EditorType <> Column.EditorTypeEnum.Standard Then
                If sender.Value(True) Is Nothing Then
                    Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = ""
                Else
                    Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = "temp" & System.IO.Path.GetExtension(sender.UserFileName)
                End If
                .Cell(Row, Col).UserData = sender.Value(True)
            Else
                Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = sender.Value(True)
            End If
        End With
    End Sub

    Private Sub EasyColor_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        _UserEditorEditing = True
        ' The chosen color is written to the current cell at once, which is why FinishEditing
        ' skips EasyColor editors.
        Me.Item(Row, Col, BufferNameEnum.PrimaryBuffer, True) = e.NewValue
    End Sub

#End Region
#Region "ExtendCols"
    Overloads Property ExtendCols(Optional ByVal SetCol As Boolean = False) As Boolean
        Get
            ExtendCols = m_ExtendCols
        End Get
        Set(ByVal Value As Boolean)
            ' ExtendCol(True) runs only when the value actually changes, unless SetCol forces it
            ' to run again with an unchanged value.
            If m_ExtendCols <> Value OrElse SetCol Then
                m_ExtendCols = Value
                ExtendCol(True)
            End If
        End Set
    End Property
    Overloads Property ExtendColName(Optional ByVal SetCol As Boolean = False) As String
        Get
            ExtendColName = m_ExtendColName
        End Get
        Set(ByVal Value As String)
            If m_ExtendColName <> Value OrElse SetCol Then
                m_ExtendColName = Value
                ' A new column name is applied at once only while column extending is switched on;
                ' otherwise it is just stored for later.
                If m_ExtendCols Then ExtendCol(True)
            End If
        End Set
    End Property
#End Region
End Class
