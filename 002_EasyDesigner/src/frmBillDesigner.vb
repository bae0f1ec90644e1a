Imports Easy.Win
Imports Easy.Win.Input

''' <summary>
''' The bill template designer (an MDI child of the main window): the template's controls stand on
''' Page as design objects that are selected, moved and sized with the mouse or the keys
''' (ModDesign), edited in the property window (frmBillProperty) and added from the object bar.
''' ModBillDesign.LoadTemplate fills it, Save writes it back through ModBillDesign.SaveTemplate.
''' </summary>
Public Class frmBillDesigner

    ''' <summary>
    ''' The key used by EasyUser.LockData/UnLockData and handed to frmCommandDefined.
    ''' </summary>
    Public TemplateID As String
    Public TemplateName As String
    ''' <summary>t_m_form.FClass: 0 bill, 1 basic-data edit window.</summary>
    Public TemplateClass As Integer
    Public UpdateTableName As String
    ''' <summary>The template's data query, built by ModBillDesign.BuildBaseSQL.</summary>
    Public SourceString As String
    ''' <summary>
    ''' True when the template is opened read-only. In that case no data lock is taken, Save refuses
    ''' to write, adding, deleting and pasting are skipped, and Locked is always true.
    ''' </summary>
    Public DataLocked As Boolean
    ''' <summary>The t_m_form row the template was loaded from; its other settings are saved unchanged.</summary>
    Public FormRow As DataRow
    ''' <summary>The row each design object (and grid column) was loaded from.</summary>
    Public CtlRows As New Hashtable
    ''' <summary>The container new objects go into.</summary>
    Public ActiveContainer As Object
    ''' <summary>
    ''' Undo and redo history of this designer. cmdUnDo and cmdReDo start disabled in Load.
    ''' </summary>
    Public UndoList As New ArrayList
    Public ReDoList As New ArrayList
    ''' <summary>The command and check-expand windows of the template, when open; Nothing otherwise.</summary>
    Public frmCmdMgr As Object
    Public frmChkExpandSet As Object
    Private m_Edited As Boolean

    ''' <summary>
    ''' Marks unsaved changes and drives the save commands.
    ''' </summary>
    Public Property Edited() As Boolean
        Get
            Return m_Edited
        End Get
        Set(ByVal Value As Boolean)
            m_Edited = Value
            ' Save is available only for an edited, writable template.
            cmdSave.Enabled = Value AndAlso Not DataLocked
            ' The main window's save command is mirrored only while this designer is the active
            ' MDI child, so an inactive designer does not overwrite the state of the active one.
            If Me.MdiParent IsNot Nothing AndAlso Me.MdiParent.ActiveMdiChild Is Me Then MainWin.cmdSave.Enabled = cmdSave.Enabled
        End Set
    End Property

    ''' <summary>
    ''' Objects cannot be moved or sized while the layout is locked or the template is opened
    ''' read-only.
    ''' </summary>
    Public ReadOnly Property Locked() As Boolean
        Get
            Return cmdLock.Checked OrElse DataLocked
        End Get
    End Property

    Public ReadOnly Property ScrollPosition() As Point
        Get
            ' AutoScrollPosition is negative once the page is scrolled, so it is negated. For
            ' example, scrolling 100 pixels down gives (0, -100), which becomes (0, 100): the page
            ' point at the visible top-left.
            Return New Point(-Page.AutoScrollPosition.X, -Page.AutoScrollPosition.Y)
        End Get
    End Property

    ''' <summary>
    ''' Prepares the page for design and takes the data lock before the first SelectionChanged.
    ''' </summary>
    Private Sub frmBillDesigner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' New objects go onto the page until another container is made active.
        ActiveContainer = Page
        ModDesign.AttachPage(Page)
        cmdUnDo.Enabled = False
        cmdReDo.Enabled = False
        cmdSave.Enabled = False
        If DataLocked Then
            Me.Text = Me.Text & " [只读]"
        Else
            ' The lock taken here is released in FormClosing under the same condition.
            EasyUser.LockData("t_m_form", TemplateID)
        End If
        SelectionChanged()
    End Sub

    Private Sub frmBillDesigner_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The property window is shared by all designers. When this one is activated, the window
        ' is retargeted to it and reloaded with this designer's main selection, but only if it is
        ' open.
        If ModBillDesign.PropForm IsNot Nothing AndAlso Not ModBillDesign.PropForm.IsDisposed AndAlso ModBillDesign.PropForm.DesignerForm IsNot Me Then
            ModBillDesign.PropForm.DesignerForm = Me
            ModBillDesign.PropForm.ReadObjectList(ModDesign.GetSelObj(Page, True))
        End If
        MainWin.SetCommands()
    End Sub

    ''' <summary>
    ''' Asks about unsaved changes only when there is something that can be saved. Yes saves, Cancel
    ''' keeps the form open, and No closes it without saving.
    ''' </summary>
    Private Sub frmBillDesigner_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Edited AndAlso Not DataLocked Then
            Select Case MsgBox("单据模板[" & TemplateName & "]已修改，是否保存？", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "提示")
                Case MsgBoxResult.Yes
                    ' A failed save keeps the designer open, so the changes are not lost.
                    If Not Save() Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        If Not DataLocked Then EasyUser.UnLockData("t_m_form", TemplateID)
        ' The shared property window is closed only if it currently belongs to this designer.
        If ModBillDesign.PropForm IsNot Nothing AndAlso ModBillDesign.PropForm.DesignerForm Is Me Then
            ModBillDesign.PropForm.Close()
        End If
    End Sub

    Private Sub frmBillDesigner_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Refreshes the main window's commands once this form is gone.
        MainWin.SetCommands()
    End Sub

    Private Sub frmBillDesigner_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' A True result means the design keys used the key. SuppressKeyPress also keeps the
        ' matching KeyPress from reaching the focused control.
        If ModDesign.DesignKeyDown(Me, e) Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the template's queries and writes it into the database in one transaction.
    ''' </summary>
    Public Function Save() As Boolean
        If DataLocked Then
            MsgBox("模板以只读方式打开，不能保存！", MsgBoxStyle.Exclamation, "提示")
            Return False
        End If
        ' The Finally block restores the status text on every path, including the early returns.
        MainWin.stbState.Text = "正在保存单据模板..."
        Try
            ' If the queries cannot be built, the save stops before any transaction begins, so the
            ' database is untouched.
            If Not ModBillDesign.BuildSQL(Me) Then Return False
            ' The template is written in one transaction. On any error it is rolled back, the
            ' message is shown, and Edited stays true so the changes can be saved again.
            Cnn.BeginTrans()
            Try
                ModBillDesign.SaveTemplate(Me, Cnn)
                Cnn.CommitTrans()
            Catch ex As Exception
                Cnn.RollbackTrans()
                MsgBox("保存单据模板出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Return False
            End Try
            ' Clearing Edited also disables the save commands.
            Edited = False
            Return True
        Finally
            MainWin.stbState.Text = "就绪"
        End Try
    End Function

    ''' <summary>
    ''' Follows a change of the selection: the commands, and the property window, which shows
    ''' LocateObj (for example a grid column) or the main selected object.
    ''' </summary>
    Public Sub SelectionChanged(Optional ByVal LocateObj As Object = Nothing)
        ' Command availability follows the number of selected objects.
        ModDesign.SetMenuForSel(Me, ModDesign.GetSelCount(Page))
        ' Paste is available once something has been copied, unless the template is read-only.
        cmdPaste.Enabled = ModDesign.CopyObjInfos IsNot Nothing AndAlso Not DataLocked
        If ModBillDesign.PropForm IsNot Nothing AndAlso Not ModBillDesign.PropForm.IsDisposed AndAlso ModBillDesign.PropForm.DesignerForm Is Me Then
            If LocateObj Is Nothing Then LocateObj = ModDesign.GetSelObj(Page, True)
            ModBillDesign.PropForm.ReadObjectList(LocateObj)
        End If
    End Sub

    ''' <summary>
    ''' Read-only templates cannot lose objects. Cut copies first, so in read-only mode it still
    ''' copies.
    ''' </summary>
    Public Sub DeleteSelected()
        If DataLocked Then Exit Sub
        ModDesign.DeleteSelectedObjects(Me)
    End Sub

    Public Sub ShowPropertyWindow()
        ' The property window is created once and shared through ModBillDesign.PropForm and
        ' ModDesign.PropForm. It is owned by the main window, so it outlives the switch between
        ' designers.
        If ModBillDesign.PropForm Is Nothing OrElse ModBillDesign.PropForm.IsDisposed Then
            ModBillDesign.PropForm = New frmBillProperty
            ModBillDesign.PropForm.DesignerForm = Me
            ModDesign.PropForm = ModBillDesign.PropForm
            ModBillDesign.PropForm.Show(MainWin)
        Else
            ModBillDesign.PropForm.DesignerForm = Me
            ModDesign.PropForm = ModBillDesign.PropForm
            ModBillDesign.PropForm.Activate()
        End If
        ModBillDesign.PropForm.ReadObjectList(ModDesign.GetSelObj(Page, True))
    End Sub

#Region "命令"
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        Save()
    End Sub

    Private Sub cmdUnDo_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnDo.Click
        ModDesign.UnDoProcess(Me)
    End Sub

    Private Sub cmdReDo_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdReDo.Click
        ModDesign.ReDoProcess(Me)
    End Sub

    Private Sub cmdCut_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCut.Click
        ' Copy is taken before deleting, so the clipboard holds the objects that were removed.
        ModDesign.CopySelectedObjects(Me)
        DeleteSelected()
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopy.Click
        ModDesign.CopySelectedObjects(Me)
        ' Called so that Paste becomes available right after copying.
        SelectionChanged()
    End Sub

    Private Sub cmdPaste_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPaste.Click
        If Not DataLocked Then ModDesign.PasteObjects(Me)
    End Sub

    Private Sub cmdDelObj_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelObj.Click
        DeleteSelected()
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelectAll.Click
        ModDesign.SelAllObj(Page)
        SelectionChanged()
    End Sub

    Private Sub cmdLock_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLock.Click
        ' Each frame takes Locked rather than the check state, so a read-only template stays
        ' locked even when cmdLock is unchecked.
        cmdLock.Checked = Not cmdLock.Checked
        For Each o As Object In ModDesign.GetControls(Page)
            If TypeOf o.Tag Is Selector Then o.Tag.Locked = Locked
        Next
        SelectionChanged()
    End Sub

    Private Sub cmdProperty_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdProperty.Click
        ShowPropertyWindow()
    End Sub

    Private Sub cmdBuilder_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBuilder.Click
        ' The builder runs modally and is disposed. SelectionChanged then reflects any objects it
        ' added.
        Dim frm As New frmBillTemplateObjectBuilder
        frm.DesignForm = Me
        frm.ShowDialog(Me)
        frm.Dispose()
        SelectionChanged()
    End Sub

    ''' <summary>
    ''' The template's commands (frmCommandDefined), read once and saved with the template.
    ''' </summary>
    Private Sub cmdCommandMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCommandMgr.Click
        ' The window is created once and kept after closing, so its contents survive between
        ' openings and can be saved with the template.
        If frmCmdMgr Is Nothing Then
            frmCmdMgr = New frmCommandDefined
            frmCmdMgr.TemplateID = TemplateID
            frmCmdMgr.pForm = Me
        End If
        frmCmdMgr.ShowDialog(Me)
    End Sub

    Private Sub cmdViewSQL_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdViewSQL.Click
        Dim frm As New frmBillViewSQL
        frm.pForm = Me
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub cmdAlign_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAlignLeft.Click, cmdAlignRight.Click, _
        cmdAlignTop.Click, cmdAlignBottom.Click, cmdAlignHC.Click, cmdAlignVC.Click, cmdAlignCH.Click, cmdAlignCV.Click, cmdAlignWidth.Click, _
        cmdAlignHeight.Click, cmdAlignSameAll.Click, cmdAlignSH.Click, cmdAlignSV.Click, cmdAlignSH2.Click, cmdAlignSV2.Click
        ' The align mode is the command name from its ninth character on, after "cmdAlign". For
        ' example, cmdAlignLeft gives "Left" and cmdAlignSH2 gives "SH2".
        ModDesign.AlignSelectedObjects(Me, Mid(CType(sender, C1.Win.C1Command.C1Command).Name, 9))
    End Sub

    Private Sub cmdBringToFront_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBringToFront.Click
        ModDesign.OrderSelectedObjects(Me, True)
    End Sub

    Private Sub cmdSendToBack_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSendToBack.Click
        ModDesign.OrderSelectedObjects(Me, False)
    End Sub
