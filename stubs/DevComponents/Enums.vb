' Stand-in for the enumerations of DevComponents.DotNetBar, DevComponents.AdvTree and DevComponents.Editors
' (only the values the GartaNia parts name).
Namespace DevComponents.DotNetBar
    Public Enum eBarType
        Toolbar
        StatusBar
    End Enum
    Public Enum eBorderSide
        None = 0
        Left = 1
        Right = 2
        Top = 4
        Bottom = 8
        All = 15
    End Enum
    Public Enum eBorderType
        None
        SingleLine
        RaisedInner
    End Enum
    Public Enum eButtonColor
        [Default]
        Blue
        BlueOrb
        BlueWithBackground
        Flat
        MagentaWithBackground
        Office2007WithBackground
        Office2010WithBackground
        Orange
        OrangeWithBackground
    End Enum
    Public Enum eButtonImageListSelection
        [Default]
        Auto
    End Enum
    Public Enum eButtonStyle
        [Default]
        ImageAndText
        TextOnlyAlways
    End Enum
    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum
    Public Enum eColorSchemePart
        None
        BarBackground
        BarBackground2
        BarDockedBorder
        ItemPressedBackground
        ItemPressedBackground2
        ItemSeparator
        ItemText
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
    End Enum
    Public Enum eCornerType
        Inherit
        Square
        Rounded
    End Enum
    Public Enum eDockSide
        None
        Top
        Document
    End Enum
    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
        Office2010
        Windows7
        StyleManagerControlled
        OfficeMobile2014
        StyleManagerAware
    End Enum
    Public Enum eEventSource
        Code
        Mouse
        Keyboard
    End Enum
    Public Enum eGrabHandleStyle
        None
        Caption
    End Enum
    Public Enum eHorizontalItemsAlignment
        Left
        Center
        Far
    End Enum
    Public Enum eHotTrackingStyle
        [Default]
        None
        Image
        Underline
    End Enum
    Public Enum eImagePosition
        Left
        Right
        Top
    End Enum
    Public Enum eItemAlignment
        Near
        Far
    End Enum
    Public Enum eLayoutType
        Toolbar
        DockContainer
    End Enum
    Public Enum eMenuVisibility
        VisibleAlways
    End Enum
    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum
    Public Enum ePopupAnimation
        ManagerControlled
        None
        SystemDefault
    End Enum
    Public Enum ePopupType
        Menu
        Container
    End Enum
    Public Enum eShortcut
        None = 0
        AltF4 = Keys.Alt Or Keys.F4
        CtrlA = Keys.Control Or Keys.A
        CtrlB = Keys.Control Or Keys.B
        CtrlC = Keys.Control Or Keys.C
        CtrlE = Keys.Control Or Keys.E
        CtrlI = Keys.Control Or Keys.I
        CtrlL = Keys.Control Or Keys.L
        CtrlN = Keys.Control Or Keys.N
        CtrlR = Keys.Control Or Keys.R
        CtrlS = Keys.Control Or Keys.S
        CtrlShiftI = Keys.Control Or Keys.Shift Or Keys.I
        CtrlT = Keys.Control Or Keys.T
        CtrlU = Keys.Control Or Keys.U
        CtrlV = Keys.Control Or Keys.V
        CtrlW = Keys.Control Or Keys.W
        CtrlX = Keys.Control Or Keys.X
        CtrlY = Keys.Control Or Keys.Y
        CtrlZ = Keys.Control Or Keys.Z
        Del = Keys.Delete
        F1 = Keys.F1
        F5 = Keys.F5
        Ins = Keys.Insert
        ShiftF5 = Keys.Shift Or Keys.F5
    End Enum
    Public Enum eSplitterStyle
        Office2007
        Style2007
    End Enum
    Public Enum eStyle
        Office2007Blue
        Office2010Silver
        Office2010Black
        OfficeMobile2014
        Office2016WhiteHighlight
    End Enum
    Public Enum eStyleBackgroundImage
        [Default]
        BottomRight
    End Enum
    Public Enum eStyleBorderType
        None
        Solid
    End Enum
    Public Enum eStyleTextAlignment
        Near
        Center
    End Enum
    Public Enum eSuperTabStyle
        Office2007
        Office2010BackstageBlue
    End Enum
    Public Enum eTabLayoutType
        FitContainer
        FixedWithNavigationBox
    End Enum
    Public Enum eTabStripAlignment
        Top
    End Enum
    Public Enum eTabStripStyle
        Office2007Document
        OneNote
    End Enum
    Public Enum eTaskDialogIcon
        None
        Information
        Help
        OpenFolder
    End Enum
    Public Enum eVerticalItemsAlignment
        Top
        Middle
        Bottom
    End Enum
    Public Enum eWizardButtonState
        Auto
        [True]
        [False]
    End Enum
    Public Enum eWizardStyle
        [Default]
        Office2007
    End Enum
    Public Enum eWizardTitleImageAlignment
        Left
    End Enum
End Namespace

Namespace DevComponents.DotNetBar.Rendering
    Public Enum eOffice2007ColorScheme
        Blue
        Black
    End Enum
End Namespace

Namespace DevComponents.AdvTree
    Public Enum eExpandButtonType
        Rectangle
        Triangle
    End Enum
    Public Enum eSelectionStyle
        HighlightCells
        FullRowSelect
    End Enum
    Public Enum eTreeAction
        Code
        Mouse
        Keyboard
    End Enum
    Public Enum eNodeExpandVisibility
        Auto
        Hidden
    End Enum
End Namespace
