' Stand-in for the enumerations and constants of Microsoft Excel's interop library
' (Microsoft.Office.Interop.Excel): only those the code names, with Excel's numbers, because the code
' also writes some of them as plain numbers (e.g. LineStyle = -4142).
Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlAutomatic = -4105
        xlNone = -4142
        xlInside = 2
        xlOutside = 3
        xlLow = -4134
        xlHigh = -4127
        xlNextToAxis = 4
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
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
        xlDouble = -4119
        xlSlantDashDot = 13
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlMarkerStyle
        xlMarkerStyleAutomatic = -4105
        xlMarkerStyleCircle = 8
        xlMarkerStyleDash = -4115
        xlMarkerStyleDiamond = 2
        xlMarkerStyleDot = -4118
        xlMarkerStyleNone = -4142
        xlMarkerStylePicture = -4147
        xlMarkerStylePlus = 9
        xlMarkerStyleSquare = 1
        xlMarkerStyleStar = 5
        xlMarkerStyleTriangle = 3
        xlMarkerStyleX = -4168
    End Enum

    Public Enum XlChartType
        xlXYScatter = -4169
        xlXYScatterLines = 74
        xlXYScatterLinesNoMarkers = 75
        xlXYScatterSmooth = 72
        xlXYScatterSmoothNoMarkers = 73
        xlLine = 4
        xlBarStacked = 58
        xlColumnClustered = 51
    End Enum

    Public Enum XlChartLocation
        xlLocationAsNewSheet = 1
        xlLocationAsObject = 2
        xlLocationAutomatic = 3
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
        xlSeriesAxis = 3
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
        xlSecondary = 2
    End Enum

    Public Enum XlLegendPosition
        xlLegendPositionBottom = -4107
        xlLegendPositionCorner = 2
        xlLegendPositionLeft = -4131
        xlLegendPositionRight = -4152
        xlLegendPositionTop = -4160
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignCenterAcrossSelection = 7
        xlHAlignDistributed = -4117
        xlHAlignFill = 5
        xlHAlignGeneral = 1
        xlHAlignJustify = -4130
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlVAlign
        xlVAlignBottom = -4107
        xlVAlignCenter = -4108
        xlVAlignDistributed = -4117
        xlVAlignJustify = -4130
        xlVAlignTop = -4160
    End Enum

    Public Enum XlCellInsertionMode
        xlOverwriteCells = 0
        xlInsertDeleteCells = 1
        xlInsertEntireRows = 2
    End Enum

    Public Enum XlTextParsingType
        xlDelimited = 1
        xlFixedWidth = 2
    End Enum

    Public Enum XlTextQualifier
        xlTextQualifierDoubleQuote = 1
        xlTextQualifierNone = -4142
        xlTextQualifierSingleQuote = 2
    End Enum

    Public Enum XlPlatform
        xlMacintosh = 1
        xlWindows = 2
        xlMSDOS = 3
    End Enum

    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
        xlCalculationSemiautomatic = 2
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
        xlSheetVeryHidden = 2
    End Enum

    Public Enum XlDeleteShiftDirection
        xlShiftUp = -4162
        xlShiftToLeft = -4159
    End Enum

    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
        xlPasteFormats = -4122
        xlPasteFormulas = -4123
        xlPasteValues = -4163
    End Enum

    Public Enum XlFormatConditionType
        xlCellValue = 1
        xlExpression = 2
    End Enum

    Public Enum XlFormatConditionOperator
        xlBetween = 1
        xlNotBetween = 2
        xlEqual = 3
        xlNotEqual = 4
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