#End Region

#Region "表格列"
    ''' <summary>
    ''' Grid commands act only when the main selected object is a grid. Otherwise this returns
    ''' Nothing and they do nothing.
    ''' </summary>
    Private Function SelGrid() As Easy.Win.EasyGrid
        Dim o As Object = ModDesign.GetSelObj(Page, True)
        If TypeOf o Is Easy.Win.EasyGrid Then Return o
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a column to the selected grid (at the end, or before/after its current column).
    ''' </summary>
    Private Sub AddGridColumn(ByVal Position As Integer)
        Dim Grid As Easy.Win.EasyGrid = SelGrid()
        If Grid Is Nothing Then Exit Sub
        Dim objs() As Object = {Grid}
        ' The grid's state is recorded for undo before it is changed.
        ModDesign.AddUnDoProcess(Me, "EditProperty", ModDesign.GetProcessObjInfos(objs))
        Dim Col As Easy.Win.EasyGrid.Column
        Dim Current As Integer = Grid.Col
        ' Position 0 appends a column, -1 inserts before the current column and 1 after it.
        ' Without a current column (Col below 0) the column is appended. For example, with Current
        ' 2 and Position 1 the column is inserted at 3.
        If Position = 0 OrElse Current < 0 Then
            Col = Grid.Cols.Add
        Else
            Col = Grid.Cols.Insert(IIf(Position < 0, Current, Current + 1))
        End If
        ' The caption uses the new column count. For example, a fifth column gets "列5".
        Col.Caption = "列" & Grid.Cols.Count
        Col.Width = 80
        Col.Update = True
        Col.DB_Visible = 1
        Col.DB_AllowEditing = True
        Edited = True
        ' The property window shows the new column rather than the grid.
        SelectionChanged(Col)
    End Sub

    Private Sub cmdAddGridCol_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddGridCol.Click
        AddGridColumn(0)
    End Sub

    Private Sub cmdGridInsertColBefore_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridInsertColBefore.Click
        AddGridColumn(-1)
    End Sub

    Private Sub cmdGridInsertColAfter_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridInsertColAfter.Click
        AddGridColumn(1)
    End Sub

    ''' <summary>
    ''' Removes the selected grid's columns that are selected (Which 0), hidden (1), or hides the
    ''' selected ones (2).
    ''' </summary>
    Private Sub ChangeGridColumns(ByVal Which As Integer)
        Dim Grid As Easy.Win.EasyGrid = SelGrid()
        If Grid Is Nothing Then Exit Sub
        Dim objs() As Object = {Grid}
        ModDesign.AddUnDoProcess(Me, "EditProperty", ModDesign.GetProcessObjInfos(objs))
        ' The loop runs backwards so that removing a column does not shift the indices still to be
        ' visited. The current column counts as selected.
        For i As Integer = Grid.Cols.Count - 1 To 0 Step -1
            Dim Col As Easy.Win.EasyGrid.Column = Grid.Cols(i)
            Select Case Which
                Case 0
                    If Col.Selected OrElse i = Grid.Col Then Grid.Cols.Remove(i)
                Case 1
                    If Col.DB_Visible = 0 Then Grid.Cols.Remove(i)
                Case 2
                    If Col.Selected OrElse i = Grid.Col Then Col.DB_Visible = 0
            End Select
        Next
        Edited = True
        SelectionChanged()
    End Sub

    Private Sub cmdDelGridColSel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelGridColSel.Click
        ChangeGridColumns(0)
    End Sub

    Private Sub cmdDelGridColHide_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelGridColHide.Click
        ChangeGridColumns(1)
    End Sub

    Private Sub cmdHideGridSelCol_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHideGridSelCol.Click
        ChangeGridColumns(2)
    End Sub

    Private Sub cmdShowAllGridCol_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowAllGridCol.Click
        ' Makes every column of the selected grid visible.
        Dim Grid As Easy.Win.EasyGrid = SelGrid()
        If Grid Is Nothing Then Exit Sub
        For i As Integer = 0 To Grid.Cols.Count - 1
            Grid.Cols(i).DB_Visible = 1
        Next
        Edited = True
        SelectionChanged()
    End Sub
#End Region

#Region "添加对象"
    ''' <summary>
    ''' Puts a new object into the active container, below the main selected object when that
    ''' stands in the same container, and selects it.
    ''' </summary>
    Private Sub AddNewObject(ByVal Obj As Control, ByVal Prefix As String)
        ' Adds an object only to a writable template.
        If DataLocked Then Exit Sub
        Dim Container As Control = ActiveContainer
        ' If the active container is unset or belongs to another form, the object goes onto this
        ' page.
        If Container Is Nothing OrElse Container.FindForm IsNot Me Then Container = Page
        Dim Sel As Object = ModDesign.GetSelObj(Page, True)
        ' For example, a selected object at (20, 40) with height 21 puts the new one at (20, 67),
        ' 6 pixels below it. A selected container does not count, so the object is then placed as
        ' if nothing were selected.
        If Sel IsNot Nothing AndAlso Sel.Parent Is Container AndAlso Not ModDesign.IsDesignContainer(Sel) Then
            Obj.Location = New Point(Sel.Left, Sel.Top + Sel.Height + 6)
        ElseIf Container Is Page Then
            ' On the page, the object is placed 20 pixels inside the visible top-left, as given by
            ' ScrollPosition.
            Obj.Location = New Point(ScrollPosition.X + 20, ScrollPosition.Y + 20)
        Else
            Obj.Location = New Point(10, 20)
        End If
        ' The name is made from the prefix and is unique across the whole page, not only within
        ' the container.
        Obj.Name = ModDesign.NewObjectName(Page, Prefix)
        ModDesign.AddObj(Container, Obj, True)
        Dim objs() As Object = {Obj}
        ' Adding is recorded as "DeleteControl", so undoing it removes the new object.
        ModDesign.AddUnDoProcess(Me, "DeleteControl", ModDesign.GetProcessObjInfos(objs))
    End Sub

    ''' <summary>
    ''' Common defaults for a data field: a label with the designer's appended text, a 200 × 21
    ''' size, and updatable, editable and visible in the database.
    ''' </summary>
    Private Sub SetNewField(ByVal Obj As Object, ByVal Label As String)
        Obj.LabelText = Label & ModBillDesign.BillDesigner_BaseLabelAppend
        Obj.Size = New Size(200, 21)
        Obj.DB_Update = True
        Obj.DB_Editable = True
        Obj.DB_Visible = 1
    End Sub

    Private Sub cmdAddLabel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddLabel.Click
        Dim o As New EasyLabel
        o.Text = "标签"
        o.AutoSize = False
        o.Size = New Size(80, 18)
        AddNewObject(o, "Label")
    End Sub

    Private Sub cmdAddTextBox_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddTextBox.Click
        Dim o As New EasyTextBox
        SetNewField(o, "文本")
        o.DataType = EasyTextBox.FieldTypeEnum.String
        AddNewObject(o, "TextBox")
    End Sub

    Private Sub cmdAddComboBox_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddComboBox.Click
        Dim o As New EasyComboBox
        SetNewField(o, "下拉")
        o.DataType = EasyComboBox.FieldTypeEnum.String
        AddNewObject(o, "ComboBox")
    End Sub

    Private Sub cmdAddDatePicker_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddDatePicker.Click
        Dim o As New EasyDatePicker
        SetNewField(o, "日期")
        AddNewObject(o, "DatePicker")
    End Sub

    Private Sub cmdAddNumericBox_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddNumericBox.Click
        Dim o As New EasyNumericBox
        SetNewField(o, "数值")
        AddNewObject(o, "NumericBox")
    End Sub

    Private Sub cmdAddCheckBox_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddCheckBox.Click
        Dim o As New EasyCheckBox
        ' The check box shows its own text instead of a label, so the label text is left empty.
        SetNewField(o, "")
        o.ShowLabel = False
        o.Text = "复选框"
        AddNewObject(o, "CheckBox")
    End Sub

    Private Sub cmdAddRadioButton_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddRadioButton.Click
        Dim o As New EasyRadioButton
        SetNewField(o, "选项")
        AddNewObject(o, "RadioButton")
    End Sub

    Private Sub cmdAddGrid_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddGrid.Click
        Dim o As New Easy.Win.EasyGrid
        o.Size = New Size(500, 150)
        o.AllowEditing = False
        o.AllowUpdate = True
        o.DB_AllowEditing = True
        ' SetGridID is called once before and once after AddNewObject, that is, both before and
        ' after the grid receives its name and container.
        ModBillDesign.SetGridID(Me, o)
        AddNewObject(o, "Grid")
        ModBillDesign.SetGridID(Me, o)
    End Sub

    Private Sub cmdAddImage_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddImage.Click
        Dim o As New EasyImage
        o.Size = New Size(120, 120)
        o.BorderStyle = BorderStyle.FixedSingle
        AddNewObject(o, "Image")
    End Sub

    Private Sub cmdAddLine_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddLine.Click
        Dim o As New Easy.Win.Input.Line
        o.Size = New Size(200, 6)
        AddNewObject(o, "Line")
    End Sub

    Private Sub cmdAddButton_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddButton.Click
        Dim o As New Easy.Win.Input.Button
        o.Text = "按钮"
        o.Size = New Size(75, 23)
        AddNewObject(o, "Button")
    End Sub

    Private Sub cmdAddTabControl_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddTabControl.Click
        Dim o As New Easy.Win.Input.TabControl
        o.Size = New Size(400, 200)
        ' The pages are named from a name taken before the control is added, as Name_1 and Name_2.
        ' AddNewObject then asks for its own name with the same prefix.
        Dim Name As String = ModDesign.NewObjectName(Page, "Tab")
        For i As Integer = 1 To 2
            Dim tp As New C1.Win.C1Command.C1DockingTabPage
            tp.Name = Name & "_" & i
            tp.Text = "页" & i
            o.TabPages.Add(tp)
        Next
        AddNewObject(o, "Tab")
    End Sub

    Private Sub cmdAddGroupBox_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddGroupBox.Click
        Dim o As New Easy.Win.Input.GroupBox
        o.Text = "分组"
        o.Size = New Size(300, 150)
        AddNewObject(o, "GroupBox")
    End Sub

    Private Sub cmdAddPanel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddPanel.Click
        Dim o As New Easy.Win.Input.Panel
        o.BorderStyle = BorderStyle.FixedSingle
        o.Size = New Size(300, 150)
        AddNewObject(o, "Panel")
    End Sub
#End Region

End Class
