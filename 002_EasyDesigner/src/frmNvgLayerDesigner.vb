Imports Easy.Win
Imports Easy.Win.Input

''' <summary>
''' The graphic navigation layer designer (an MDI child of the main window): command tiles,
''' labels, pictures, lines, tab and split containers and OA message grids, handled like the bill
''' designer (ModDesign) and edited in frmNvgLayerProperty. ModNvgLayerDesign loads and saves it.
''' </summary>
Public Class frmNvgLayerDesigner

    ''' <summary>
    ''' The key used to load the layer, to take and release its record lock, and in the window
    ''' title.
    ''' </summary>
    Public LayerID As String
    Public LayerName As String
    ''' <summary>The menu nodes the layer opens with (comma separated), "无" for none.</summary>
    Public ActiveNodeID As String
    ''' <summary>
    ''' When True the layer is read-only: saving, adding, deleting and pasting are refused, and no
    ''' record lock is taken or released.
    ''' </summary>
    Public DataLocked As Boolean
    Public FormRow As DataRow
    Public CtlRows As New Hashtable
    ''' <summary>Rows of objects the designer does not place; saved unchanged.</summary>
    Public OtherRows As New ArrayList
    ''' <summary>
    ''' When True before Load, LoadLayer is skipped because the designer's state is already filled
    ''' in.
    ''' </summary>
    Public Loaded As Boolean
    ''' <summary>
    ''' This is where new objects are placed. AddNewObject falls back to Page when it is Nothing or
    ''' lies on another form.
    ''' </summary>
    Public ActiveContainer As Object
    Public UndoList As New ArrayList
    Public ReDoList As New ArrayList
    Private m_Edited As Boolean

    Public Property Edited() As Boolean
        Get
            Return m_Edited
        End Get
        Set(ByVal Value As Boolean)
            ' Save is enabled only for an edited, writable layer, and the title gets "*". With
            ' LayerID "L1" and name "Home" the title becomes "图形导航层-L1-Home*". The main window's
            ' Save is mirrored only while this is the active child, so a background designer
            ' cannot change it.
            m_Edited = Value
            cmdSave.Enabled = Value AndAlso Not DataLocked
            Me.Text = "图形导航层-" & LayerID & "-" & LayerName & IIf(Value, "*", "")
            If Me.MdiParent IsNot Nothing AndAlso Me.MdiParent.ActiveMdiChild Is Me Then MainWin.cmdSave.Enabled = cmdSave.Enabled
        End Set
    End Property

    Public ReadOnly Property Locked() As Boolean
        Get
            ' True when the toolbar lock is on or the data is read-only, so unchecking the lock
            ' never unlocks read-only data.
            Return cmdLock.Checked OrElse DataLocked
        End Get
    End Property

    Public ReadOnly Property ScrollPosition() As Point
        Get
            ' AutoScrollPosition is negative once scrolled, so it is negated to give the visible
            ' origin. For example, (0,-150) gives (0,150).
            Return New Point(-Page.AutoScrollPosition.X, -Page.AutoScrollPosition.Y)
        End Get
    End Property

    Private Sub frmNvgLayerDesigner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A layer just created (frmNvgLayerEdit) arrives with its code only.
        If Not Loaded Then ModNvgLayerDesign.LoadLayer(Me, LayerID, Cnn)
        ' Page becomes the container and is attached before SelectionChanged sets the menus from
        ' its selection.
        ActiveContainer = Page
        ModDesign.AttachPage(Page)
        cmdUnDo.Enabled = False
        cmdReDo.Enabled = False
        ' Loading does not count as an edit, so Save starts disabled.
        cmdSave.Enabled = False
        ' The lock is taken only for writable layers; FormClosing releases it under the same
        ' condition.
        If DataLocked Then
            Me.Text = Me.Text & " [只读]"
        Else
            EasyUser.LockData("t_menu_nvg_layer", LayerID)
        End If
        SelectionChanged()
    End Sub

    Private Sub frmNvgLayerDesigner_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' One property window is shared by all layer designers. On activation it is rebound to
        ' this designer and refilled from this selection.
        If ModNvgLayerDesign.PropForm IsNot Nothing AndAlso Not ModNvgLayerDesign.PropForm.IsDisposed AndAlso ModNvgLayerDesign.PropForm.DesignerForm IsNot Me Then
            ModNvgLayerDesign.PropForm.DesignerForm = Me
            ModNvgLayerDesign.PropForm.ReadObjectList(ModDesign.GetSelObj(Page, True))
        End If
        MainWin.SetCommands()
    End Sub

    Private Sub frmNvgLayerDesigner_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Yes saves and cancels the close if the save fails. No closes and drops the changes.
        ' Cancel keeps the window open.
        If Edited AndAlso Not DataLocked Then
            Select Case MsgBox("图形导航层[" & LayerName & "]已修改，是否保存？", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "提示")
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
        ' This is reached only once the close will go ahead, so the lock is released exactly once.
        ' The shared property window is closed only if it shows this designer.
        If Not DataLocked Then EasyUser.UnLockData("t_menu_nvg_layer", LayerID)
        If ModNvgLayerDesign.PropForm IsNot Nothing AndAlso ModNvgLayerDesign.PropForm.DesignerForm Is Me Then ModNvgLayerDesign.PropForm.Close()
    End Sub

    Private Sub frmNvgLayerDesigner_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MainWin.SetCommands()
    End Sub

    Private Sub frmNvgLayerDesigner_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keys handled by ModDesign are both marked handled and suppressed, so they do not reach
        ' the focused control as well.
        If ModDesign.DesignKeyDown(Me, e) Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Returns False when read-only or on error; the main window's Save All stops at the first
    ''' False. SaveLayer runs inside one transaction, and a rollback leaves Edited set so the user
    ''' can retry.
    ''' </summary>
    Public Function Save() As Boolean
        If DataLocked Then
            MsgBox("图形导航层以只读方式打开，不能保存！", MsgBoxStyle.Exclamation, "提示")
            Return False
        End If
        MainWin.stbState.Text = "正在保存图形导航层..."
        Cnn.BeginTrans()
        Try
            ModNvgLayerDesign.SaveLayer(Me, Cnn)
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("保存图形导航层出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            MainWin.stbState.Text = "就绪"
            Return False
        End Try
        ' Edited is cleared only after the commit succeeds.
        Edited = False
        MainWin.stbState.Text = "就绪"
        Return True
    End Function

    Public Sub SelectionChanged(Optional ByVal LocateObj As Object = Nothing)
        ' Menu state follows the selection count. Paste needs copied objects and a writable layer.
        ' LocateObj lets the caller choose which object the property window shows.
        ModDesign.SetMenuForSel(Me, ModDesign.GetSelCount(Page))
        cmdPaste.Enabled = ModDesign.CopyObjInfos IsNot Nothing AndAlso Not DataLocked
        If ModNvgLayerDesign.PropForm IsNot Nothing AndAlso Not ModNvgLayerDesign.PropForm.IsDisposed AndAlso ModNvgLayerDesign.PropForm.DesignerForm Is Me Then
            If LocateObj Is Nothing Then LocateObj = ModDesign.GetSelObj(Page, True)
            ModNvgLayerDesign.PropForm.ReadObjectList(LocateObj)
        End If
    End Sub

    Public Sub DeleteSelected()
        If Not DataLocked Then ModDesign.DeleteSelectedObjects(Me)
    End Sub

    Public Sub ShowPropertyWindow()
        ' The property window is created on first use or after it was disposed, owned by the main
        ' window; otherwise it is reused and rebound. ModDesign.PropForm is pointed at the same
        ' window.
        If ModNvgLayerDesign.PropForm Is Nothing OrElse ModNvgLayerDesign.PropForm.IsDisposed Then
            ModNvgLayerDesign.PropForm = New frmNvgLayerProperty
            ModNvgLayerDesign.PropForm.DesignerForm = Me
            ModNvgLayerDesign.PropForm.Show(MainWin)
        Else
            ModNvgLayerDesign.PropForm.DesignerForm = Me
            ModNvgLayerDesign.PropForm.Activate()
        End If
        ModDesign.PropForm = ModNvgLayerDesign.PropForm
        ModNvgLayerDesign.PropForm.ReadObjectList(ModDesign.GetSelObj(Page, True))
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
        ModDesign.CopySelectedObjects(Me)
        ' On a read-only layer the delete is skipped, so Cut acts as Copy.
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
        ' After the toggle, every control whose Tag is a Selector takes the combined Locked value.
        cmdLock.Checked = Not cmdLock.Checked
        For Each o As Object In ModDesign.GetControls(Page)
            If TypeOf o.Tag Is Selector Then o.Tag.Locked = Locked
        Next
        SelectionChanged()
    End Sub

    Private Sub cmdProperty_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdProperty.Click
        ShowPropertyWindow()
    End Sub

    Private Sub cmdAlign_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAlignLeft.Click, cmdAlignRight.Click, _
        cmdAlignTop.Click, cmdAlignBottom.Click, cmdAlignHC.Click, cmdAlignVC.Click, cmdAlignCH.Click, cmdAlignCV.Click, cmdAlignWidth.Click, _
        cmdAlignHeight.Click, cmdAlignSameAll.Click, cmdAlignSH.Click, cmdAlignSV.Click, cmdAlignSH2.Click, cmdAlignSV2.Click
        ' "cmdAlign" is eight characters long, so Mid from position 9 passes the rest of the
        ' command name: cmdAlignLeft gives "Left" and cmdAlignSV2 gives "SV2".
        ModDesign.AlignSelectedObjects(Me, Mid(CType(sender, C1.Win.C1Command.C1Command).Name, 9))
    End Sub

    Private Sub cmdBringToFront_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBringToFront.Click
        ModDesign.OrderSelectedObjects(Me, True)
    End Sub

    Private Sub cmdSendToBack_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSendToBack.Click
        ModDesign.OrderSelectedObjects(Me, False)
    End Sub
#End Region

#Region "添加对象"
    Private Sub AddNewObject(ByVal Obj As Control, ByVal Prefix As String)
        ' A new object goes 10 pixels to the right of a selected non-container in the same
        ' container, level with its top. A selection at (30,40) with width 80 gives (120,40).
        ' Otherwise it is placed 20 pixels inside the visible part of Page, or at (10,10) in
        ' another container.
        If DataLocked Then Exit Sub
        Dim Container As Control = ActiveContainer
        If Container Is Nothing OrElse Container.FindForm IsNot Me Then Container = Page
        Dim Sel As Object = ModDesign.GetSelObj(Page, True)
        If Sel IsNot Nothing AndAlso Sel.Parent Is Container AndAlso Not ModDesign.IsDesignContainer(Sel) Then
            Obj.Location = New Point(Sel.Left + Sel.Width + 10, Sel.Top)
        ElseIf Container Is Page Then
            Obj.Location = New Point(ScrollPosition.X + 20, ScrollPosition.Y + 20)
        Else
            Obj.Location = New Point(10, 10)
        End If
        ' The name is made unique across Page with the given prefix.
        Obj.Name = ModDesign.NewObjectName(Page, Prefix)
        ModDesign.AddObj(Container, Obj, True)
        Dim objs() As Object = {Obj}
        ' The undo step is recorded as "DeleteControl", the reverse of this addition.
        ModDesign.AddUnDoProcess(Me, "DeleteControl", ModDesign.GetProcessObjInfos(objs))
    End Sub

    Private Sub cmdAddCommand_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddCommand.Click
        Dim o As New MenuCommandAction
        o.UserText = "命令"
        AddNewObject(o, "Command")
    End Sub

    Private Sub cmdAddLabel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddLabel.Click
        Dim o As New EasyLabel
        o.AutoSize = False
        o.Text = "标签"
        o.Size = New Size(80, 18)
        AddNewObject(o, "Label")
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

    Private Sub cmdAddTabControl_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddTabControl.Click
        Dim o As New Easy.Win.Input.TabControl
        o.Size = New Size(400, 200)
        ' The pages are named from a name taken from Page before the control is added, giving
        ' Name_1 and Name_2.
        Dim Name As String = ModDesign.NewObjectName(Page, "Tab")
        For i As Integer = 1 To 2
            Dim tp As New C1.Win.C1Command.C1DockingTabPage
            tp.Name = Name & "_" & i
            tp.Text = "页" & i
            o.TabPages.Add(tp)
        Next
        AddNewObject(o, "Tab")
    End Sub

    Private Sub cmdAddSplit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddSplit.Click
        Dim o As New Easy.Win.Input.SplitContainer
        o.Size = New Size(400, 200)
        AddNewObject(o, "Split")
        ' The panel names are set only here because Name is assigned in AddNewObject. A split
        ' named "Split3" gets panels "Split3.1" and "Split3.2".
        o.Panel1.Name = o.Name & ".1"
        o.Panel2.Name = o.Name & ".2"
    End Sub

    Private Sub cmdAddTaskGrid_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddTaskGrid.Click
        Dim o As New Easy.Win.OA.TaskMsgGrid
        o.Size = New Size(400, 160)
        AddNewObject(o, "TaskGrid")
    End Sub
#End Region

End Class
