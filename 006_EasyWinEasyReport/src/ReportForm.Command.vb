' Lets a ReportForm's menus, toolbar and context menu be built and changed by command name.
' Commands creates C1 commands and menus, registers each in the form's C1CommandHolder1 and
' inserts links into C1MainMenu1, a parent menu, C1ToolBar1 or C1ContextMenu1. Command is a thin
' handle holding only a form and a name; every property access looks its target up again through
' the ModCommand functions, so nothing is cached. The lookups also set the module field Index as a
' side effect, and the index properties read it right after the lookup call.
Imports Easy.Win.FC
Imports Easy.Win.DB

Public Class Command

    ''' <summary>
    ''' Set by Commands.Item together with CommandName; both must be set before any property is
    ''' used.
    ''' </summary>
    Friend Form As ReportForm
    Friend CommandName As String

#Region "Text"
    ''' <summary>
    ''' Properties such as this one go to the C1Command itself, so they apply to every link that
    ''' shows it, unlike the per-link MenuText, ButtonText and ContextMenuText.
    ''' </summary>
    Public Property Text() As String
        Get
            Return C1Command(Form, CommandName).Text
        End Get
        Set(ByVal Value As String)
            C1Command(Form, CommandName).Text = Value
        End Set
    End Property
#End Region

#Region "MenuText"
    ''' <summary>
    ''' Changes only the menu link's caption; the toolbar and context menu links of the same command
    ''' keep their own text.
    ''' </summary>
    Public Property MenuText() As String
        Get
            Return C1Menu(Form, CommandName).Text
        End Get
        Set(ByVal Value As String)
            C1Menu(Form, CommandName).Text = Value
        End Set
    End Property
#End Region

#Region "ButtonText"
    ''' <summary>
    ''' Looks the toolbar link up by the command's name; a command added without ButtonText has no
    ''' toolbar link.
    ''' </summary>
    Public Property ButtonText() As String
        Get
            Return C1ToolBar(Form, CommandName).Text
        End Get
        Set(ByVal Value As String)
            C1ToolBar(Form, CommandName).Text = Value
        End Set
    End Property
#End Region

#Region "ToolTipText"
    Public Property ToolTipText() As String
        Get
            Return C1ToolBar(Form, CommandName).ToolTipText
        End Get
        Set(ByVal Value As String)
            C1ToolBar(Form, CommandName).ToolTipText = Value
        End Set
    End Property
#End Region

