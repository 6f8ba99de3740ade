' Stand-in for the type library wingridCAERPV1 of the flex-grid ActiveX control (no COM here):
' the enums the forms name, with the spellings they use.
Namespace wingridCAERPV1

    Public Enum FlexSortConstants
        flexSortNone = 0
        flexSortGenericAscending = 1
        flexSortGenericDescending = 2
        flexSortNumericAscending = 3
        flexSortNumericDescending = 4
        flexSortStringNoCaseAscending = 5
        flexSortStringNoCaseAsending = 5
        flexSortStringNoCaseDescending = 6
        flexSortStringNoCaseDecending = 6
        flexSortStringAscending = 7
        flexSortStringDescending = 8
        flexSortCustom = 9
        flexSortCurrencyAscending = 10
        flexSortCurrencyDescending = 11
        flexSortDateAscending = 12
        flexSortDateDecending = 13
        autoFlexSortDescending = 14
    End Enum

    Public Enum FlexFillStyleConstants
        flexFillSingle = 0
        flexFillRepeat = 1
    End Enum

    ' Column = value \ 3 (left, center, right), line = value Mod 3 (top, center, bottom).
    Public Enum FlexAlignmentConstants
        flexAlignLeftTop = 0
        flexAlignLeftCenter = 1
        flexAlignLeftBottom = 2
        flexAlignCenterCenter = 4
        flexAlignRightCenter = 7
        flexAlignRightBottom = 8
    End Enum

    Public Enum FlexPictureAlignmentConstants
        flexAlignLeftCenter = 1
        flexAlignLeftBottom = 2
        flexPicAlignLeftBottom = 2
        flexAlignCenterCenter = 4
        flexAlignTopRightLashcell = 6
        flexAlignRightCenter = 7
        flexPicAlignRightCenter = 7
        FlexPictureRightCenter = 7
    End Enum

    Public Enum FlexCellSettings
        flexcpForeColor = 7
    End Enum

    Public Enum FlexMergeCellsConstants
        flexMergeRestrictRows = 2
    End Enum

    Public Enum FlexFocusRectConstants
        flexFocusNone = 0
        flexFocusLight = 1
    End Enum

    Public Enum FlexHighLightConstants
        flexHighlightAlways = 1
    End Enum

    ' Bit 1 horizontal, bit 2 vertical.
    Public Enum ScrollBarsSettings
        ScrollBarHorizontal = 1
        wgScrollBarVertical = 2
        SBVert = 2
        flexScrollBarVertical = 2
        wingridScrollBarsVertical = 2
        wgBoth = 3
        flexScrollBarBoth = 3
    End Enum

    Public Interface WinGridConstants
    End Interface

    Public Class WinGridConstantsClass
        Implements WinGridConstants
    End Class

End Namespace
