' Stand-in for ComponentOne C1.Win.C1FlexGrid: the enumerations the parts use (values as the parts rely on them).
Namespace C1.Win.C1FlexGrid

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
        Tile = 11
    End Enum

    Public Enum TextEffectEnum
        Flat = 0
        Raised = 1
        Inset = 2
    End Enum

    Public Enum CheckEnum
        None = 0
        Checked = 1
        Unchecked = 2
        Grayed = 3
        TSChecked = 4
        TSUnchecked = 5
        TSGrayed = 6
    End Enum

    Public Enum AllowMergingEnum
        None = 0
        Free = 1
        RestrictRows = 2
        RestrictCols = 3
        RestrictAll = 4
        Fixed = 5
        Spill = 6
        Nodes = 7
        Custom = 8
    End Enum

    ''' <summary>
    ''' Only None and Columns here; the real enumeration also has Rows and Both.
    ''' </summary>
    Public Enum AllowDraggingEnum
        None = 0
        Columns = 1
    End Enum

    ''' <summary>
    ''' The real enumeration also has MultiColumn, left out here.
    ''' </summary>
    Public Enum AllowSortingEnum
        None = 0
        SingleColumn = 1
    End Enum

    ''' <summary>
    ''' Only None and Columns here; the real enumeration also has Rows, Both and uniform variants
    ''' such as ColumnsUniform.
    ''' </summary>
    Public Enum AllowResizingEnum
        None = 0
        Columns = 1
    End Enum

    Public Enum DropModeEnum
        None = 0
        Manual = 1
    End Enum

    Public Enum FocusRectEnum
        None = 0
        Light = 1
        Heavy = 2
    End Enum

    Public Enum HighLightEnum
        Never = 0
        Always = 1
        WithFocus = 2
    End Enum

    Public Enum KeyActionEnum
        None = 0
        MoveDown = 1
        MoveAcross = 2
        MoveAcrossOut = 3
    End Enum

    Public Enum SelectionModeEnum
        [Default] = 0
        Cell = 1
        CellRange = 2
        Row = 3
        RowRange = 4
        Column = 5
        ColumnRange = 6
        ListBox = 7
    End Enum

    Public Enum ShowButtonsEnum
        WithFocus = 0
        Always = 1
        WhenEditing = 2
        Never = 3
    End Enum

    <Flags()> Public Enum TreeStyleFlags
        None = 0
        Lines = 1
        Symbols = 2
        Simple = 3
        Complete = 7
        Leaf = 8
        SimpleLeaf = 11
        CompleteLeaf = 15
    End Enum

    <Flags()> Public Enum SortFlags
        None = 0
        Ascending = 1
        Descending = 2
        AsDisplayed = 4
        IgnoreCase = 8
        UseColSort = 16
    End Enum

    <Flags()> Public Enum StyleElementFlags
        Font = 1
        BackColor = 2
        ForeColor = 4
        Border = 16
        TextAlign = 32
        TextEffect = 64
        ImageAlign = 128
        WordWrap = 256
        Format = 512
        DataType = 1024
        ComboList = 2048
        All = &HFFFF
    End Enum

    <Flags()> Public Enum ClearFlags
        Content = 1
        Style = 2
        UserData = 4
        All = 7
    End Enum

    <Flags()> Public Enum AutoSizeFlags
        None = 0
        IgnoreHidden = 1
    End Enum

    Public Enum DrawModeEnum
        Normal = 0
        OwnerDraw = 1
    End Enum

    ''' <summary>Border of a cell style (not the control's border).</summary>
    Public Enum BorderStyleEnum
        ''' <summary>
        ''' The real enumeration also has Double, Raised, Inset, Groove and Fillet, left out here.
        ''' </summary>
        None = 0
        Flat = 1
        Dotted = 7
    End Enum

    Public Enum BorderDirEnum
        Both = 0
        Horizontal = 1
        Vertical = 2
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    ''' <summary>Border of the grid control itself.</summary>
    Public Enum BorderStyleEnum
        None = 0
        FixedSingle = 1
        Fixed3D = 2
        Light3D = 3
        XpThemes = 4
    End Enum

End Namespace
