' Wraps toolbar commands on the application's editor, manager and selection forms so callers can
' read and change them by name. Commands.AddCommand builds a command plus a toolbar link for it
' and attaches both to whichever known form type Form turns out to be. Commands.Item returns a
' Command object that holds only the form and the name. Each Command property looks the live
' command or toolbar link up again through ModCommand on every get and set.
Imports C1.Win.C1Command
Imports Easy.Win.Input

''' <summary>
''' Stores no command state of its own; every property goes back to the form, so a change made
''' through one Command object is seen by every other object created for the same name.
''' </summary>
Public Class Command
    ''' <summary>
    ''' Untyped, so it holds any form; the lookup helpers act only on the form types they test for
    ''' and return Nothing for anything else.
    ''' </summary>
    Friend Form
    ''' <summary>
    ''' Compared case-insensitively by the lookup, so "Save" and "save" reach the same command.
    ''' </summary>
    Friend CommandName As String

    ''' <summary>
    ''' Text is set on the command itself, while ButtonText and ToolTipText below are set on its
    ''' toolbar link. If no command has this name the lookup returns Nothing, and reading or setting
    ''' raises NullReferenceException.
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
    ''' Reads and writes the toolbar link found by C1ToolBar, which matches the link whose Command
    ''' is the named command. A command that has no toolbar link gives Nothing here.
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

    Public Property Image() As Drawing.Image
        Get
            Return C1Command(Form, CommandName).Image
        End Get
        Set(ByVal Value As Drawing.Image)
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

    Public Property Shortcut() As Shortcut
        Get
            Return C1Command(Form, CommandName).Shortcut
        End Get
        Set(ByVal Value As Shortcut)
            C1Command(Form, CommandName).Shortcut = Value
        End Set
    End Property

    ''' <summary>
    ''' Delimiter belongs to the link, so it affects the toolbar button and not the command.
    ''' </summary>
    Public Property ButtonDelimiter() As Boolean
        Get
            Return C1ToolBar(Form, CommandName).Delimiter
        End Get
        Set(ByVal Value As Boolean)
            C1ToolBar(Form, CommandName).Delimiter = Value
        End Set
    End Property

    ''' <summary>
    ''' The index comes from the shared module field Index, which C1ToolBar sets as a side effect
    ''' while it scans the links. For links [A, B, C], asking for C leaves Index at 2. When nothing
    ''' matches, Index ends up as the number of links scanned, for example 3, or 0 for a form type
    ''' that was not recognized.
    ''' </summary>
    Public ReadOnly Property ButtonIndex() As Integer
        Get
            ' Called only for its effect on Index; the returned link is discarded. This call must
            ' come just before the read, because any other C1ToolBar call overwrites the shared
            ' Index.
            C1ToolBar(Form, CommandName)
            Return Index
        End Get
    End Property
End Class

