' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): builds the WinForms ToolStrip items
' that show command links in main menus, toolbars and drop-down menus, and turns their clicks into command clicks.
Namespace C1.Win.C1Command

    Friend Enum BarKind
        MainMenu
        ToolBar
        DropDown
    End Enum

    Friend Module CommandItems

        ''' <summary>Replaces the strip's items by one item (and separator) per link, in the links' order.</summary>
        Friend Sub Fill(ByVal strip As ToolStrip, ByVal links As C1CommandLinks, ByVal kind As BarKind, Optional ByVal depth As Integer = 0)
            strip.SuspendLayout()
            Try
                For Each it As ToolStripItem In ItemsOf(strip)
                    Detach(it)
                Next
                strip.Items.Clear()
                For Each link As C1CommandLink In links
                    If link.Command Is Nothing Then Continue For
                    If link.Delimiter Then
                        Dim sep As New ToolStripSeparator()
                        sep.Tag = link
                        strip.Items.Add(sep)
                    End If
                    Dim it As ToolStripItem = CreateItem(link, kind, depth)
                    strip.Items.Add(it)
                    link.Items.Add(it)
                    Apply(link, it)
                Next
                FixSeparators(strip)
            Finally
                strip.ResumeLayout()
            End Try
        End Sub

        Private Function ItemsOf(ByVal strip As ToolStrip) As ToolStripItem()
            Dim a(strip.Items.Count - 1) As ToolStripItem
            strip.Items.CopyTo(a, 0)
            Return a
        End Function

        ''' <summary>Forgets an item (and its drop-down's items) that a rebuild throws away.</summary>
        Private Sub Detach(ByVal it As ToolStripItem)
            Dim link As C1CommandLink = TryCast(it.Tag, C1CommandLink)
            If link IsNot Nothing Then link.Items.Remove(it)
            Dim ddi As ToolStripDropDownItem = TryCast(it, ToolStripDropDownItem)
            If ddi IsNot Nothing AndAlso link IsNot Nothing AndAlso TypeOf link.Command Is C1CommandMenu Then
                CType(link.Command, C1CommandMenu).DropDowns.Remove(ddi.DropDown)
                For Each sub_ As ToolStripItem In ItemsOf(ddi.DropDown)
                    Detach(sub_)
                Next
            End If
        End Sub

        Private Function CreateItem(ByVal link As C1CommandLink, ByVal kind As BarKind, ByVal depth As Integer) As ToolStripItem
            Dim cmd As C1Command = link.Command
            Dim it As ToolStripItem
            Dim hosted As C1CommandControl = TryCast(cmd, C1CommandControl)
            Dim menu As C1CommandMenu = TryCast(cmd, C1CommandMenu)
            If hosted IsNot Nothing AndAlso hosted.Control IsNot Nothing AndAlso kind = BarKind.ToolBar Then
                Dim lbl As Label = TryCast(hosted.Control, Label)
                If lbl IsNot Nothing Then
                    ' A label shows as a toolbar label with its text (under Mono a hosted label draws no text).
                    lbl.Visible = False
                    it = New ToolStripLabel(lbl.Text)
                    it.ForeColor = lbl.ForeColor
                Else
                    it = New ToolStripControlHost(hosted.Control)
                End If
            ElseIf menu IsNot Nothing Then
                Dim ddi As ToolStripDropDownItem
                If kind <> BarKind.ToolBar Then
                    ddi = New ToolStripMenuItem()
                    AddHandler ddi.Click, AddressOf ItemClick
                ElseIf menu.HasClickHandler() Then
                    Dim sb As New ToolStripSplitButton()
                    AddHandler sb.ButtonClick, AddressOf ItemClick
                    ddi = sb
                Else
                    ddi = New ToolStripDropDownButton()
                End If
                Dim dd As ToolStripDropDown = ddi.DropDown
                AddHandler ddi.DropDownOpening, Sub(sender As Object, e As EventArgs) menu.Opening(dd)
                menu.DropDowns.Add(dd)
                If depth < 8 Then Fill(dd, menu.CommandLinks, BarKind.DropDown, depth + 1)
                it = ddi
            ElseIf kind = BarKind.ToolBar AndAlso cmd.DropDown Then
                Dim sb As New ToolStripSplitButton()
                AddHandler sb.ButtonClick, AddressOf ItemClick
                AddHandler sb.MouseDown, AddressOf SplitMouseDown
                it = sb
            ElseIf kind = BarKind.ToolBar Then
                it = New ToolStripButton()
                AddHandler it.Click, AddressOf ItemClick
            Else
                it = New ToolStripMenuItem()
                AddHandler it.Click, AddressOf ItemClick
            End If
            it.Tag = link
            it.Name = cmd.Name
            Return it
        End Function

        Private Sub ItemClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim it As ToolStripItem = CType(sender, ToolStripItem)
            Dim link As C1CommandLink = TryCast(it.Tag, C1CommandLink)
            If link Is Nothing OrElse link.Command Is Nothing OrElse Not link.Enabled Then Return
            ' A menu item that opens a submenu only opens it.
            Dim mi As ToolStripMenuItem = TryCast(it, ToolStripMenuItem)
            If mi IsNot Nothing AndAlso mi.HasDropDownItems AndAlso Not link.Command.HasClickHandler() Then Return
            link.LastItem = it
            link.Command.Invoke(ClickSourceEnum.Mouse, link)
        End Sub

        ''' <summary>The arrow of a drop-down button: raises DropDownClicked, or opens the command's context menu.</summary>
        Private Sub SplitMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim sb As ToolStripSplitButton = CType(sender, ToolStripSplitButton)
            If e.Button <> MouseButtons.Left OrElse sb.ButtonBounds.Contains(e.Location) Then Return
            Dim link As C1CommandLink = TryCast(sb.Tag, C1CommandLink)
            If link Is Nothing OrElse link.Command Is Nothing OrElse Not link.Enabled Then Return
            link.LastItem = sb
            Dim cmd As C1Command = link.Command
            Dim screenRect As Rectangle = sb.Bounds
            If sb.Owner IsNot Nothing Then screenRect = sb.Owner.RectangleToScreen(sb.Bounds)
            If cmd.HasDropDownHandler() Then
                cmd.RaiseDropDownClicked(New DropDownEventArgs(link, screenRect))
            Else
                If cmd.C1ContextMenu IsNot Nothing Then cmd.C1ContextMenu.ShowContextMenu(Nothing, New Point(screenRect.Left, screenRect.Bottom))
            End If
        End Sub

        ''' <summary>Shows the link's command (text, image, look, state) in one of its items.</summary>
        Friend Sub Apply(ByVal link As C1CommandLink, ByVal it As ToolStripItem)
            Dim cmd As C1Command = link.Command
            If cmd Is Nothing Then Return
            it.Available = cmd.Visible
            it.Enabled = link.Enabled
            If TypeOf it Is ToolStripControlHost OrElse TypeOf it Is ToolStripLabel Then
                FixSeparators(it.Owner)
                Return
            End If
            Dim text As String = link.Text
            Dim img As Image = cmd.GetImage()
            ' A picture of one colour (an image list's blank placeholder) counts as none: the text shows instead.
            If img IsNot Nothing AndAlso IsBlank(img) Then img = Nothing
            Dim mi As ToolStripMenuItem = TryCast(it, ToolStripMenuItem)
            it.AutoToolTip = False
            If mi IsNot Nothing Then
                mi.Text = text
                mi.Image = img
                mi.Checked = cmd.Checked OrElse cmd.Pressed
                If cmd.ShowShortcut AndAlso cmd.Shortcut <> Shortcut.None Then
                    mi.ShortcutKeyDisplayString = ShortcutText(cmd.Shortcut)
                    mi.ShowShortcutKeys = True
                Else
                    mi.ShortcutKeyDisplayString = Nothing
                    mi.ShowShortcutKeys = False
                End If
                mi.ToolTipText = link.ToolTipText
                If link.DefaultItem Then
                    mi.Font = New Font(mi.Font, FontStyle.Bold)
                ElseIf mi.Font.Bold Then
                    mi.Font = Nothing
                End If
                mi.MergeIndex = If(link.MergeOrder > 0, link.MergeOrder, -1)
                mi.MergeAction = MergeActionOf(link.MergeType)
            Else
                Dim bar As C1ToolBar = TryCast(it.Owner, C1ToolBar)
                Dim look As ButtonLookFlags = link.ButtonLook
                If look = ButtonLookFlags.Default AndAlso bar IsNot Nothing Then
                    look = If(bar.Orientation = Orientation.Vertical, bar.ButtonLookVert, bar.ButtonLookHorz)
                End If
                If look = ButtonLookFlags.Default Then look = If(img Is Nothing, ButtonLookFlags.Text, ButtonLookFlags.Image)
                If img Is Nothing Then look = ButtonLookFlags.Text
                it.DisplayStyle = If(look = ButtonLookFlags.Text, ToolStripItemDisplayStyle.Text, _
                    If(look = ButtonLookFlags.Image, ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.ImageAndText))
                it.Text = text
                it.Image = img
                Dim layout As ButtonLayoutEnum = ButtonLayoutEnum.NoLayout
                If bar IsNot Nothing Then layout = If(bar.Orientation = Orientation.Vertical, bar.ButtonLayoutVert, bar.ButtonLayoutHorz)
                it.TextImageRelation = If(layout = ButtonLayoutEnum.TextBelow, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
                Dim tip As String = link.ToolTipText
                If tip = "" AndAlso cmd.ShowTextAsToolTip AndAlso look = ButtonLookFlags.Image Then tip = text.Replace("&", "")
                it.ToolTipText = tip
                Dim btn As ToolStripButton = TryCast(it, ToolStripButton)
                If btn IsNot Nothing Then btn.Checked = cmd.Pressed OrElse cmd.Checked
                If bar IsNot Nothing AndAlso bar.MinButtonSize > 0 Then
                    it.AutoSize = True
                    If it.Width < bar.MinButtonSize Then
                        it.AutoSize = False
                        it.Width = bar.MinButtonSize
                    End If
                End If
            End If
            FixSeparators(it.Owner)
        End Sub

        ''' <summary>A separator shows when its link shows and some item shows before it.</summary>
        Friend Sub FixSeparators(ByVal strip As ToolStrip)
            If strip Is Nothing Then Return
            Dim seen As Boolean = False
            For Each it As ToolStripItem In strip.Items
                If TypeOf it Is ToolStripSeparator Then
                    Dim link As C1CommandLink = TryCast(it.Tag, C1CommandLink)
                    If link IsNot Nothing Then
                        it.Available = seen AndAlso link.Command IsNot Nothing AndAlso link.Command.Visible
                    End If
                ElseIf it.Available Then
                    seen = True
                End If
            Next
        End Sub

        Private Function ShortcutText(ByVal s As Shortcut) As String
            Return System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(CType(s, Keys))
        End Function

        Private Function MergeActionOf(ByVal m As MenuMerge) As MergeAction
            Select Case m
                Case MenuMerge.Replace
                    Return MergeAction.Replace
                Case MenuMerge.MergeItems
                    Return MergeAction.MatchOnly
                Case MenuMerge.Remove
                    Return MergeAction.Remove
                Case Else
                    Return MergeAction.Append
            End Select
        End Function
    End Module

End Namespace
