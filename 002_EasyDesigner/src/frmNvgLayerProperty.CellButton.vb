' Handles the button clicks in the property grid of this navigation-layer property form. The text
' after the colon in the row's PropEnum cell picks an editor: a text dialog, a font or color
' picker, a file picker, a command or node chooser, or a tab page editor. A confirmed value is
' written to each selected designer object whose type name matches, and then to the grid's
' PropValue cell, and DesignerForm.Edited is set. Most branches first record an undo step through
' AddUnDoProcess with the current selection. GetNvgActiveNodes walks a checked tree to build the
' ID list for the ActiveNode row, and two small handlers resize the grid and prime a dropdown
' form.
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Design
Imports Easy.Win.C1
Imports Easy.ModFun
Imports Easy.ModFunR
Imports Easy.ModSet

Partial Public Class frmNvgLayerProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' obj is the object chosen in Combo_Obj and decides which branch runs, while objInfos is the
    ''' whole selection on the designer page and receives most edits. Types are matched by
    ''' GetType.Name strings, so a class whose name is not listed falls through every Select and the
    ''' click does nothing.
    ''' </summary>
    Private Sub PropGrid_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.CellButtonClick
        Dim obj As Object = objs(Combo_Obj.SelectedIndex)
        Dim objInfos() As Object = GetSelObjs(DesignerForm.Page)
        Dim str As String = PropGrid(PropGrid.Row, "PropName")
        ' Example: a PropEnum of "x:Color" has its colon at position 2, so Mid from 3 gives
        ' "Color". With no colon, InStr returns 0 and Mid from 1 returns the whole text, so a bare
        ' "Text" also matches.
        Dim strType As String = Mid(PropGrid(PropGrid.Row, "PropEnum"), InStr(PropGrid(PropGrid.Row, "PropEnum"), ":") + 1)
        Select Case strType
            Case "Text"
                Dim frm As New frmTextEditor(PropGrid(PropGrid.Row, "PropValue"))
                With frm
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' An unchanged text adds no undo step and leaves the grid as it is.
                        If .TextBox1.Text <> PropGrid(e.Row, "PropValue") Then
                            ' The undo step is taken before anything is written, so its snapshot
                            ' holds the old values.
                            AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                            SetPropertyToPropGrid(PropGrid(e.Row, "PropName"), .TextBox1.Text, True)
                        End If
                    End If
                End With
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here by hand.
                frm.Dispose()
                frm = Nothing
            Case "Font"
                Dim Tc As New FontConverter
                Dim tmpFont As Font
                Dim FontDlg As New FontDialog
                With FontDlg
                    ' Only these three type names get the dialog. For any other combo object the
                    ' dialog is never shown.
                    Select Case obj.GetType.Name
                        Case "EasyLabel", "MenuCommandAction", "TabControl"
                            tmpFont = obj.Font
                            .Font = obj.Font
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                ' Font.Equals compares the font's properties, so picking the same
                                ' face, size and style counts as no change and records no undo
                                ' step.
                                If Not Object.Equals(.Font, tmpFont) Then
                                    AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                                    Dim s As Object
                                    ' The type test is repeated per item, so in a mixed selection
                                    ' only objects with one of these names are changed. obj is
                                    ' reassigned here, so after the loop it no longer refers to
                                    ' the combo object.
                                    For Each s In objInfos
                                        obj = s
                                        Select Case obj.GetType.Name
                                            Case "TabControl", "EasyLabel", "MenuCommandAction"
                                                obj.Font = .Font
                                        End Select
                                    Next
                                    ' FontConverter writes a text form such as "Arial, 9pt" into
                                    ' the cell.
                                    PropGrid(PropGrid.Row, "PropValue") = Tc.ConvertToString(.Font)
                                    DesignerForm.Edited = True
                                End If
                            End If
                    End Select
                End With
                FontDlg = Nothing
                Tc = Nothing
            Case "ActiveFont"
                Dim Tc As New FontConverter
                Dim tmpFont As Font
                Dim FontDlg As New FontDialog
                With FontDlg
                    Select Case obj.GetType.Name
                        Case "MenuCommandAction"
                            ' ActiveFont exists for MenuCommandAction only. Otherwise this follows
                            ' the Font branch step for step.
                            tmpFont = obj.ActiveFont
                            .Font = obj.ActiveFont
                            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                If Not Object.Equals(.Font, tmpFont) Then
                                    AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                                    Dim s As Object
                                    For Each s In objInfos
                                        obj = s
                                        Select Case obj.GetType.Name
                                            Case "MenuCommandAction"
                                                obj.ActiveFont = .Font
                                        End Select
                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = Tc.ConvertToString(.Font)
                                    DesignerForm.Edited = True
                                End If
                            End If
                    End Select
                End With
                FontDlg = Nothing
                Tc = Nothing
            Case "Color"
                Dim Tc As New ColorConverter
                Dim TmpColor As Color
                Dim ColorDlg As New ColorDialog
                With ColorDlg
                    Select Case obj.GetType.Name
                        ' The same "Color" row edits ForeColor for these types but BorderColor for
                        ' Line, so the property behind the row depends on the combo object's type.
                        Case "EasyLabel", "MenuCommandAction", "TabControl"
                            TmpColor = obj.ForeColor
                            .Color = obj.ForeColor
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                ' Color.Equals compares the ARGB value and the known-color state,
                                ' so a named color and an ARGB color of the same shade count as
                                ' different and do record an undo step.
                                If Not object.Equals(.Color, TmpColor) Then
                                    AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                                    Dim s As Object
                                    For Each s In objInfos
                                        obj = s
                                        Select Case obj.GetType.Name
                                            Case "MenuCommandAction", "EasyLabel", "TabControl"
                                                obj.ForeColor = .Color
                                        End Select
                                    Next
                                    ' ColorConverter gives a name for named colors, for example
                                    ' "Red", and otherwise a component list such as "255, 128, 0".
                                    PropGrid(PropGrid.Row, "PropValue") = Tc.ConvertToString(.Color)
                                    DesignerForm.Edited = True
                                End If
                            End If
                        Case "Line"
                            TmpColor = obj.BorderColor
                            .Color = obj.BorderColor
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                If Not object.Equals(.Color, TmpColor) Then
                                    AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                                    Dim s As Object
                                    For Each s In objInfos
                                        obj = s
                                        Select Case obj.GetType.Name
                                            Case "Line"
                                                obj.BorderColor = .Color
                                        End Select
                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = Tc.ConvertToString(.Color)
                                    DesignerForm.Edited = True
                                End If
                            End If
                    End Select
                End With
                ColorDlg = Nothing
                Tc = Nothing
            Case "ActiveColor"
                Dim Tc As New ColorConverter
                Dim TmpColor As Color
                Dim ColorDlg As New ColorDialog
                With ColorDlg
                    Select Case obj.GetType.Name
                        Case "MenuCommandAction"
                            TmpColor = obj.ActiveForeColor
                            .Color = obj.ActiveForeColor
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                If Not object.Equals(.Color, TmpColor) Then
                                    AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                                    Dim s As Object
                                    For Each s In objInfos
                                        obj = s
                                        Select Case obj.GetType.Name
                                            Case "MenuCommandAction"
                                                obj.ActiveForeColor = .Color
                                        End Select
                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = Tc.ConvertToString(.Color)
                                    DesignerForm.Edited = True
                                End If
                            End If
                    End Select
                End With
                Tc = Nothing
            ' One branch serves two rows. str, the row's PropName, picks the property: exactly
            ' "BackColor" reads and writes BackColor, and any other name goes to ActiveBackColor.
            Case "BackColor", "ActiveBackColor"
                Dim Tc As New ColorConverter
                Dim TmpColor As Color
                Dim ColorDlg As New ColorDialog
                With ColorDlg
                    Select Case obj.GetType.Name
                        Case "MenuCommandAction"
                            If str = "BackColor" Then
                                TmpColor = obj.BackColor
                                .Color = obj.BackColor
                            Else
                                TmpColor = obj.ActiveBackColor
                                .Color = obj.ActiveBackColor
                            End If
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                If Not object.Equals(.Color, TmpColor) Then
                                    AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                                    Dim s As Object
                                    For Each s In objInfos
                                        obj = s
                                        Select Case obj.GetType.Name
                                            Case "MenuCommandAction"
                                                If str = "BackColor" Then
                                                    obj.BackColor = .Color
                                                Else
                                                    obj.ActiveBackColor = .Color
                                                End If
                                        End Select
                                    Next
                                    PropGrid(PropGrid.Row, "PropValue") = Tc.ConvertToString(.Color)
                                    DesignerForm.Edited = True
                                End If
                            End If
                    End Select
                End With
                Tc = Nothing
            Case "Image", "ActiveImage"
                Dim OpenDlg As New OpenFileDialog
                With OpenDlg
                    ' The first filter entry lists ico, bmp, jpg, png and gif files. The second
                    ' shows all files.
                    .Filter = "图片文件（*.ico;*.bmp;*.jpg;*.png;*.gif）|*.ico;*.bmp;*.jpg;*.png;*.gif|所有文件（*.*）|*.*"
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' No old value is compared, so each confirmed file pick records an undo
                        ' step, even for the same file.
                        AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                        ' The Try covers both reading and decoding. If an item in the loop throws,
                        ' the items before it keep their new data, and the Catch still sets Edited
                        ' so that change counts as unsaved.
                        Try
                            If str = "Image" Then
                                ' The file is read once and its bytes are shared by every matching
                                ' object. Each object gets its own MemoryStream, and GDI+ needs
                                ' that stream to stay open for as long as the image lives.
                                Dim b() As Byte = File.ReadAllBytes(.FileName)
                                Dim s As Object
                                For Each s In objInfos
                                    obj = s
                                    Select Case obj.GetType.Name
                                        Case "MenuCommandAction", "EasyImage"
                                            ' The raw file bytes are kept next to the decoded
                                            ' image, stored only once they decode.
                                            obj.Image = Image.FromStream(New MemoryStream(b))
                                            obj.StoreFileData = b
                                    End Select
                                Next
                            Else
                                ' This path stores only the raw bytes in ActiveStoreFileData and
                                ' decodes nothing, so a file that is not an image raises no error
                                ' here.
                                Dim b() As Byte = File.ReadAllBytes(.FileName)
                                Dim ms As New MemoryStream(b)
                                Dim s As Object
                                For Each s In objInfos
                                    obj = s
                                    Select Case obj.GetType.Name
                                        Case "MenuCommandAction"
                                            obj.ActiveStoreFileData = b
                                    End Select
                                Next
                                ' The cell gets a fixed marker text rather than a converted value.
                                PropGrid(PropGrid.Row, "PropValue") = "激活图像*"
                                ms = Nothing
                            End If
                            DesignerForm.Edited = True
                        Catch ex As Exception
                            DesignerForm.Edited = True
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                        End Try
                    End If
                End With
                OpenDlg.Dispose()
                OpenDlg = Nothing
            Case "ActiveCommandID"
                Dim Frm As New frmNvgLayerCommand
                With Frm
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objInfos))
                        ' An empty CommandID clears the property. Otherwise the stored value joins
                        ' type and ID with a colon, so type "Bill" and ID "42" give "Bill:42".
                        If .CommandID = "" Then
                            ' Unlike the other branches, only the combo object is changed, not the
                            ' whole selection.
                            obj.ActiveCommandID = ""
                            PropGrid(PropGrid.Row, "PropValue") = ""
                        Else
                            obj.ActiveCommandID = .CommandType & ":" & .CommandID
                            ' The cell shows ActiveCommandText, read back from the object after
                            ' the ID is set.
                            PropGrid(PropGrid.Row, "PropValue") = obj.ActiveCommandText
                        End If
                        DesignerForm.Edited = True
                    End If
                End With
                Frm.Dispose()
                Frm = Nothing
            Case "ActiveNode"
                Dim nodeText As String
                Dim frm As New frmNvgActBillGroup
                ' Appending "" turns a Nothing ID into an empty string before it is passed to the
                ' chooser.
                frm.ActiveNodeID = DesignerForm.ActiveNodeID & ""
                With frm
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' The tree needs at least two top-level nodes. A checked second node
                        ' selects the literal "无" as both ID and text. Otherwise the IDs come from
                        ' the checked nodes under the first node.
                        If .TreeView1.Nodes(1).Checked Then
                            DesignerForm.ActiveNodeID = "无"
                            nodeText = "无"
                        Else
                            ' nodeText starts as Nothing and is filled through the ByRef argument
                            ' with the checked nodes' texts.
                            DesignerForm.ActiveNodeID = GetNvgActiveNodes(.TreeView1.Nodes(0), nodeText)
                        End If

                        ' When nothing is checked the ID list is empty and the cell is cleared.
                        ' "无" is not empty, so it is shown.
                        If DesignerForm.ActiveNodeID = "" Then
                            PropGrid(PropGrid.Row, "PropValue") = ""
                        Else
                            PropGrid(PropGrid.Row, "PropValue") = nodeText
                        End If
                        ' This branch records no undo step, and it writes to DesignerForm rather
                        ' than to the selected objects.
                        DesignerForm.Edited = True
                    End If
                End With
                frm.Dispose()
                frm = Nothing
            Case "TabPages"
                Dim FrmTabPagesEdit As New frmTabPagesEdit
                ' The editor gets the combo object and works on it directly. On OK the cell shows
                ' the page count, so 3 pages give "页框（3）".
                FrmTabPagesEdit.obj = obj
                If FrmTabPagesEdit.ShowDialog = Windows.Forms.DialogResult.OK Then
                    PropGrid(PropGrid.Row, "PropValue") = "页框（" & obj.TabPages.Count & "）"
                    DesignerForm.Edited = True
                End If
                FrmTabPagesEdit = Nothing
        End Select
    End Sub


    ''' <summary>
    ''' Walks the tree depth-first in pre-order. The given node itself is never tested, and children
    ''' are searched whether or not their parent is checked. Example: checked A with tag 1 holds
    ''' checked B with tag 2, and C with tag 3 is unchecked. This returns "1,2" and appends "A,B" to
    ''' nodeText.
    ''' </summary>
    Private Function GetNvgActiveNodes(ByVal node As TreeNode, ByRef nodeText As String) As String
        Dim strNodes As String
        For Each n As TreeNode In node.Nodes
            If n.Checked Then
                ' strNodes starts as Nothing, and in VB Nothing <> "" is False, so the first entry
                ' gets no leading comma.
                strNodes = strNodes & IIf(strNodes <> "", ",", "") & n.Tag
                nodeText = nodeText & IIf(nodeText <> "", ",", "") & n.Text
            End If
            ' Texts build up through the shared ByRef nodeText, while IDs come back through the
            ' return value. Both are added in the same order, so the two lists stay aligned.
            Dim str As String = GetNvgActiveNodes(n, nodeText)
            If str <> "" Then
                strNodes = strNodes & IIf(strNodes <> "", ",", "") & str
            End If
        Next
        Return strNodes
    End Function

    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        ' The grid's bottom edge follows the splitter: with Top 40 and e.Y 300, the height becomes
        ' 260.
        PropGrid.Height = e.Y - PropGrid.Top
    End Sub

    Private Sub C1DropDownControl1_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1DropDownControl1.DropDownOpened
        ' DirectCast throws an InvalidCastException if DropDownForm is not a
        ' BillDropDownFormAnchor. Each time the list opens, the control's current text is passed
        ' to SetButton.
        DirectCast(C1DropDownControl1.DropDownForm, BillDropDownFormAnchor).SetButton(C1DropDownControl1.Text)
    End Sub
End Class