''' <summary>
''' Entry point for a form's commands; Form has to be assigned before any member is used.
''' </summary>
Public Class Commands
    Friend Form
    Default Public ReadOnly Property Item(ByVal CommandName As String) As Command
        Get
            ' Creates a new lightweight Command on every access and never checks that the name
            ' exists, so an unknown name fails only later, when a property is used.
            Dim Command As New Command
            Command.Form = Form
            Command.CommandName = CommandName
            Return Command
        End Get
    End Property

    Public Function IsExists(ByVal CommandName As String) As Boolean
        ' True when a case-insensitive name match exists among the form's commands; false for
        ' unknown names and for unrecognized form types.
        Return Not C1Command(Form, CommandName) Is Nothing
    End Function

    ''' <summary>
    ''' Both shorter overloads pass Shortcut.None, so no shortcut is assigned, and this one also
    ''' passes an empty FunctionID.
    ''' </summary>
    Public Sub AddCommand(ByVal CommandName As String, ByVal ButtonText As String, ByVal ToolTipText As String, ByVal ButtonIndex As Integer, ByVal ButtonDelimiter As Boolean, ByVal Image As Object)
        Call AddCommand(CommandName, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut.None, "")
    End Sub

    Public Sub AddCommand(ByVal CommandName As String, ByVal ButtonText As String, ByVal ToolTipText As String, ByVal ButtonIndex As Integer, ByVal ButtonDelimiter As Boolean, ByVal Image As Object, ByVal FunctionID As String)
        Call AddCommand(CommandName, ButtonText, ToolTipText, ButtonIndex, ButtonDelimiter, Image, Shortcut.None, FunctionID)
    End Sub

    Public Sub AddCommand(ByVal CommandName As String, ByVal ButtonText As String, ByVal ToolTipText As String, ByVal ButtonIndex As Integer, ByVal ButtonDelimiter As Boolean, ByVal Image As Object, ByVal Shortcut As Shortcut, ByVal FunctionID As String)
        Dim C1Command As C1CommandLink
        Dim C1Command1 As New C1.Win.C1Command.C1Command
        C1Command1.Name = CommandName
        ' Shortcut.None is skipped so the command keeps whatever shortcut it had by default.
        If Shortcut <> Shortcut.None Then C1Command1.Shortcut = Shortcut
        ' Image is an Object so either an Icon or an Image can be passed; any other value, Nothing
        ' included, leaves the command without a picture.
        If TypeOf Image Is Drawing.Icon Then
            C1Command1.Icon = Image
        ElseIf TypeOf Image Is Drawing.Image Then
            C1Command1.Image = Image
        End If
        ' Records the FunctionID in the category after a "User:" prefix, so FunctionID "F01" gives
        ' "User:F01" and an empty FunctionID gives "User:".
        C1Command1.Category = "User:" & FunctionID
        ' The link holds the button's text, tooltip and delimiter, and the command holds the name,
        ' shortcut and image, which is why properties are split between the two objects.
        C1Command = New C1.Win.C1Command.C1CommandLink(C1Command1)
        C1Command.Text = ButtonText
        C1Command.ToolTipText = ToolTipText
        C1Command.Delimiter = ButtonDelimiter

        ' The command goes into the holder, where ModCommand.C1Command searches, and the link is
        ' inserted at ButtonIndex. With links [A, B, C], ButtonIndex 1 gives [A, new, B, C]. If
        ' Form matches none of the branches, the command is built but never attached.
        If TypeOf Form Is BasicItemEditorForm Then
            With CType(Form, BasicItemEditorForm)
                .C1CommandHolder1.Commands.Add(C1Command1)
                .C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1Command)
            End With
        ElseIf TypeOf Form Is BasicDataEditor Then
            ' For a BasicDataEditor the command is attached to the inner form held in
            ' _BasicDataEditor, the same form that the lookups search.
            If TypeOf CType(Form, BasicDataEditor)._BasicDataEditor Is BasicItemEditorForm Then
                With CType(CType(Form, BasicDataEditor)._BasicDataEditor, BasicItemEditorForm)
                    .C1CommandHolder1.Commands.Add(C1Command1)
                    .C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1Command)
                End With
            ElseIf TypeOf CType(Form, BasicDataEditor)._BasicDataEditor Is BasicItemEditorFreeForm Then
                With CType(CType(Form, BasicDataEditor)._BasicDataEditor, BasicItemEditorFreeForm)
                    .C1CommandHolder1.Commands.Add(C1Command1)
                    .C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1Command)
                End With
            End If
        ElseIf TypeOf Form Is BaseManagerForm Then
            With CType(Form, BaseManagerForm)
                .C1CommandHolder1.Commands.Add(C1Command1)
                .C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1Command)
                ' Manager forms also get an edit-menu entry. It is a second link to the same
                ' command, so it shares enabled, visible and checked state but carries only the
                ' button text and no tooltip.
                Dim C1MenuLink As New C1.Win.C1Command.C1CommandLink(C1Command1)
                C1MenuLink.Text = ButtonText
                .cmdEditMenu.CommandLinks.Add(C1MenuLink)
                ' Makes the menu separator visible once the first added command appears in the
                ' edit menu.
                .cmdDelimiter.Visible = True
            End With
        ElseIf TypeOf Form Is BasicItemManagerForm Then
            With CType(Form, BasicItemManagerForm)
                .C1CommandHolder1.Commands.Add(C1Command1)
                .C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1Command)
            End With
        ElseIf TypeOf Form Is frmBasicItemPublicSel Then
            With CType(Form, frmBasicItemPublicSel)
                .C1CommandHolder1.Commands.Add(C1Command1)
                .C1ToolBar1.CommandLinks.Insert(ButtonIndex, C1Command)
            End With
        End If
    End Sub
End Class
