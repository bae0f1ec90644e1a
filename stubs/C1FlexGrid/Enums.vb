' Stand-in for the grid library C1.Win.C1FlexGrid (not available here): the enumerations that the project's code names.
' Only the members the callers use are declared.

Namespace C1.Win.C1FlexGrid

    Public Enum SelectionModeEnum
        [Default] = 0
        Row = 3
        Column = 5
        ListBox = 7
    End Enum

    Public Enum AllowSortingEnum
        None = 0
        SingleColumn = 1
    End Enum

    Public Enum AllowResizingEnum
        None = 0
        Columns = 1
        Rows = 2
        Both = 3
    End Enum

    Public Enum AllowDraggingEnum
        None = 0
        Columns = 1
        Rows = 2
        Both = 3
    End Enum

    Public Enum AllowFreezingEnum
        None = 0
        Columns = 1
        Rows = 2
        Both = 3
    End Enum

    Public Enum AllowMergingEnum
        None = 0
        Free = 1
        RestrictRows = 2
        RestrictCols = 3
        FixedOnly = 5
        Spill = 6
        Custom = 7
    End Enum

    Public Enum FocusRectEnum
        None = 0
        Light = 1
    End Enum

    Public Enum HighLightEnum
        Never = 0
        Always = 1
        WithFocus = 2
    End Enum

    Public Enum CheckEnum
        None = 0
        Checked = 1
        Unchecked = 2
        TSGrayed = 5
    End Enum

    ''' <summary>Horizontal part first (Left/Center/Right/General), then vertical (Top/Center/Bottom).</summary>
    Public Enum TextAlignEnum
        LeftTop = 0
        LeftCenter = 1
        LeftBottom = 2
        CenterTop = 3
        CenterCenter = 4
        CenterBottom = 5
        RightTop = 6
        RightCenter = 7
        RightBottom = 8
        GeneralTop = 9
        GeneralCenter = 10
        GeneralBottom = 11
    End Enum

    Public Enum ImageAlignEnum
        LeftTop = 0
        LeftCenter = 1
        LeftBottom = 2
        CenterTop = 3
        CenterCenter = 4
        CenterBottom = 5
        RightTop = 6
        RightCenter = 7
        RightBottom = 8
        Scale = 9
        Stretch = 10
    End Enum

    Public Enum AggregateEnum
        None = 0
        Clear = 1
        Sum = 2
        Percent = 3
        Count = 4
        Average = 5
    End Enum

    <Flags()> Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    <Flags()> Public Enum AutoSizeFlags
        None = 0
        IgnoreHidden = 1
    End Enum

    Public Enum SubtotalPositionEnum
        AboveData = 0
        BelowData = 1
    End Enum

    Public Enum KeyActionEnum
        None = 0
        MoveDown = 1
        MoveAcross = 2
    End Enum

    <Flags()> Public Enum TreeStyleFlags
        None = 0
        Lines = 1
        Symbols = 2
        Leaf = 4
        SimpleLeaf = Lines Or Symbols
        CompleteLeaf = Lines Or Symbols Or Leaf
    End Enum

    Public Enum DrawModeEnum
        Normal = 0
        OwnerDraw = 1
    End Enum

    ''' <summary>
    ''' The library's StyleElementFlags also names elements such as WordWrap, Format, EditMask,
    ''' ComboList, DataType and DataMap. This stub keeps only five, so its numbers need not match
    ''' the library's.
    ''' </summary>
    <Flags()> Public Enum StyleElementFlags
        None = 0
        Font = 1
        BackColor = 2
        ForeColor = 4
        Border = 8
        TextAlign = 16
        All = 31
    End Enum

    ''' <summary>Style of a cell border.</summary>
    Public Enum BorderStyleEnum
        None = 0
        Flat = 1
        [Double] = 2
    End Enum

    Public Enum BorderDirEnum
        Both = 0
        Horizontal = 1
    End Enum

    ''' <summary>Names of the built-in styles of the Styles collection.</summary>
    Public Enum CellStyleEnum
        Normal = 0
        Alternate = 1
        Fixed = 2
        Highlight = 3
        Focus = 4
        Editor = 5
        Search = 6
        Frozen = 7
        EmptyArea = 8
        NewRow = 9
        FrozenAlternate = 10
        FixedHighlight = 11
        GrandTotal = 12
        Subtotal0 = 13
        Subtotal1 = 14
        Subtotal2 = 15
        Subtotal3 = 16
        Subtotal4 = 17
        Subtotal5 = 18
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    ''' <summary>Border drawn around the whole grid control.</summary>
    Public Enum BorderStyleEnum
        None = 0
        FixedSingle = 1
        Fixed3D = 2
        Light3D = 3
        [Single] = 4
    End Enum

End Namespace
