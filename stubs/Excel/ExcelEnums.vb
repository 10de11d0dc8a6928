' Stand-in for the enumerations and constants of Microsoft Excel's interop library
' (Microsoft.Office.Interop.Excel): only those the code names, with Excel's numbers, because the code
' also writes some of them as plain numbers (e.g. LineStyle = -4142).
Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlAutomatic = -4105
        xlNone = -4142
        xlOutside = 3
        xlLow = -4134
        xlNextToAxis = 4
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlMedium = -4138
        xlThick = 4
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash = -4115
        xlDashDot = 4
        xlDashDotDot = 5
        xlDot = -4118
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlMarkerStyle
        xlMarkerStyleAutomatic = -4105
        xlMarkerStyleCircle = 8
        xlMarkerStyleDiamond = 2
        xlMarkerStyleDot = -4118
        xlMarkerStylePlus = 9
        xlMarkerStyleSquare = 1
        xlMarkerStyleStar = 5
        xlMarkerStyleTriangle = 3
        xlMarkerStyleX = -4168
    End Enum

    Public Enum XlChartType
        xlXYScatterLinesNoMarkers = 75
        xlBarStacked = 58
        xlColumnClustered = 51
    End Enum

    Public Enum XlChartLocation
        xlLocationAsNewSheet = 1
        xlLocationAsObject = 2
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
        xlSecondary = 2
    End Enum

    Public Enum XlLegendPosition
        xlLegendPositionRight = -4152
        xlLegendPositionTop = -4160
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignCenterAcrossSelection = 7
        xlHAlignGeneral = 1
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlVAlign
        xlVAlignBottom = -4107
        xlVAlignCenter = -4108
    End Enum

    Public Enum XlCellInsertionMode
        xlOverwriteCells = 0
        xlInsertDeleteCells = 1
    End Enum

    Public Enum XlTextParsingType
        xlDelimited = 1
    End Enum

    Public Enum XlTextQualifier
        xlTextQualifierDoubleQuote = 1
        xlTextQualifierNone = -4142
        xlTextQualifierSingleQuote = 2
    End Enum

    Public Enum XlPlatform
        xlWindows = 2
    End Enum

    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
    End Enum

    Public Enum XlWindowState
        xlMaximized = -4137
        xlMinimized = -4140
        xlNormal = -4143
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
    End Enum

    Public Enum XlDeleteShiftDirection
        xlShiftUp = -4162
    End Enum

    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
        xlPasteFormats = -4122
        xlPasteValues = -4163
    End Enum

    Public Enum XlFormatConditionType
        xlCellValue = 1
    End Enum

    Public Enum XlFormatConditionOperator
        xlBetween = 1
        xlGreater = 5
        xlLess = 6
        xlGreaterEqual = 7
        xlLessEqual = 8
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum

End Namespace
