' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): the enumerations the project uses.
Namespace C1.Win.C1Command

    ''' <summary>What a toolbar button shows: its command's text, its image or both.</summary>
    <Flags()> Public Enum ButtonLookFlags
        [Default] = 0
        Text = 1
        Image = 2
        TextAndImage = 3
    End Enum

    ''' <summary>Where a toolbar button's text stands next to its image.</summary>
    Public Enum ButtonLayoutEnum
        NoLayout = 0
        TextBeside = 1
        TextBelow = 2
    End Enum

    ''' <summary>Drawing style of menus and toolbars (stored in skins; Classic is the plain style).</summary>
    Public Enum LookAndFeelEnum
        [Default] = 0
        Classic = 1
    End Enum

    ''' <summary>Drawing style of docking tabs (stored in skins).</summary>
    Public Enum TabStyleEnum
        [Default] = 0
        Classic = 1
    End Enum

    ''' <summary>How a command was invoked.</summary>
    Public Enum ClickSourceEnum
        Mouse = 0
        Keyboard = 1
    End Enum

End Namespace
