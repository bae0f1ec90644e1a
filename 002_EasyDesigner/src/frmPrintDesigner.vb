Imports Easy.Win
Imports Easy.Win.Input

''' <summary>
''' The print format designer (an MDI child of the main window): labels, fields, grids, pictures,
''' lines and bar codes on a page the size of the paper, handled like the bill designer
''' (ModDesign) and edited in frmPrintProperty. ModPrintDesign loads and saves it.
''' </summary>
Public Class frmPrintDesigner

    ''' <summary>0 bill, 1 report, 2 basic data, 3 free template.</summary>
    Public FormatClass As Integer
    ''' <summary>
    ''' Identifies the bill template, report or basic class the format belongs to. LockKey leaves it
    ''' out for a free template (FormatClass 3).
    ''' </summary>
    Public ParentID As String = ""
    ''' <summary>The name of the bill template, report or basic class the format belongs to.</summary>
    Public ParentName As String = ""
    Public FormatID As String
    Public FormatName As String
    Public PageName As String
    ''' <summary>"纵向" or "横向".</summary>
    Public PageDirection As String
    ''' <summary>
    ''' Paper size in millimetres as stored, before any turn for landscape. ApplyPageSize converts
    ''' it to pixels.
    ''' </summary>
    Public PageWidth As Integer
    Public PageHeight As Integer
    Public PageCount As Integer = 1
    ''' <summary>
    ''' Margins in millimetres. AddNewObject uses the left and top margins to place new objects on
    ''' the page.
    ''' </summary>
    Public MarginLeft As Integer
    Public MarginRight As Integer
    Public MarginTop As Integer
    Public MarginBottom As Integer
    ''' <summary>
    ''' Set when the format is opened read only. Load then skips the lock and marks the title, and
    ''' Save, paste, delete and AddNewObject change nothing.
    ''' </summary>
    Public DataLocked As Boolean
    Public FormRow As DataRow
    Public CtlRows As New Hashtable
    ''' <summary>
    ''' The container that new objects go into. Load sets it to Page, and AddNewObject falls back to
    ''' Page when it is empty or belongs to another form.
    ''' </summary>
    Public ActiveContainer As Object
    Public UndoList As New ArrayList
    Public ReDoList As New ArrayList
    Private m_Edited As Boolean

    ''' <summary>
    ''' Setting it also enables the save command only when there are changes and the format is
    ''' editable. While this designer is the active MDI child, the same state is copied to the main
    ''' window's save command, so the toolbar follows the designer in front.
    ''' </summary>
    Public Property Edited() As Boolean
        Get
            Return m_Edited
        End Get
        Set(ByVal Value As Boolean)
            m_Edited = Value
            cmdSave.Enabled = Value AndAlso Not DataLocked
            If Me.MdiParent IsNot Nothing AndAlso Me.MdiParent.ActiveMdiChild Is Me Then MainWin.cmdSave.Enabled = cmdSave.Enabled
        End Set
    End Property

    ''' <summary>
    ''' True when the user has toggled the lock command on or the format is read only. cmdLock_Click
    ''' pushes this value onto every selector.
    ''' </summary>
    Public ReadOnly Property Locked() As Boolean
        Get
            Return cmdLock.Checked OrElse DataLocked
        End Get
    End Property

    Public ReadOnly Property ScrollPosition() As Point
        Get
            ' AutoScrollPosition is negative once scrolled, so negating it gives the offset of the
            ' visible area in page coordinates. For example, scrolled 200 pixels down,
            ' AutoScrollPosition.Y is -200 and this returns Y 200.
            Return New Point(-Page.AutoScrollPosition.X, -Page.AutoScrollPosition.Y)
        End Get
    End Property

    ''' <summary>
    ''' The lock key of the format in t_LockData: class, parent and code joined.
    ''' </summary>
    Private ReadOnly Property LockKey() As String
        Get
            ' For example, class 0 with parent "B01" and code "P1" gives "0B01P1", while class 3
            ' with code "P1" gives "3P1". Load locks and FormClosing unlocks with this key, so the
            ' class, parent and code must stay the same while the form is open.
            Return FormatClass & IIf(FormatClass = 3, "", ParentID) & FormatID
        End Get
    End Property

    ''' <summary>
    ''' Sizes the page to the paper (millimetres, turned for "横向").
    ''' </summary>
    Public Sub ApplyPageSize()
        Dim w As Integer = PageWidth, h As Integer = PageHeight
        ' The swap happens only when the width is the smaller side. So 210 by 297 in landscape
        ' becomes 297 by 210, while a paper already stored as 297 by 210 stays as it is.
        If PageDirection = "横向" AndAlso w < h Then
            Dim t As Integer = w : w = h : h = t
        End If
        ' A zero or negative size leaves the scroll area untouched rather than shrinking the page
        ' to nothing.
        If w > 0 AndAlso h > 0 Then Page.AutoScrollMinSize = New Size(ModPrintDesign.MMToPixel(w), ModPrintDesign.MMToPixel(h))
        ' The title is rebuilt from the current names, which is why frmPrintFormatEdit calls this
        ' after a rename.
        Me.Text = "打印模板-" & IIf(ParentName <> "", ParentName & "-", "") & FormatID & "-" & FormatName
    End Sub

    Private Sub frmPrintDesigner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ActiveContainer = Page
        ModDesign.AttachPage(Page)
        cmdUnDo.Enabled = False
        cmdReDo.Enabled = False
        ' The title has to be built here before the read-only mark below is appended to it.
        ApplyPageSize()
        cmdSave.Enabled = Edited
        If DataLocked Then
            Me.Text = Me.Text & " [只读]"
        Else
            ' Takes the lock under LockKey. FormClosing releases it with the same key only once
            ' the close is not cancelled.
            EasyUser.LockData("t_pnt_form", LockKey)
        End If
        SelectionChanged()
    End Sub

    Private Sub frmPrintDesigner_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' One property window serves every open designer. When it still shows another designer, it
        ' is pointed at this one and reloaded with this page's selection.
        If ModPrintDesign.PropForm IsNot Nothing AndAlso Not ModPrintDesign.PropForm.IsDisposed AndAlso ModPrintDesign.PropForm.DesignerForm IsNot Me Then
            ModPrintDesign.PropForm.DesignerForm = Me
            ModPrintDesign.PropForm.ReadObjectList(ModDesign.GetSelObj(Page, True))
        End If
        MainWin.SetCommands()
    End Sub

    ''' <summary>
    ''' Yes saves, and cancels the close if the save fails. Cancel keeps the form open, and No
    ''' closes without saving. The lock is released and the property window closed only past these
    ''' exits, so a cancelled close keeps both.
    ''' </summary>
    Private Sub frmPrintDesigner_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Edited AndAlso Not DataLocked Then
            Select Case MsgBox("打印模板[" & FormatName & "]已修改，是否保存？", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "提示")
                Case MsgBoxResult.Yes
                    If Not Save() Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        If Not DataLocked Then EasyUser.UnLockData("t_pnt_form", LockKey)
        ' The shared property window is closed only when it is showing this designer, so other
        ' designers keep it.
        If ModPrintDesign.PropForm IsNot Nothing AndAlso ModPrintDesign.PropForm.DesignerForm Is Me Then ModPrintDesign.PropForm.Close()
    End Sub

    Private Sub frmPrintDesigner_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Refreshes the main window's commands once this form is gone, as Activated does when a
        ' designer comes to the front.
        MainWin.SetCommands()
    End Sub

    Private Sub frmPrintDesigner_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' When ModDesign handles the key, it is marked handled and suppressed so the focused
        ' control does not act on it as well.
        If ModDesign.DesignKeyDown(Me, e) Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Returns False for a read-only format or a failed save. FormClosing relies on this to cancel
    ''' closing.
    ''' </summary>
    Public Function Save() As Boolean
        If DataLocked Then
            MsgBox("模板以只读方式打开，不能保存！", MsgBoxStyle.Exclamation, "提示")
            Return False
        End If
        MainWin.stbState.Text = "正在保存打印模板..."
        ' SaveTemplate runs inside one transaction, so a failure part way rolls back every write
        ' of this save. Edited then stays True and the user can try again.
        Cnn.BeginTrans()
        Try
            ModPrintDesign.SaveTemplate(Me, Cnn)
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("保存打印模板出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            MainWin.stbState.Text = "就绪"
            Return False
        End Try
        Edited = False
        MainWin.stbState.Text = "就绪"
        Return True
    End Function

    ''' <summary>
    ''' LocateObj lets a caller choose the object the property window shows, such as a new grid
    ''' column, instead of the current selection.
    ''' </summary>
    Public Sub SelectionChanged(Optional ByVal LocateObj As Object = Nothing)
        ModDesign.SetMenuForSel(Me, ModDesign.GetSelCount(Page))
        ' Paste is available only when ModDesign.CopyObjInfos holds a copy and the format is
        ' editable. That module field is shared by every designer, so a copy in one can be pasted
        ' into another.
        cmdPaste.Enabled = ModDesign.CopyObjInfos IsNot Nothing AndAlso Not DataLocked
        If ModPrintDesign.PropForm IsNot Nothing AndAlso Not ModPrintDesign.PropForm.IsDisposed AndAlso ModPrintDesign.PropForm.DesignerForm Is Me Then
            If LocateObj Is Nothing Then LocateObj = ModDesign.GetSelObj(Page, True)
            ModPrintDesign.PropForm.ReadObjectList(LocateObj)
        End If
    End Sub

    Public Sub DeleteSelected()
        If Not DataLocked Then ModDesign.DeleteSelectedObjects(Me)
    End Sub

    Public Sub ShowPropertyWindow()
        ' Creates the shared property window if there is none or it was closed; otherwise it only
        ' re-targets and activates it. Either way, ModDesign.PropForm is set to the same window
        ' and the window is loaded with the selection.
        If ModPrintDesign.PropForm Is Nothing OrElse ModPrintDesign.PropForm.IsDisposed Then
            ModPrintDesign.PropForm = New frmPrintProperty
            ModPrintDesign.PropForm.DesignerForm = Me
            ModPrintDesign.PropForm.Show(MainWin)
        Else
            ModPrintDesign.PropForm.DesignerForm = Me
            ModPrintDesign.PropForm.Activate()
        End If
        ModDesign.PropForm = ModPrintDesign.PropForm
        ModPrintDesign.PropForm.ReadObjectList(ModDesign.GetSelObj(Page, True))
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
        ' Copying comes first, so the objects are held before DeleteSelected removes them. In a
        ' read-only format the copy still happens but nothing is deleted.
        ModDesign.CopySelectedObjects(Me)
        DeleteSelected()
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopy.Click
        ModDesign.CopySelectedObjects(Me)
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
        ' After toggling, every selector receives the combined Locked value, so in a read-only
        ' format objects stay locked whichever way the toggle goes.
        cmdLock.Checked = Not cmdLock.Checked
        For Each o As Object In ModDesign.GetControls(Page)
            ' Tag is used late bound. Objects whose Tag is not a Selector are left alone.
            If TypeOf o.Tag Is Selector Then o.Tag.Locked = Locked
        Next
        SelectionChanged()
    End Sub

    Private Sub cmdProperty_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdProperty.Click
        ShowPropertyWindow()
    End Sub

    Private Sub cmdPageSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPageSet.Click
        Dim frm As New frmPrintPageSet
        frm.DesignerForm = Me
        frm.ShowDialog(Me)
        frm.Dispose()
        ' The page setup dialog is modal, so this runs after it closes and applies whatever page
        ' settings it changed on this form.
        ApplyPageSize()
    End Sub

    Private Sub cmdAlign_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAlignLeft.Click, cmdAlignRight.Click, _
        cmdAlignTop.Click, cmdAlignBottom.Click, cmdAlignHC.Click, cmdAlignVC.Click, cmdAlignCH.Click, cmdAlignCV.Click, cmdAlignWidth.Click, _
        cmdAlignHeight.Click, cmdAlignSameAll.Click, cmdAlignSH.Click, cmdAlignSV.Click, cmdAlignSH2.Click, cmdAlignSV2.Click
        ' Every align command's name starts with the eight characters "cmdAlign", so Mid from
        ' position 9 passes the rest as the mode. For example, cmdAlignLeft gives "Left" and
        ' cmdAlignSH2 gives "SH2".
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
    ''' Position 0 appends, -1 inserts before the current column and 1 inserts after it. With no
    ''' current column (Grid.Col below 0), every position appends. For example, with Col 2, -1
    ''' inserts at index 2 and 1 inserts at index 3.
    ''' </summary>
    Private Sub AddGridColumn(ByVal Position As Integer)
        Dim Grid As Easy.Win.EasyGrid = TryCast(ModDesign.GetSelObj(Page, True), Easy.Win.EasyGrid)
        If Grid Is Nothing Then Exit Sub
        Dim objs() As Object = {Grid}
        ' The grid's state is recorded for undo before any column changes.
        ModDesign.AddUnDoProcess(Me, "EditProperty", ModDesign.GetProcessObjInfos(objs))
        Dim Col As Easy.Win.EasyGrid.Column
        If Position = 0 OrElse Grid.Col < 0 Then
            Col = Grid.Cols.Add
        Else
            Col = Grid.Cols.Insert(IIf(Position < 0, Grid.Col, Grid.Col + 1))
        End If
        ' The caption counts columns after the add, so a grid that had 3 columns gets a new one
        ' captioned 列4 wherever it lands.
        Col.Caption = "列" & Grid.Cols.Count
        Col.Width = 80
        Edited = True
        ' Passing the new column makes the property window show it rather than the grid.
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

    Private Sub cmdDelGridColSel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelGridColSel.Click
        Dim Grid As Easy.Win.EasyGrid = TryCast(ModDesign.GetSelObj(Page, True), Easy.Win.EasyGrid)
        If Grid Is Nothing Then Exit Sub
        Dim objs() As Object = {Grid}
        ModDesign.AddUnDoProcess(Me, "EditProperty", ModDesign.GetProcessObjInfos(objs))
        ' Walking from the last index down keeps the indexes of columns not yet visited valid as
        ' others are removed. Selected columns and the current column are all removed.
        For i As Integer = Grid.Cols.Count - 1 To 0 Step -1
            If Grid.Cols(i).Selected OrElse i = Grid.Col Then Grid.Cols.Remove(i)
        Next
        Edited = True
        SelectionChanged()
    End Sub
#End Region

#Region "添加对象"
    Private Sub AddNewObject(ByVal Obj As Control, ByVal Prefix As String)
        If DataLocked Then Exit Sub
        Dim Container As Control = ActiveContainer
        ' An ActiveContainer left on another form or unset is replaced by this page.
        If Container Is Nothing OrElse Container.FindForm IsNot Me Then Container = Page
        Dim Sel As Object = ModDesign.GetSelObj(Page, True)
        ' A new object goes 4 pixels below the selected object when that object sits in the same
        ' container and is not itself a container. Otherwise it goes at the top-left margin of the
        ' visible part of the page, or at 4,4 inside another container.
        If Sel IsNot Nothing AndAlso Sel.Parent Is Container AndAlso Not ModDesign.IsDesignContainer(Sel) Then
            Obj.Location = New Point(Sel.Left, Sel.Top + Sel.Height + 4)
        ElseIf Container Is Page Then
            ' For example, scrolled 100 pixels down with a 10 mm top margin, the object goes at Y
            ' 100 plus MMToPixel(10), which keeps it in view.
            Obj.Location = New Point(ScrollPosition.X + ModPrintDesign.MMToPixel(MarginLeft), ScrollPosition.Y + ModPrintDesign.MMToPixel(MarginTop))
        Else
            Obj.Location = New Point(4, 4)
        End If
        Obj.Name = ModDesign.NewObjectName(Page, Prefix)
        ModDesign.AddObj(Container, Obj, True)
        Dim objs() As Object = {Obj}
        ' The undo entry is recorded after the object is added, under "DeleteControl" with the new
        ' object's info.
        ModDesign.AddUnDoProcess(Me, "DeleteControl", ModDesign.GetProcessObjInfos(objs))
    End Sub

    Private Sub cmdAddLabel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddLabel.Click
        Dim o As New EasyLabel
        o.AutoSize = False
        o.Text = "标签"
        o.Size = New Size(80, 18)
        AddNewObject(o, "Label")
    End Sub

    Private Sub cmdAddTextBox_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddTextBox.Click
        Dim o As New EasyTextBox
        o.LabelText = "字段："
        o.Size = New Size(180, 21)
        o.BorderStyle = EasyTextBox.BorderStyleEnum.None
        AddNewObject(o, "TextBox")
    End Sub

    Private Sub cmdAddCheckBox_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddCheckBox.Click
        Dim o As New EasyCheckBox
        o.ShowLabel = False
        o.Text = "复选框"
        o.Size = New Size(120, 21)
        AddNewObject(o, "CheckBox")
    End Sub

    Private Sub cmdAddRadioButton_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddRadioButton.Click
        Dim o As New EasyRadioButton
        o.LabelText = "选项："
        o.Size = New Size(180, 21)
        AddNewObject(o, "RadioButton")
    End Sub

    Private Sub cmdAddGrid_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddGrid.Click
        Dim o As New Easy.Win.EasyGrid
        o.AllowEditing = False
        o.Size = New Size(400, 120)
        ' The new grid takes one more than the highest DB_GridID already on the page, or 0 when
        ' there is none. For example, grids 0 and 2 give 3 in either order.
        Dim ID As Short = 0
        For Each g As Object In ModDesign.GetControls(Page)
            If TypeOf g Is Easy.Win.EasyGrid AndAlso g.DB_GridID >= ID Then ID = g.DB_GridID + 1
        Next
        o.DB_GridID = ID
        AddNewObject(o, "Grid")
    End Sub

    Private Sub cmdAddImage_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddImage.Click
        Dim o As New EasyImage
        o.BorderStyle = BorderStyle.FixedSingle
        o.Size = New Size(100, 100)
        AddNewObject(o, "Image")
    End Sub

    Private Sub cmdAddLine_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddLine.Click
        Dim o As New Easy.Win.Input.Line
        o.Size = New Size(200, 6)
        AddNewObject(o, "Line")
    End Sub

    Private Sub cmdAddBarCode_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddBarCode.Click
        Dim o As New BarCode
        o.Size = New Size(160, 50)
        AddNewObject(o, "BarCode")
    End Sub

    Private Sub cmdAddBarCode2_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddBarCode2.Click
        Dim o As New BarCode2
        o.Size = New Size(80, 80)
        AddNewObject(o, "BarCode2_")
    End Sub

    Private Sub cmdAddPanel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddPanel.Click
        Dim o As New Easy.Win.Input.Panel
        o.BorderStyle = BorderStyle.FixedSingle
        o.Size = New Size(300, 120)
        AddNewObject(o, "Panel")
    End Sub
#End Region

End Class
