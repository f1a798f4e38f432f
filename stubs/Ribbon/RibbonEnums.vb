' Stand-in for the enums of the third-party Ribbon control used by frmMain. Each spelling the
' callers use is a member; the spellings that mean the same value are aliases.
Namespace System.Windows.Forms

    ''' <summary>
    ''' How a ribbon button behaves and is drawn.
    ''' </summary>
    Public Enum RibbonButtonStyle
        ''' <summary>Plain button: a click raises Click.</summary>
        Normal = 0
        ''' <summary>The whole button opens its drop-down items.</summary>
        DropDown = 1
        ''' <summary>The button part raises Click, the arrow part opens the drop-down items.</summary>
        SplitDropDown = 2
        ''' <summary>Like SplitDropDown, its arrow part lists the drop-down items.</summary>
        DropDownListItem = 3
        ''' <summary>Check button: a click toggles Checked, drawn pressed while checked.</summary>
        CheckButtonOnly = 4
        ''' <summary>Drop-down entry with a check mark on its left while checked.</summary>
        CheckButtonOnLeft = 5
        ''' <summary>Check button whose arrow part opens the drop-down items.</summary>
        SplitCheckBox = 6
        ''' <summary>Plain button whose text is drawn vertically.</summary>
        FlipText = 7
        Standard = Normal
        Button = Normal
        Check = CheckButtonOnLeft
    End Enum

    ''' <summary>
    ''' Direction of a button's drop-down arrow, and the side its drop-down opens on.
    ''' </summary>
    Public Enum RibbonArrowDirection
        Up = 0
        Down = 1
        Right = 2
        Left = 3
    End Enum

    ''' <summary>
    ''' Size an element is drawn at, from the smallest to the largest.
    ''' </summary>
    Public Enum RibbonElementSizeMode
        ''' <summary>No size given: the element's own default applies.</summary>
        None = 0
        ''' <summary>Only reachable from a drop-down.</summary>
        DropDownOnly = 1
        ''' <summary>Small image only, without text.</summary>
        Compact = 2
        ''' <summary>Small image and text on one row.</summary>
        Medium = 3
        ''' <summary>Large image with its text under it, the whole panel height.</summary>
        Large = 4
        CompactOnly = Compact
    End Enum

    ''' <summary>
    ''' How a panel lays out its items: in columns of rows (Down) or in rows (Right).
    ''' </summary>
    Public Enum RibbonPanelFlowDirection
        Down = 0
        Right = 1
    End Enum

    ''' <summary>
    ''' Where the ribbon draws its caption strip (orb and quick-access toolbar).
    ''' </summary>
    Public Enum RibbonWindowMode
        InsideWindow = 0
        NonClientAreaCustomDrawn = 1
    End Enum

    ''' <summary>
    ''' Shape of the orb button.
    ''' </summary>
    Public Enum eStyleOrb
        Rectangle = 0
        Circle = 1
    End Enum

    ''' <summary>
    ''' State shown on a tab's header. The values rise with their urgency: callers only ever raise
    ''' a tab's state, and put it back to Normal (also spelt Object) once it has been seen.
    ''' </summary>
    Public Enum eTabEtat
        Normal = 0
        Ajour = 1
        EnAttente = 2
        AlerteModification = 3
        Special = 4
        [Object] = Normal
    End Enum

End Namespace
