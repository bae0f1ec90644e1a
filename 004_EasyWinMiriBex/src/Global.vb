' Builds and edits the menus and toolbar of three form types through each form's command holder,
' main menu and toolbar. The three builder classes create menus, submenus and commands on one
' form: each new item is registered in C1CommandHolder1, and links to it go into the main menu, a
' parent menu or C1ToolBar1. Their indexer returns a Command that holds only the form and a name.
' Each Command property looks its target up again through ModCommand, which finds a command by
' case-insensitive name and finds its menu or toolbar link by reference. Link positions come back
' through the shared module field Index, so it must be read right after the lookup that set it.
Imports C1.Win.C1Command

''' <summary>
''' Light handle that pairs a form with a command name and caches nothing, so every get or set
''' repeats the name search and sees commands added after the handle was made. If the name matches
''' nothing, or the form is not one of the three handled types, the lookups return Nothing and
''' member access on that result throws.
''' </summary>
Public Class Command
    ''' <summary>
    ''' Typed Object so one handle class serves all three form types; ModCommand picks the form's
    ''' controls by testing its runtime type.
    ''' </summary>
    Friend Form As Object
    Friend CommandName As String

    ''' <summary>
    ''' Text of the command object itself; menu and toolbar links carry their own captions, reached
    ''' through MenuText and ButtonText.
    ''' </summary>
    Public Property Text() As String
        Get
            Return C1Command(Form, CommandName).Text
        End Get
        Set(ByVal Value As String)
            C1Command(Form, CommandName).Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Works on the menu link found by C1Menu, with submenus searched before the main menu, so this
    ''' caption can differ from the command's Text.
    ''' </summary>
    Public Property MenuText() As String
        Get
            Return C1Menu(Form, CommandName).Text
        End Get
        Set(ByVal Value As String)
            C1Menu(Form, CommandName).Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Works on the toolbar link; AddCommand creates one only when ButtonText was given, so for a
    ''' menu-only command the lookup yields Nothing.
    ''' </summary>
    Public Property ButtonText() As String
        Get
            Return C1ToolBar(Form, CommandName).Text
        End Get
        Set(ByVal Value As String)
            C1ToolBar(Form, CommandName).Text = Value
        End Set
    End Property
    Public Property ToolTipText() As String
        Get
            Return C1ToolBar(Form, CommandName).ToolTipText
        End Get
        Set(ByVal Value As String)
            C1ToolBar(Form, CommandName).ToolTipText = Value
        End Set
    End Property
    ''' <summary>
    ''' The image is set on the command, so the menu link and toolbar link of one command share it.
    ''' </summary>
    Public Property Image() As Image
        Get
            Return C1Command(Form, CommandName).Image
        End Get
        Set(ByVal Value As Image)
            C1Command(Form, CommandName).Image = Value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return C1Command(Form, CommandName).Enabled
        End Get
        Set(ByVal Value As Boolean)
            C1Command(Form, CommandName).Enabled = Value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return C1Command(Form, CommandName).Visible
        End Get
        Set(ByVal Value As Boolean)
            C1Command(Form, CommandName).Visible = Value
        End Set
    End Property
    ''' <summary>
    ''' Use is stored in the command's UserData. AddCommand sets it to True; a command whose
    ''' UserData was never set reads as False, because CBool of Nothing is False.
    ''' </summary>
    Public Property Use() As Boolean
        Get
            Return CBool(C1Command(Form, CommandName).UserData)
        End Get
        Set(ByVal Value As Boolean)
            C1Command(Form, CommandName).UserData = Value
        End Set
    End Property
    Public Property Checked() As Boolean
        Get
            Return C1Command(Form, CommandName).Checked
        End Get
        Set(ByVal Value As Boolean)
            C1Command(Form, CommandName).Checked = Value
        End Set
    End Property
    Public Property Pressed() As Boolean
        Get
            Return C1Command(Form, CommandName).Pressed
        End Get
        Set(ByVal Value As Boolean)
            C1Command(Form, CommandName).Pressed = Value
        End Set
    End Property
    ''' <summary>
    ''' Shortcut is the Windows Forms key enumeration; AddCommand leaves it unassigned when
    ''' Shortcut.None was passed.
    ''' </summary>
    Public Property Shortcut() As Shortcut
        Get
            Return C1Command(Form, CommandName).Shortcut
        End Get
        Set(ByVal Value As Shortcut)
            C1Command(Form, CommandName).Shortcut = Value
        End Set
    End Property

    ''' <summary>
    ''' Per-link flag on the menu link, separate from ButtonDelimiter on the toolbar link of the
    ''' same command.
    ''' </summary>
    Public Property MenuDelimiter() As Boolean
        Get
            Return C1Menu(Form, CommandName).Delimiter
        End Get
        Set(ByVal Value As Boolean)
            C1Menu(Form, CommandName).Delimiter = Value
        End Set
    End Property
    Public Property ButtonDelimiter() As Boolean
        Get
            Return C1ToolBar(Form, CommandName).Delimiter
        End Get
        Set(ByVal Value As Boolean)
            C1ToolBar(Form, CommandName).Delimiter = Value
        End Set
    End Property

    ''' <summary>
    ''' Position of the command's link inside whichever menu holds it, read from ModCommand.Index as
    ''' C1Menu left it. Example: a command that is the third link of its submenu gives 2. When no
    ''' link matches, Index ends as the number of main menu links.
    ''' </summary>
    Public ReadOnly Property MenuIndex() As Integer
        Get
            ' Called only for its side effect on Index; the returned link is discarded.
            C1Menu(Form, CommandName)
            Return Index
        End Get
    End Property
    ''' <summary>
    ''' Position in the toolbar. Example: with toolbar links Open, Save, Print, the loop counts
    ''' twice before matching Print and gives 2. A command without a toolbar link gives the
    ''' toolbar's link count.
    ''' </summary>
    Public ReadOnly Property ButtonIndex() As Integer
        Get
            C1ToolBar(Form, CommandName)
            Return Index
        End Get
    End Property
End Class


''' <summary>
''' Builds menus and commands on a BillManagerForm. Unlike the other two builder classes, it records
''' a state-reference name in each command's Category and offers IsExists.
''' </summary>
Public Class Commands
    Friend Form As BillManagerForm

    ''' <summary>
    ''' Returns a new handle on every call without checking the name; the name is only resolved when
    ''' a property is used, so call IsExists first when it may be absent.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal CommandName As String) As Command
        Get
            Dim X As New Command

            X.Form = Form
            X.CommandName = CommandName
            Return X
        End Get
    End Property
    Public Function IsExists(ByVal CommandName As String) As Boolean
        ' True when a command or menu with that name, compared case-insensitively, is registered
        ' in the holder.
        Return Not C1Command(Form, CommandName) Is Nothing
    End Function

    ''' <summary>
    ''' Creates a top-level menu. It is registered in the holder so that name lookups, AddChildMenu
    ''' and AddCommand by name can find it. A link to it is then inserted at MenuIndex, moving the
    ''' links at and after that position one place right. Example: inserting at 1 into File, Help
    ''' gives File, new menu, Help.
    ''' </summary>
    Public Function AddMainMenu(ByVal CommandMenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu

        Dim C1CommandMenu As New C1CommandMenu
        C1CommandMenu.Name = CommandMenuName
        C1CommandMenu.Text = MenuText
        Form.C1CommandHolder1.Commands.Add(C1CommandMenu)
        Dim C1CommandLink As New C1CommandLink(C1CommandMenu)
        C1CommandLink.Text = MenuText
        Form.C1MainMenu1.CommandLinks.Insert(MenuIndex, C1CommandLink)
        Return C1CommandMenu
    End Function

    Public Function AddChildMenu(ByVal InMenuName As String, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu
        ' Resolves the parent by name. The cast expects the found entry to be a menu; an unknown
        ' name passes Nothing on to the overload below.
        Return AddChildMenu(CType(C1Command(Form, InMenuName), C1CommandMenu), MenuName, MenuText, MenuIndex)
    End Function

    ''' <summary>
    ''' Same steps as AddMainMenu, but the link goes into InMenu's links, so menus can nest to any
    ''' depth.
    ''' </summary>
    Public Function AddChildMenu(ByVal InMenu As C1CommandMenu, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu

        Dim C1CommandMenu As New C1CommandMenu
        C1CommandMenu.Name = MenuName
        C1CommandMenu.Text = MenuText
        Form.C1CommandHolder1.Commands.Add(C1CommandMenu)
        Dim C1CommandLink As New C1CommandLink(C1CommandMenu)
        C1CommandLink.Text = MenuText
        InMenu.CommandLinks.Insert(MenuIndex, C1CommandLink)
        Return C1CommandMenu
    End Function

    ''' <summary>
    ''' Picks the target menu by the position of a top-level link in the main menu, so that number
    ''' shifts whenever AddMainMenu inserts before it. The link at that position must point to a
    ''' C1CommandMenu.
    ''' </summary>
    Public Sub AddCommand(ByVal InMainMenuIndex As Integer, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing, Optional ByVal StateReferToCommandName As String = Nothing)
        AddCommand(CType(Form.C1MainMenu1.CommandLinks(InMainMenuIndex).Command, C1CommandMenu), CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut, FunctionID, StateReferToCommandName)
    End Sub

    ''' <summary>
    ''' Picks the target menu by name, as AddChildMenu does.
    ''' </summary>
    Public Sub AddCommand(ByVal InMenuName As String, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing, Optional ByVal StateReferToCommandName As String = Nothing)
        AddCommand(CType(C1Command(Form, InMenuName), C1CommandMenu), CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut, FunctionID, StateReferToCommandName)
    End Sub

    ''' <summary>
    ''' Creates the command, registers it and adds a menu link. A toolbar link is added only when
    ''' ButtonText is not Nothing. Both links point at the same command object, so state set through
    ''' Command applies to that single object. Omitted MenuIndex and ButtonIndex are Integer
    ''' Nothing, which is 0, so they insert at the front.
    ''' </summary>
    Public Sub AddCommand(ByVal InMenu As C1CommandMenu, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing, Optional ByVal StateReferToCommandName As String = Nothing)
        Dim C1Command As New C1Command

        C1Command.Name = CommandName
        ' An omitted Shortcut is Nothing, which is Shortcut.None (0), and then the assignment is
        ' skipped.
        If Shortcut <> Nothing Then C1Command.Shortcut = Shortcut
        C1Command.Image = Image
        ' Category packs the state-reference name and the function ID after a "User:" prefix,
        ' separated by a tab. Example: Save and F10 give "User:Save", a tab, then "F10".
        C1Command.Category = "User:" & StateReferToCommandName & vbTab & FunctionID
        ' Marks the command as in use; Command.Use reads this back.
        C1Command.UserData = True

        ' Registration is what lets ModCommand find the command by name; the links below refer to
        ' the object directly.
        Form.C1CommandHolder1.Commands.Add(C1Command)

        Dim C1CommandLink1 As New C1CommandLink(C1Command)
        ' The menu caption is set on the link; the command's own Text is left unset here.
        C1CommandLink1.Text = MenuText
        C1CommandLink1.Delimiter = MenuDelimiter
        InMenu.CommandLinks.Insert(MenuIndex, C1CommandLink1)

        ' Without ButtonText, the ToolTipText, ButtonIndex and ButtonDelimiter arguments have no
        ' effect.
        If Not ButtonText Is Nothing Then
            Dim C1CommandLink2 As New C1CommandLink(C1Command)
            C1CommandLink2.Text = ButtonText
            C1CommandLink2.ToolTipText = ToolTipText
            C1CommandLink2.Delimiter = ButtonDelimiter
            Form.C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1CommandLink2)
        End If
    End Sub


End Class

''' <summary>
''' Builder for BillListForm with the same menu steps as Commands, but without IsExists or a
''' state-reference part in Category.
''' </summary>
Public Class BillListCommands
    Friend Form As BillListForm

    ''' <summary>
    ''' New, unchecked handle per call, as in Commands.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal CommandName As String) As Command
        Get
            Dim X As New Command

            X.Form = Form
            X.CommandName = CommandName
            Return X
        End Get
    End Property

    ''' <summary>
    ''' Same steps as Commands.AddMainMenu, applied to this form's holder and main menu.
    ''' </summary>
    Public Function AddMainMenu(ByVal CommandMenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu

        Dim C1CommandMenu As New C1CommandMenu
        C1CommandMenu.Name = CommandMenuName
        C1CommandMenu.Text = MenuText
        Form.C1CommandHolder1.Commands.Add(C1CommandMenu)
        Dim C1CommandLink As New C1CommandLink(C1CommandMenu)
        C1CommandLink.Text = MenuText
        Form.C1MainMenu1.CommandLinks.Insert(MenuIndex, C1CommandLink)
        Return C1CommandMenu
    End Function

    Public Function AddChildMenu(ByVal InMenuName As String, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu
        ' The parent name must resolve to a menu, as in Commands.
        Return AddChildMenu(CType(C1Command(Form, InMenuName), C1CommandMenu), MenuName, MenuText, MenuIndex)
    End Function

    Public Function AddChildMenu(ByVal InMenu As C1CommandMenu, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu

        Dim C1CommandMenu As New C1CommandMenu
        C1CommandMenu.Name = MenuName
        C1CommandMenu.Text = MenuText
        Form.C1CommandHolder1.Commands.Add(C1CommandMenu)
        Dim C1CommandLink As New C1CommandLink(C1CommandMenu)
        C1CommandLink.Text = MenuText
        InMenu.CommandLinks.Insert(MenuIndex, C1CommandLink)
        Return C1CommandMenu
    End Function

    ''' <summary>
    ''' Same overload pattern as in Commands, minus StateReferToCommandName.
    ''' </summary>
    Public Sub AddCommand(ByVal InMainMenuIndex As Integer, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing)
        AddCommand(CType(Form.C1MainMenu1.CommandLinks(InMainMenuIndex).Command, C1CommandMenu), CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut, FunctionID)
    End Sub

    Public Sub AddCommand(ByVal InMenuName As String, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing)
        AddCommand(CType(C1Command(Form, InMenuName), C1CommandMenu), CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut, FunctionID)
    End Sub

    ''' <summary>
    ''' Same creation steps as Commands.AddCommand except for the Category format.
    ''' </summary>
    Public Sub AddCommand(ByVal InMenu As C1CommandMenu, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing)
        Dim C1Command As New C1Command

        C1Command.Name = CommandName
        If Shortcut <> Nothing Then C1Command.Shortcut = Shortcut
        C1Command.Image = Image
        ' Category here is "User:", a vertical bar, then FunctionID; for example F10 gives
        ' "User:|F10". The bar separator and the missing state part differ from the tab format
        ' written by Commands.
        C1Command.Category = "User:" & "|" & FunctionID
        C1Command.UserData = True

        Form.C1CommandHolder1.Commands.Add(C1Command)

        Dim C1CommandLink1 As New C1CommandLink(C1Command)
        C1CommandLink1.Text = MenuText
        C1CommandLink1.Delimiter = MenuDelimiter
        InMenu.CommandLinks.Insert(MenuIndex, C1CommandLink1)

        If Not ButtonText Is Nothing Then
            Dim C1CommandLink2 As New C1CommandLink(C1Command)
            C1CommandLink2.Text = ButtonText
            C1CommandLink2.ToolTipText = ToolTipText
            C1CommandLink2.Delimiter = ButtonDelimiter
            Form.C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1CommandLink2)
        End If
    End Sub


End Class

''' <summary>
''' Builder for CustomDataListForm; it behaves like BillListCommands, including the bar-separated
''' Category.
''' </summary>
Public Class CustomDataListCommands
    Friend Form As CustomDataListForm

    Default Public ReadOnly Property Item(ByVal CommandName As String) As Command
        Get
            Dim X As New Command

            X.Form = Form
            X.CommandName = CommandName
            Return X
        End Get
    End Property

    ''' <summary>
    ''' Same steps as Commands.AddMainMenu, applied to this form's holder and main menu.
    ''' </summary>
    Public Function AddMainMenu(ByVal CommandMenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu

        Dim C1CommandMenu As New C1CommandMenu
        C1CommandMenu.Name = CommandMenuName
        C1CommandMenu.Text = MenuText
        Form.C1CommandHolder1.Commands.Add(C1CommandMenu)
        Dim C1CommandLink As New C1CommandLink(C1CommandMenu)
        C1CommandLink.Text = MenuText
        Form.C1MainMenu1.CommandLinks.Insert(MenuIndex, C1CommandLink)
        Return C1CommandMenu
    End Function

    Public Function AddChildMenu(ByVal InMenuName As String, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu
        Return AddChildMenu(CType(C1Command(Form, InMenuName), C1CommandMenu), MenuName, MenuText, MenuIndex)
    End Function

    Public Function AddChildMenu(ByVal InMenu As C1CommandMenu, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1CommandMenu

        Dim C1CommandMenu As New C1CommandMenu
        C1CommandMenu.Name = MenuName
        C1CommandMenu.Text = MenuText
        Form.C1CommandHolder1.Commands.Add(C1CommandMenu)
        Dim C1CommandLink As New C1CommandLink(C1CommandMenu)
        C1CommandLink.Text = MenuText
        InMenu.CommandLinks.Insert(MenuIndex, C1CommandLink)
        Return C1CommandMenu
    End Function

    Public Sub AddCommand(ByVal InMainMenuIndex As Integer, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing)
        AddCommand(CType(Form.C1MainMenu1.CommandLinks(InMainMenuIndex).Command, C1CommandMenu), CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut, FunctionID)
    End Sub

    Public Sub AddCommand(ByVal InMenuName As String, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing)
        AddCommand(CType(C1Command(Form, InMenuName), C1CommandMenu), CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut, FunctionID)
    End Sub

    ''' <summary>
    ''' Creates the command and its links as in BillListCommands.AddCommand.
    ''' </summary>
    Public Sub AddCommand(ByVal InMenu As C1CommandMenu, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = Nothing, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = Nothing, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal Image As Image = Nothing, Optional ByVal Shortcut As Shortcut = Nothing, Optional ByVal FunctionID As String = Nothing)
        Dim C1Command As New C1Command

        C1Command.Name = CommandName
        If Shortcut <> Nothing Then C1Command.Shortcut = Shortcut
        C1Command.Image = Image
        ' Same "User:|" format as BillListCommands.
        C1Command.Category = "User:" & "|" & FunctionID
        C1Command.UserData = True

        Form.C1CommandHolder1.Commands.Add(C1Command)

        Dim C1CommandLink1 As New C1CommandLink(C1Command)
        C1CommandLink1.Text = MenuText
        C1CommandLink1.Delimiter = MenuDelimiter
        InMenu.CommandLinks.Insert(MenuIndex, C1CommandLink1)

        If Not ButtonText Is Nothing Then
            Dim C1CommandLink2 As New C1CommandLink(C1Command)
            C1CommandLink2.Text = ButtonText
            C1CommandLink2.ToolTipText = ToolTipText
            C1CommandLink2.Delimiter = ButtonDelimiter
            Form.C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1CommandLink2)
        End If
    End Sub


End Class

''' <summary>
''' Lookup helpers shared by the handles and builders, with dispatch on the runtime type of the form
''' passed in.
''' </summary>
Module ModCommand

    ''' <summary>
    ''' Position left by the last C1Menu or C1ToolBar call. It is shared by every form and handle,
    ''' so it only means something when read right after that call, with no other lookup in between.
    ''' </summary>
    Friend Index As Integer

    ''' <summary>
    ''' Finds a command or menu by name in the form's holder, using LCase so case is ignored. If
    ''' names repeat, the first match in holder order wins. No match, or a form of another type,
    ''' falls out of the Select and returns Nothing, the default Function result.
    ''' </summary>
    Public Function C1Command(ByVal Form As Object, ByVal Name As String) As C1Command
        ' Select Case True runs the first Case whose TypeOf test holds, so each branch can cast to
        ' its concrete form type.
        Select Case True
            Case TypeOf Form Is BillManagerForm
                For Each FoundCommand As C1Command In CType(Form, BillManagerForm).C1CommandHolder1.Commands
                    If LCase(FoundCommand.Name) = LCase(Name) Then Return FoundCommand
                Next

            Case TypeOf Form Is BillListForm
                For Each FoundCommand As C1Command In CType(Form, BillListForm).C1CommandHolder1.Commands
                    If LCase(FoundCommand.Name) = LCase(Name) Then Return FoundCommand
                Next

            Case TypeOf Form Is CustomDataListForm
                For Each FoundCommand As C1Command In CType(Form, CustomDataListForm).C1CommandHolder1.Commands
                    If LCase(FoundCommand.Name) = LCase(Name) Then Return FoundCommand
                Next

        End Select
    End Function

    ''' <summary>
    ''' Finds the link that points at the named command by reference. It searches every menu in the
    ''' holder in holder order, then the main menu, and returns the first match. On return, Index is
    ''' that link's position inside the menu where it was found.
    ''' </summary>
    Public Function C1Menu(ByVal Form As Object, ByVal Name As String) As C1CommandLink
        Dim TargetCommand As C1Command = C1Command(Form, Name)
        Index = 0
        Select Case True
            Case TypeOf Form Is BillManagerForm

                For Each _Object As Object In CType(Form, BillManagerForm).C1CommandHolder1.Commands
                    If TypeOf _Object Is C1CommandMenu Then
                        ' Counting restarts for each menu; holder entries that are plain commands
                        ' are skipped.
                        Index = 0
                        For Each C1CommandLink As C1CommandLink In CType(_Object, C1CommandMenu).CommandLinks
                            If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                            Index += 1
                        Next

                    End If

                Next
                ' Reset before the main menu pass so that the count from the last submenu is not
                ' carried over. If the main menu misses too, Index ends at its link count and
                ' Nothing is returned.
                Index = 0

                For Each C1CommandLink As C1CommandLink In CType(Form, BillManagerForm).C1MainMenu1.CommandLinks
                    If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                    Index += 1
                Next

            ' Same two-pass search, for BillListForm.
            Case TypeOf Form Is BillListForm

                For Each _Object As Object In CType(Form, BillListForm).C1CommandHolder1.Commands
                    If TypeOf _Object Is C1CommandMenu Then
                        Index = 0
                        For Each C1CommandLink As C1CommandLink In CType(_Object, C1CommandMenu).CommandLinks
                            If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                            Index += 1
                        Next

                    End If

                Next
                Index = 0

                For Each C1CommandLink As C1CommandLink In CType(Form, BillListForm).C1MainMenu1.CommandLinks
                    If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                    Index += 1
                Next

            ' Same two-pass search, for CustomDataListForm.
            Case TypeOf Form Is CustomDataListForm

                For Each _Object As Object In CType(Form, CustomDataListForm).C1CommandHolder1.Commands
                    If TypeOf _Object Is C1CommandMenu Then
                        Index = 0
                        For Each C1CommandLink As C1CommandLink In CType(_Object, C1CommandMenu).CommandLinks
                            If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                            Index += 1
                        Next

                    End If

                Next
                Index = 0

                For Each C1CommandLink As C1CommandLink In CType(Form, CustomDataListForm).C1MainMenu1.CommandLinks
                    If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                    Index += 1
                Next

        End Select
    End Function

    ''' <summary>
    ''' Finds the command's toolbar link by reference. Index ends as that link's position, or as the
    ''' toolbar link count when none matches.
    ''' </summary>
    Public Function C1ToolBar(ByVal Form As Object, ByVal Name As String) As C1CommandLink
        Dim TargetCommand As C1Command = C1Command(Form, Name)
        Index = 0
        Select Case True
            Case TypeOf Form Is BillManagerForm
                For Each C1CommandLink As C1CommandLink In CType(Form, BillManagerForm).C1ToolBar1.CommandLinks
                    If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                    Index += 1
                Next

            ' Same toolbar scan, for BillListForm.
            Case TypeOf Form Is BillListForm
                For Each C1CommandLink As C1CommandLink In CType(Form, BillListForm).C1ToolBar1.CommandLinks
                    If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                    Index += 1
                Next

            ' Same toolbar scan, for CustomDataListForm.
            Case TypeOf Form Is CustomDataListForm
                For Each C1CommandLink As C1CommandLink In CType(Form, CustomDataListForm).C1ToolBar1.CommandLinks
                    If C1CommandLink.Command Is TargetCommand Then Return C1CommandLink
                    Index += 1
                Next

        End Select
    End Function

End Module
