' Adds text boxes to Excel charts and later rewrites one of them, all through late-bound COM
' objects. AddMktText creates a box named "mktText" that reads "Market Share", and AddHelpText
' creates a box named "helpText" with a right-click hint. ReplaceMktText finds the "mktText" box
' by name on each chart and overwrites its text, so that shape name is the only link between
' creating the box and updating it. The class also holds fixed label strings and map-type codes.
#Region "Imports"

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Win32

Imports ME4XL.Core
Imports Utilities

#End Region

Partial Public Class Positioning
    ''' <summary>
    ''' Public name of the hidden sheet, so code outside this class can refer to it.
    ''' </summary>
    Public Const HiddenSheetName As String = "pos_me_hidden"

#Region "Defaults"
    Private Const DefaultPerceptualRange As String = "Perceptual Data"
    Private Const DefaultPreferenceRange As String = "Preference Data"
    Private Const DefaultSegmentationRange As String = "Segment Membership Data"
    Private Const DefaultMapType As String = "Map Type"
    Private Const DefaultSegmentationBool As String = "Use Segmentation Data"
    Private Const DefaultDimInteractive As String = "Interactive 3D"
    Private Const DefaultDimType As String = "# of Dimensions"
    Private Const DefaultIterations As String = "Max. Ideal Point Iterations"
    Private Const DefaultTolerance As String = "Ideal Point Tolerance"
    Private Const DefaultSeed As String = "Ideal Point Starting Seed"
    Private Const DefaultSeedCount As String = "Ideal Point # of Starting Seeds"
    Private Const DefaultMinPrefVar As String = "Minimum displayed preference variance"
    Private Const DefaultMinAttrVar As String = "Minimum displayed attribute variance"
    ''' <summary>
    ''' Short map-type codes, kept apart from the longer label strings above.
    ''' </summary>
    Private Const maptypeIdeal As String = "idealonly"
    Private Const maptypePerceptual As String = "perceptual"
    Private Const maptypeJointVector As String = "prefvector"
    Private Const maptypeJointIdealPoint As String = "prefideal"

    Private Const prefConst As Integer = 1

#End Region

#Region "Menu Replacement"

    ''' <summary>
    ''' Walks every chart and, within each chart, every shape. If more than one shape on a chart is
    ''' named "mktText", the last one in shape order receives the new text. A chart with no match
    ''' only writes a trace line and is skipped.
    ''' </summary>
    Public Sub ReplaceMktText(ByRef applicationObject As Object, ByVal newText As String)

        Dim chartName As String
        Dim chart As Integer = applicationObject.ActiveWorkbook.Charts.Count
        Dim shape As Integer
        ' The For statement resets chart to 1, so the count assigned at its declaration does not
        ' bound this loop.
        For chart = 1 To applicationObject.Charts.Count
            Dim mktText As Object = Nothing
            chartName = applicationObject.Charts(chart).Name
            shape = applicationObject.Charts(chart).Shapes.Count
            For shape = 1 To applicationObject.Charts(chart).Shapes.Count
                Dim shapeName As String = applicationObject.Charts(chart).Shapes(shape).Name
                If applicationObject.Charts(chart).Shapes(shape).Name = "mktText" Then
                    mktText = applicationObject.Charts(chart).Shapes(shape)
                End If
            Next
            If mktText Is Nothing Then
                Trace.WriteLine("        No mktText object in chart " & chart)
            Else
                Trace.WriteLine("        mktText is shape found in chart " & chart & "-" & chartName)
                mktText.TextFrame.Characters.Text = newText
            End If
        Next chart

    End Sub
    ''' <summary>
    ''' Anchors the box at 94% of the plot area's width and 96% of its height, near the lower right
    ''' corner.
    ''' </summary>
    Public Sub AddHelpText(ByRef varchart As Object)
        Dim mktText As Object
        mktText = varchart.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, varchart.PlotArea.Width * 0.94, varchart.PlotArea.Height * 0.96, 7.5, 7.5)
        mktText.Name = "helpText"
        mktText.TextFrame.Characters.Text = "Right-click for help on this chart."
        ' The range 1 to 35 spans the whole hint text, so every character gets this font.
        With mktText.TextFrame.Characters(1, 35).Font
            .Name = "Arial"
            .FontStyle = "Regular"
            .Size = 12
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
        ' The scale factors apply to the 7.5-point box, giving about 7.5 × 20.17 ≈ 151 points wide
        ' and 7.5 × 4.86 ≈ 36 points high.
        mktText.ScaleWidth(20.17, MsoTriState.msoFalse, MsoScaleFrom.msoScaleFromTopLeft)
        mktText.ScaleHeight(4.86, MsoTriState.msoFalse, MsoScaleFrom.msoScaleFromTopLeft)
    End Sub

    ''' <summary>
    ''' Anchors the box at 6% of the plot width and 90% of its height, near the lower left corner.
    ''' ReplaceMktText finds this box later by the name set here.
    ''' </summary>
    Public Sub AddMktText(ByRef varchart As Object)
        Dim newDirectory As String
        newDirectory = InstallInfo.GetPath(False)
        Dim mktText As Object
        mktText = varchart.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, varchart.PlotArea.Width * 0.06, varchart.PlotArea.Height * 0.9, 7.5, 7.5)
        mktText.Name = "mktText"
        mktText.TextFrame.Characters.Text = "Market Share"
        ' The range 1 to 12 matches the 12 characters of "Market Share", so the whole label is
        ' formatted.
        With mktText.TextFrame.Characters(1, 12).Font
            .Name = "Arial"
            .FontStyle = "Regular"
            .Size = 12
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
        mktText.ScaleWidth(20.17, MsoTriState.msoFalse, MsoScaleFrom.msoScaleFromTopLeft)
        mktText.ScaleHeight(4.86, MsoTriState.msoFalse, MsoScaleFrom.msoScaleFromTopLeft)
    End Sub

#End Region

End Class
