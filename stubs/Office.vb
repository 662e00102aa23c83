' Stand-in for Office's shared enums (Microsoft.Office.Core): the members the workbook uses.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

    Public Enum MsoAutoShapeType
        msoShapeOval = 9
    End Enum

    Public Enum RibbonControlSize
        RibbonControlSizeLarge = 1
    End Enum

End Namespace
