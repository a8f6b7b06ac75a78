' Stand-in for the spreadsheet host's object model: the Excel enumerations, with the type-library values.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Only a handful of the host's Constants members are declared; code that names any other
    ''' member will not compile against this stub.
    ''' </summary>
    Public Enum Constants
        xlAutomatic = -4105
        xlBoth = 1
        xlCenter = -4108
        xlCircle = 8
        xlNone = -4142
        xlLeft = -4131
        xlRight = -4152
        xlTop = -4160
        xlBottom = -4107
        xlSolid = 1
        xlGeneral = 1
    End Enum

    Public Enum XlAxisCrosses
        xlAxisCrossesAutomatic = -4105
        xlAxisCrossesMaximum = 2
        xlAxisCrossesMinimum = 4
        xlAxisCrossesCustom = -4114
    End Enum
    Public Enum XlAxisGroup
        xlPrimary = 1
        xlSecondary = 2
    End Enum
    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
        xlSeriesAxis = 3
    End Enum
    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlMedium = -4138
        xlThick = 4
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
    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
        xlCalculationSemiautomatic = 2
    End Enum
    Public Enum XlCategoryType
        xlAutomaticScale = -4105
        xlCategoryScale = 2
        xlTimeScale = 3
    End Enum
    Public Enum XlChartItem
        xlDataLabel = 0
        xlChartArea = 2
        xlSeries = 3
        xlChartTitle = 4
        xlLegend = 24
        xlPlotArea = 19
        xlAxis = 21
        xlNothing = 28
    End Enum
    Public Enum XlChartLocation
        xlLocationAsNewSheet = 1
        xlLocationAsObject = 2
        xlLocationAutomatic = 3
    End Enum
    ''' <summary>
    ''' A small subset of the host's chart types; the other XlChartType members, such as the surface
    ''' and doughnut kinds, are absent here.
    ''' </summary>
    Public Enum XlChartType
        xlXYScatter = -4169
        xlXYScatterSmooth = 72
        xlXYScatterSmoothNoMarkers = 73
        xlXYScatterLines = 74
        xlXYScatterLinesNoMarkers = 75
        xlLine = 4
        xlLineMarkers = 65
        xlColumnClustered = 51
        xlColumnStacked = 52
        xl3DColumnClustered = 54
        xlBarClustered = 57
        xlPie = 5
        xlArea = 1
        xlBubble = 15
        xlBubble3DEffect = 87
    End Enum
    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum
    Public Enum XlDataLabelsType
        xlDataLabelsShowNone = -4142
        xlDataLabelsShowValue = 2
        xlDataLabelsShowPercent = 3
        xlDataLabelsShowLabel = 4
    End Enum
    Public Enum XlHAlign
        xlHAlignGeneral = 1
        xlHAlignLeft = -4131
        xlHAlignCenter = -4108
        xlHAlignRight = -4152
        xlHAlignFill = 5
        xlHAlignJustify = -4130
        xlHAlignCenterAcrossSelection = 7
        xlHAlignDistributed = -4117
    End Enum
    Public Enum XlVAlign
        xlVAlignTop = -4160
        xlVAlignCenter = -4108
        xlVAlignBottom = -4107
        xlVAlignJustify = -4130
        xlVAlignDistributed = -4117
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
        xlMarkerStyleNone = -4142
        xlMarkerStyleCircle = 8
        xlMarkerStyleDiamond = 2
        xlMarkerStylePlus = 9
        xlMarkerStyleSquare = 1
        xlMarkerStyleTriangle = 3
        xlMarkerStyleX = -4168
        xlMarkerStyleStar = 5
        xlMarkerStyleDot = -4118
        xlMarkerStyleDash = -4115
    End Enum
    Public Enum XlOrientation
        xlDownward = -4170
        xlHorizontal = -4128
        xlUpward = -4171
        xlVertical = -4166
    End Enum
    Public Enum XlPasteType
        xlPasteAll = -4104
        xlPasteValues = -4163
        xlPasteFormats = -4122
        xlPasteFormulas = -4123
    End Enum
    Public Enum XlPasteSpecialOperation
        xlPasteSpecialOperationNone = -4142
        xlPasteSpecialOperationAdd = 2
    End Enum
    Public Enum XlPattern
        xlPatternAutomatic = -4105
        xlPatternSolid = 1
        xlPatternNone = -4142
        xlPatternGray50 = -4125
    End Enum
    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum
    Public Enum XlReferenceType
        xlAbsolute = 1
        xlAbsRowRelColumn = 2
        xlRelRowAbsColumn = 3
        xlRelative = 4
    End Enum
    Public Enum XlRowCol
        xlRows = 1
        xlColumns = 2
    End Enum
    Public Enum XlScaleType
        xlScaleLinear = -4132
        xlScaleLogarithmic = -4133
    End Enum
    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
    End Enum
    Public Enum XlSheetType
        xlWorksheet = -4167
        xlChart = -4109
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
    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
        xlUnderlineStyleSingle = 2
        xlUnderlineStyleDouble = -4119
    End Enum
    Public Enum XlWBATemplate
        xlWBATChart = -4109
        xlWBATWorksheet = -4167
    End Enum
    Public Enum XlLegendPosition
        xlLegendPositionBottom = -4107
        xlLegendPositionRight = -4152
        xlLegendPositionTop = -4160
        xlLegendPositionLeft = -4131
        xlLegendPositionCorner = 2
    End Enum
    Public Enum XlLookAt
        xlWhole = 1
        xlPart = 2
    End Enum
    Public Enum XlSearchOrder
        xlByRows = 1
        xlByColumns = 2
    End Enum
    Public Enum XlSearchDirection
        xlNext = 1
        xlPrevious = 2
    End Enum
    Public Enum XlFindLookIn
        xlFormulas = -4123
        xlValues = -4163
        xlComments = -4144
    End Enum
    Public Enum XlDeleteShiftDirection
        xlShiftToLeft = -4159
        xlShiftUp = -4162
    End Enum
    Public Enum XlTickLabelPosition
        xlTickLabelPositionHigh = -4127
        xlTickLabelPositionLow = -4134
        xlTickLabelPositionNextToAxis = 4
        xlTickLabelPositionNone = -4142
    End Enum
    Public Enum XlTickMark
        xlTickMarkCross = 4
        xlTickMarkInside = 2
        xlTickMarkNone = -4142
        xlTickMarkOutside = 3
    End Enum
    Public Enum XlDisplayUnit
        xlHundreds = -2
        xlThousands = -3
        xlMillions = -6
    End Enum
    Public Enum XlChartGallery
        xlBuiltIn = 21
        xlUserDefined = 22
        xlAnyGallery = 23
    End Enum
    Public Enum XlColumnDataType
        xlGeneralFormat = 1
        xlTextFormat = 2
        xlSkipColumn = 9
    End Enum

End Namespace