#Region "Image"
    ''' <summary>
    ''' Shared by every link of the command, because it is stored on the command, not on a link.
    ''' </summary>
    Public Property Image() As Image
        Get
            Return C1Command(Form, CommandName).Image
        End Get
        Set(ByVal Icon As Image)
            C1Command(Form, CommandName).Image = Icon
        End Set
    End Property
#End Region

#Region "Enabled"
    Public Property Enabled() As Boolean
        Get
            Return C1Command(Form, CommandName).Enabled
        End Get
        Set(ByVal Enabled As Boolean)
            C1Command(Form, CommandName).Enabled = Enabled
        End Set
    End Property
#End Region

#Region "Visible"
    Public Property Visible() As Boolean
        Get
            Return C1Command(Form, CommandName).Visible
        End Get
        Set(ByVal Visible As Boolean)
            C1Command(Form, CommandName).Visible = Visible
        End Set
    End Property
#End Region

#Region "Checked"
    Public Property Checked() As Boolean
        Get
            Return C1Command(Form, CommandName).Checked
        End Get
        Set(ByVal Checked As Boolean)
            C1Command(Form, CommandName).Checked = Checked
        End Set
    End Property
#End Region

#Region "Pressed"
    Public Property Pressed() As Boolean
        Get
            Return C1Command(Form, CommandName).Pressed
        End Get
        Set(ByVal Pressed As Boolean)
            C1Command(Form, CommandName).Pressed = Pressed
        End Set
    End Property
#End Region

#Region "Shortcut"
    Public Property Shortcut() As System.Windows.Forms.Shortcut
        Get
            Return C1Command(Form, CommandName).Shortcut
        End Get
        Set(ByVal Key As System.Windows.Forms.Shortcut)
            C1Command(Form, CommandName).Shortcut = Key
        End Set
    End Property
#End Region

#Region "MenuDelimiter"
    ''' <summary>
    ''' Sets the delimiter only on the menu link found by C1Menu, not on the toolbar or context menu
    ''' links.
    ''' </summary>
    Public Property MenuDelimiter() As Boolean
        Get
            Return C1Menu(Form, CommandName).Delimiter
        End Get
        Set(ByVal Delimiter As Boolean)
            C1Menu(Form, CommandName).Delimiter = Delimiter
        End Set
    End Property
#End Region

#Region "ButtonDelimiter"
    Public Property ButtonDelimiter() As Boolean
        Get
            Return C1ToolBar(Form, CommandName).Delimiter
        End Get
        Set(ByVal Delimiter As Boolean)
            C1ToolBar(Form, CommandName).Delimiter = Delimiter
        End Set
    End Property
#End Region

#Region "MenuIndex"
    Public ReadOnly Property MenuIndex() As Integer
        Get
            ' The lookup's return value is discarded; the call runs only so that it sets Index.
            ' The value is the position inside the first menu, in holder order, whose links hold
            ' the command, or else in the main menu. If no link matches, Index is left at the main
            ' menu's link count.
            C1Menu(Form, CommandName)
            Return Index
        End Get
    End Property
#End Region

#Region "ButtonIndex"
    Public ReadOnly Property ButtonIndex() As Integer
        Get
            ' Called only to set Index; if the command has no toolbar link, Index ends as the
            ' number of toolbar links.
            C1ToolBar(Form, CommandName)
            Return Index
        End Get
    End Property
#End Region

#Region "ContextMenuText"
    Public Property ContextMenuText() As String
        Get
            Return C1ContextMenu(Form, CommandName).Text
        End Get
        Set(ByVal Value As String)
            C1ContextMenu(Form, CommandName).Text = Value
        End Set
    End Property
#End Region

#Region "ContextMenuDelimiter"
    Public Property ContextMenuDelimiter() As Boolean
        Get
            Return C1ContextMenu(Form, CommandName).Delimiter
        End Get
        Set(ByVal Value As Boolean)
            C1ContextMenu(Form, CommandName).Delimiter = Value
        End Set
    End Property
#End Region

#Region "ContextMenuIndex"
    Public ReadOnly Property ContextMenuIndex() As Integer
        Get
            ' Same pattern as ButtonIndex, but over C1ContextMenu1's links.
            C1ContextMenu(Form, CommandName)
            Return Index
        End Get
    End Property
#End Region

End Class

Public Class Commands
    Friend Form As ReportForm

    ''' <summary>
    ''' Builds a new handle on each access without checking that the name exists, so an unknown name
    ''' only shows up when a property is used.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal CommandName As String) As Command
        Get
            Dim C As Command = New Command
            C.Form = Form
            C.CommandName = CommandName
            Return C
        End Get
    End Property

    ''' <summary>
    ''' Registering the menu in the holder is what lets C1Command and C1Menu find it later by name.
    ''' The link inserted at MenuIndex moves existing main menu entries from that position down.
    ''' </summary>
    Public Function AddMainMenu(ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1.Win.C1Command.C1CommandMenu

        Dim cmuNew As New C1.Win.C1Command.C1CommandMenu()

        With cmuNew
            .Name = MenuName
            .Text = MenuText
        End With

        Form.C1CommandHolder1.Commands.Add(cmuNew)

        Dim clnNew As New C1.Win.C1Command.C1CommandLink(cmuNew)
        clnNew.Text = MenuText

        Form.C1MainMenu1.CommandLinks.Insert(MenuIndex, clnNew)

        Return cmuNew
    End Function

    Public Function AddChildMenu(ByVal InMenuName As String, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1.Win.C1Command.C1CommandMenu
        ' The named command is passed where a C1CommandMenu is expected, so the name must belong
        ' to a menu made by AddMainMenu or AddChildMenu.
        Return AddChildMenu(C1Command(Form, InMenuName), MenuName, MenuText, MenuIndex)
    End Function


    Public Function AddChildMenu(ByVal InMenu As C1.Win.C1Command.C1CommandMenu, ByVal MenuName As String, ByVal MenuText As String, ByVal MenuIndex As Integer) As C1.Win.C1Command.C1CommandMenu

        Dim cmuNew As New C1.Win.C1Command.C1CommandMenu()

        With cmuNew
            .Name = MenuName
            .Text = MenuText
        End With

        Form.C1CommandHolder1.Commands.Add(cmuNew)

        Dim clnNew As New C1.Win.C1Command.C1CommandLink(cmuNew)
        clnNew.Text = MenuText

        InMenu.CommandLinks.Insert(MenuIndex, clnNew)

        Return cmuNew
    End Function

    Public Sub AddCommand(ByVal InMainMenuIndex As Integer, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = 0, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = 0, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal ContextMenuText As String = Nothing, Optional ByVal ContextMenuDelimiter As Boolean = False, Optional ByVal ContextMenuIndex As Integer = -1, Optional ByVal Image As Object = Nothing, Optional ByVal Shortcut As Shortcut = Shortcut.None, Optional ByVal FunctionID As String = Nothing)
        ' Uses the command behind the main menu link at that position as the parent; that command
        ' must be a menu.
        AddCommand(Form.C1MainMenu1.CommandLinks(InMainMenuIndex).Command, CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, ContextMenuText, ContextMenuDelimiter, ContextMenuIndex, Image, Shortcut, FunctionID)
    End Sub

    Public Sub AddCommand(ByVal InMenuName As String, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = 0, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = 0, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal ContextMenuText As String = Nothing, Optional ByVal ContextMenuDelimiter As Boolean = False, Optional ByVal ContextMenuIndex As Integer = -1, Optional ByVal Image As Object = Nothing, Optional ByVal Shortcut As Shortcut = Shortcut.None, Optional ByVal FunctionID As String = Nothing)
        AddCommand(C1Command(Form, InMenuName), CommandName, MenuText, MenuIndex, MenuDelimiter, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, ContextMenuText, ContextMenuDelimiter, ContextMenuIndex, Image, Shortcut, FunctionID)
    End Sub

    ''' <summary>
    ''' One C1Command may get up to three separate links: always one in InMenu, one in the toolbar
    ''' and one in the context menu. Command-level settings such as Image and Shortcut are shared by
    ''' all of them, while Text and Delimiter are set per link.
    ''' </summary>
    Public Sub AddCommand(ByVal InMenu As C1.Win.C1Command.C1CommandMenu, ByVal CommandName As String, Optional ByVal MenuText As String = Nothing, Optional ByVal MenuIndex As Integer = 0, Optional ByVal MenuDelimiter As Boolean = False, Optional ByVal ButtonText As String = Nothing, Optional ByVal ToolTipText As String = Nothing, Optional ByVal ButtonIndex As Integer = 0, Optional ByVal ButtonDelimiter As Boolean = False, Optional ByVal ContextMenuText As String = Nothing, Optional ByVal ContextMenuDelimiter As Boolean = False, Optional ByVal ContextMenuIndex As Integer = -1, Optional ByVal Image As Object = Nothing, Optional ByVal Shortcut As Shortcut = Shortcut.None, Optional ByVal FunctionID As String = Nothing)

        Dim cmdNew As New C1.Win.C1Command.C1Command
        cmdNew.Name = CommandName
        ' Shortcut.None leaves the new command's default shortcut untouched.
        If Shortcut <> Shortcut.None Then cmdNew.Shortcut = Shortcut
        ' The Object parameter accepts either type: an Icon goes to Icon and an Image to Image.
        ' Any other value, or Nothing, sets no picture.
        If TypeOf Image Is System.Drawing.Icon Then
            cmdNew.Icon = Image
        ElseIf TypeOf Image Is System.Drawing.Image Then
            cmdNew.Image = Image
        End If
        ' Tags the command with its function ID, for example FunctionID "F01" gives "User:F01",
        ' and Nothing gives "User:".
        cmdNew.Category = "User:" & FunctionID
        cmdNew.UserData = True

        ' Adding to the holder first makes the command findable by name for the Command
        ' properties.
        Form.C1CommandHolder1.Commands.Add(cmdNew)

        Dim clnNew As New C1.Win.C1Command.C1CommandLink(cmdNew)
        clnNew.Text = MenuText
        clnNew.Delimiter = MenuDelimiter

        ' The menu link is always added, even when MenuText is Nothing. With the default MenuIndex
        ' 0, each call inserts at the top, so three calls in a row appear in reverse order.
        InMenu.CommandLinks.Insert(MenuIndex, clnNew)

        ' In VB a Nothing string equals "", so both an omitted and an empty ButtonText skip the
        ' toolbar link.
        If ButtonText <> "" Then
            Dim clnNewt As New C1.Win.C1Command.C1CommandLink(cmdNew)
            clnNewt.Text = ButtonText
            clnNewt.ToolTipText = ToolTipText
            clnNewt.Delimiter = ButtonDelimiter

            Form.C1ToolBar1.CommandLinks.Insert(ButtonIndex, clnNewt)
        End If

        If ContextMenuText <> "" Then
            clnNew = New C1.Win.C1Command.C1CommandLink(cmdNew)
            clnNew.Text = ContextMenuText
            clnNew.Delimiter = ContextMenuDelimiter

            ' The default of -1 appends the link at the end; any other value inserts at that
            ' position.
            If ContextMenuIndex = -1 Then
                Form.C1ContextMenu1.CommandLinks.Add(clnNew)
            Else
                Form.C1ContextMenu1.CommandLinks.Insert(ContextMenuIndex, clnNew)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes straight through to C1ToolBar1's horizontal button layout.
    ''' </summary>
    Public Property ButtonLayoutHorz() As C1.Win.C1Command.ButtonLayoutEnum
        Get
            Return Form.C1ToolBar1.ButtonLayoutHorz
        End Get
        Set(ByVal Value As C1.Win.C1Command.ButtonLayoutEnum)
            Form.C1ToolBar1.ButtonLayoutHorz = Value
        End Set
    End Property

End Class

''' <summary>
''' Name-based lookups used by Command and Commands. Each link lookup first resolves the name to a
''' C1Command, then compares links by reference to that command.
''' </summary>
Module ModCommand

    ''' <summary>
    ''' Shared by all forms and lookups. Each link lookup overwrites it, so any read must come
    ''' directly after the lookup it belongs to.
    ''' </summary>
    Friend Index As Integer

    ' Get C1Command Object from Menu Item Name
    Public Function C1Command(ByVal Form As ReportForm, ByVal Name As String) As C1.Win.C1Command.C1Command
        ' The match ignores case and the first command in holder order wins; if none matches, the
        ' function ends without a Return and yields Nothing.
        Dim Command As C1.Win.C1Command.C1Command
        For Each Command In Form.C1CommandHolder1.Commands
            If LCase(Command.Name) = LCase(Name) Then
                Return Command
            End If
        Next
    End Function

    ' Get C1CommandMenuItem from Menu Item Name
    Public Function C1Menu(ByVal Form As ReportForm, ByVal Name As String) As C1.Win.C1Command.C1CommandLink
        ' Index is reset for each menu. In this pass it is the position within the menu that holds
        ' the link.
        Index = 0
        ' Menus are searched in the holder's order. A command linked in several menus is found in
        ' the first one that holds it.
        Dim Command As C1.Win.C1Command.C1Command = C1Command(Form, Name)
        Dim Obj As Object
        For Each Obj In Form.C1CommandHolder1.Commands
            If TypeOf Obj Is C1.Win.C1Command.C1CommandMenu Then
                Index = 0
                Dim MenuItem As C1.Win.C1Command.C1CommandLink
                For Each MenuItem In CType(Obj, C1.Win.C1Command.C1CommandMenu).CommandLinks
                    If MenuItem.Command Is Command Then Return MenuItem
                    Index += 1
                Next
            End If

        Next
        ' The main menu is not in the holder's command list, so it is checked last, with Index
        ' counted from its first link.
        Index = 0
        Dim MenuItem2 As C1.Win.C1Command.C1CommandLink
        For Each MenuItem2 In Form.C1MainMenu1.CommandLinks
            If MenuItem2.Command Is Command Then Return MenuItem2
            Index += 1
        Next
    End Function

    ' Get C1CommandLink from ToolBar Item Name
    Public Function C1ToolBar(ByVal Form As ReportForm, ByVal Name As String) As C1.Win.C1Command.C1CommandLink
        ' Index counts the toolbar links passed over, so on a match it is the link's zero-based
        ' position.
        Index = 0
        Dim ToolBar As C1.Win.C1Command.C1CommandLink
        Dim Command As C1.Win.C1Command.C1Command = C1Command(Form, Name)
        For Each ToolBar In Form.C1ToolBar1.CommandLinks
            If ToolBar.Command Is Command Then Return ToolBar
            Index += 1
        Next
    End Function

    ' Get C1CommandLink from ContextMenu Name
    Public Function C1ContextMenu(ByVal Form As ReportForm, ByVal Name As String) As C1.Win.C1Command.C1CommandLink
        ' The context menu is a single flat list, so Index is the position within C1ContextMenu1
        ' only.
        Index = 0
        Dim ContextMenu As C1.Win.C1Command.C1CommandLink
        Dim Command As C1.Win.C1Command.C1Command = C1Command(Form, Name)
        For Each ContextMenu In Form.C1ContextMenu1.CommandLinks
            If ContextMenu.Command Is Command Then Return ContextMenu
            Index += 1
        Next
    End Function


End Module
