' Handles focus and key events for the DataWindow's edit controls. On enter it applies the skin's
' focus background color and, outside browse mode, loads source strings for editable combo boxes.
' On leave it restores the saved color and fills a blank primary-key field with the auto-code
' text. Each handler then raises a matching event carrying the editor and its name, or its field
' name when the name is empty.
Imports System.ComponentModel
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.DB

Partial Public Class DataWindow
	Inherits System.Windows.Forms.UserControl

	Public Event BaseItemKeyDown As BaseItemKeyDownEventHandler
	Public Event BaseItemEnter As BaseItemEnterEventHandler
	Public Event BaseItemLeave As BaseItemLeaveEventHandler

	'编辑控件获得焦点
	Friend Sub EasyBaseItem_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
		If Not EasyUser.Skin Is Nothing Then
			' An ARGB of -1 (opaque white) means no focus color is applied.
			If EasyUser.Skin.EditorFocusBackColor.ToArgb <> -1 Then
				' This single field is shared by Enter and Leave, so Leave restores whatever color
				' the last Enter saved.
				ActiveObjBackColor = sender.BackColor
				sender.BackColor = EasyUser.Skin.EditorFocusBackColor
			End If
		End If
		If Me.OperateMode <> OperateModeEnum.Brow Then
			If Not sender.ReadOnly AndAlso TypeOf (sender) Is EasyComboBox Then
				Me.GetBaseItemSourceString(sender)
			End If
		End If
		Dim args As New BaseItemEventArgs
		args._Editor = sender
		args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
		RaiseEvent BaseItemEnter(Me, args)
		args = Nothing
	End Sub

	'编辑控件失去焦点
	Friend Sub EasyBaseItem_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
		If Not EasyUser.Skin Is Nothing Then
			If EasyUser.Skin.EditorFocusBackColor.ToArgb <> -1 Then
				' A saved Control system color is replaced by the page's background rather than
				' restored.
				If ActiveObjBackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control) Then
					sender.BackColor = Page.BackColor
				Else
					sender.BackColor = ActiveObjBackColor
				End If
			End If
		End If
		If m_OperateMode <> OperateModeEnum.Brow Then
			If LCase(sender.DB_FieldName) = LCase(m_UserPrimaryKey) Then
				' Only an editable, blank key field whose default is empty or one of the two auto
				' markers gets the localized auto-code placeholder.
				If Not sender.ReadOnly AndAlso Trim(sender.Value) = "" AndAlso (sender.DB_DefaultValue = "" OrElse (sender.DB_DefaultValue = "自动" OrElse sender.DB_DefaultValue = "自动生成")) Then
					sender.Value = EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动生成")
				End If
			End If
		End If
		Dim args As New BaseItemEventArgs
		args._Editor = sender
		args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
		RaiseEvent BaseItemLeave(Me, args)
		args = Nothing
	End Sub

	'编辑控件KeyDown事件
	Friend Sub EasyBaseItem_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		Dim args As New BaseItemKeyEventArgs
		args.KeyCode = e.KeyCode
		args.Control = e.Control
		args.Alt = e.Alt
		args.Shift = e.Shift
		args._Editor = sender
		args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
		RaiseEvent BaseItemKeyDown(Me, args)
		' Copying Handled back lets a subscriber suppress the built-in F2 and Enter behaviour
		' below.
		e.Handled = args.Handled
		args = Nothing
		If e.Handled = False Then
			' Filters starting with "list:" in any letter case are excluded from the F2 data
			' fetch.
			If Not sender.ReadOnly AndAlso e.KeyCode = Keys.F2 AndAlso TypeOf (sender) Is EasyComboBox AndAlso Not (LCase(Strings.Left(sender.DB_AttachFilter, 5)) = "list:") Then
				Call GetBaseItemData(sender)
			End If
			If e.KeyCode = Keys.Enter And e.Control = False Then
				' Enter moves focus to the next control unless the active control resolves to a
				' grid; Ctrl+Enter never moves focus.
				If Not TypeOf (ModDW.GetActiveControl(Me.ActiveControl)) Is EasyGrid Then
					Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
				End If
			End If
		End If
	End Sub
End Class
