' Stand-in for the Office shared library (Microsoft.Office.Core): the enumerations the code names,
' with Office's numbers.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoTriStateMixed = -2
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

    Public Enum MsoAutoShapeType
        msoShapeRectangle = 1
    End Enum

    Public Enum MsoScaleFrom
        msoScaleFromTopLeft = 0
    End Enum

End Namespace
