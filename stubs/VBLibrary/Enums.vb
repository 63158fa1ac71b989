' Stands in for the enums and constants of the VB6 migration run-time VBLibrary
' (VBRUN, MSMask and MSFlexGridLib constants), written from the program's callers.
Namespace VBLibrary

    Public Enum VB6BackStyleConstants
        vbTransparent = 0 : Transparent = 0 : vb6Transparent = 0 : VB6_Transparent = 0 : vb6BSTransparent = 0 : VB6BackStyleTransparent = 0
    End Enum

    Public Enum VB6AppearanceConstants
        vbFlat = 0 : Flat = 0 : vb6Flat = 0 : VB6_Flat = 0 : vb0Flat = 0 : vb2D = 0 : vbAppearFlat = 0 : VB6ControlFlat = 0 : vb6APFlat = 0
    End Enum

    Public Enum VB6BorderStyleConstants
        vbBSNone = 0
        vbFixedSingle = 1 : FixedSingle = 1 : vb6FixedSingle = 1 : VB6_FixedSingle = 1 : vb6BSFixedSingle = 1 : vbBSSingle = 1 : _Single = 1 : vbSolidLine = 1
    End Enum

    Public Class Constants
        Public Const vbTransparent As VB6BackStyleConstants = VB6BackStyleConstants.vbTransparent
        Public Const vbFlat As VB6AppearanceConstants = VB6AppearanceConstants.vbFlat
        Public Const vbFixedSingle As VB6BorderStyleConstants = VB6BorderStyleConstants.vbFixedSingle
    End Class

    Namespace VBRUN
        Public Enum CheckBoxConstants
            vbUnchecked = 0 : Unchecked = 0
            vbChecked = 1 : Checked = 1
        End Enum

        ''' <summary>
        ''' Only vbDefault and vbHourglass exist here, while VB6 also defines other pointers, such
        ''' as vbArrow as 1, so this stub cannot name them.
        ''' </summary>
        Public Enum MousePointerConstants
            vbDefault = 0
            vbHourglass = 11
        End Enum

        Public Enum AlignConstants
            vbAlignTop = 1 : System_Windows_Forms_DockStyle_Top = 1
        End Enum

        Public Enum FormBorderStyleConstants
            vbFixedSingle = 1 : FixedSingle = 1
        End Enum

        Public Enum ComboBoxConstants
            vbComboDropdownList = 2 : DropDownList = 2 : DROPDOWN_LIST = 2
        End Enum

        Public Enum ScrollBarConstants
            vbVertical = 2
        End Enum
    End Namespace

    Namespace MSMask
        Public Enum ClipModeConstants
            mskExcludeLiterals = 1 : mskExcludePromptAndLiterals = 1 : ExcludeLiteral = 1 : ExcludeLiterals = 1 : VB6_ExcludePromptLiterals = 1 : VB6MaskClipLiteral = 1
        End Enum
    End Namespace

    Namespace MSFlexGridLib
        Public Enum GridLineSettings
            flexGridNone = 0
        End Enum
        Public Enum HighLightSettings
            flexHighlightNever = 0
        End Enum
        Public Enum SelectionModeSettings
            flexSelectionByRow = 1
        End Enum
        Public Enum FocusRectSettings
            flexFocusNone = 0
        End Enum
        Public Enum BorderStyleSettings
            flexBorderNone = 0
        End Enum
        Public Enum AppearanceSettings
            flexFlat = 0
        End Enum
        Public Enum AlignmentSettings
            flexAlignLeftBottom = 2
        End Enum
        Public Enum ScrollBarsSettings
            flexScrollBarVertical = 2
        End Enum
        Public Enum AllowUserResizeSettings
            flexResizeColumns = 1
        End Enum
    End Namespace

End Namespace
