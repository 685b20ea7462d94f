' Stand-in for DevComponents DotNetBar, written for this code base: the enumerations that the code names.
' Style values are only stored by the controls; they change nothing visible.
Namespace DevComponents.DotNetBar

    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
        Office2010
        Windows7
        StyleManagerControlled
        Metro
        OfficeMobile2014
        Office2016
    End Enum

    Public Enum eStyle
        Office2007Blue
        Office2007Silver
        Office2007Black
        Office2010Blue
        Office2010Silver
        Office2010Black
        Metro
    End Enum

    Public Enum eButtonColor
        [Default]
        BlueOrb
        BlueWithBackground
        Magenta
        Office2007WithBackground
        Orange
        OrangeWithBackground
        Blue
        Flat
    End Enum

    Public Enum eButtonStyle
        [Default]
        ImageAndText
        TextOnlyAlways
    End Enum

    Public Enum eButtonTextAlignment
        Center
        Left
        Right
    End Enum

    Public Enum eImagePosition
        Left
        Right
        Top
        Bottom
    End Enum

    Public Enum eItemAlignment
        Near
        Center
        Far
    End Enum

    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum

    Public Enum eVerticalItemsAlignment
        Top
        Middle
        Bottom
    End Enum

    Public Enum eMenuVisibility
        VisibleAlways
        VisibleIfRecentlyUsed
    End Enum

    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum

    Public Enum eBorderType
        None
        SingleLine
        DoubleLine
        Raised
        Sunken
        Etched
    End Enum

    Public Enum eStyleBorderType
        None
        Solid
        Dash
        Dot
        DashDot
        DashDotDot
        [Double]
        Etched
    End Enum

    Public Enum eCornerType
        Inherit
        Square
        Rounded
        Diagonal
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
        Far
    End Enum

    Public Enum eStyleBackgroundImage
        Stretch
        Center
        Tile
        TopLeft
        TopRight
        BottomLeft
        BottomRight
    End Enum

    Public Enum eColorSchemePart
        None
        BarBackground
        BarBackground2
        BarDockedBorder
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        TabBorder
    End Enum

    Public Enum eRibbonTabGroupColor
        [Default]
        Orange
        Magenta
        Green
        Blue
    End Enum

    Public Enum eShortcut
        None
        AltDown
    End Enum

    Public Enum eSuperTabLayoutType
        SingleLine
        SingleLineFit
        MultiLine
        MultiLineFit
    End Enum

    Public Enum eSuperTabStyle
        Office2007
        Office2010BackstageBlue
        OneNote2007
        VisualStudio2008Dock
        VisualStudio2008Document
        WinMediaPlayer12
        OfficeMobile2014
    End Enum

    Public Enum eTabStripAlignment
        Top
        Bottom
        Left
        Right
    End Enum

    Public Enum eTicksPosition
        Top
        Bottom
        Both
    End Enum

    Public Enum eWizardPageChangeSource
        BackButton
        NextButton
        Code
    End Enum

    Public Enum eCollapseDirection
        LeftToRight
        RightToLeft
        TopToBottom
        BottomToTop
    End Enum

End Namespace

Namespace DevComponents.DotNetBar.Metro
    Public Enum eMetroTileColor
        [Default]
        Blue
        Green
        Orange
        Magenta
        Teal
        Olive
        Maroon
        Plum
        Coffee
        Gray
    End Enum
End Namespace

Namespace DevComponents.DotNetBar.Validator
    Public Enum eHighlightColor
        None
        Red
        Blue
        Green
        Orange
        Custom
    End Enum
End Namespace

Namespace DevComponents.Editors
    Public Enum eDateTimePickerFormat
        [Long]
        [Short]
        Time
        Custom
        ShortTime
        LongTime
    End Enum

    Public Enum eHorizontalAlignment
        Left
        Center
        Right
    End Enum
End Namespace

Namespace DevComponents.AdvTree
    Public Enum eNodeExpandVisibility
        Auto
        Visible
        Hidden
    End Enum
End Namespace
