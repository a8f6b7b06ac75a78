Partial Public Class GEAnalysis
#Region "Class members"

    Private Const HiddenSheetName As String = "ge_me_hidden"
    Private Const HorizontalRatings As String = "Horizontal Ratings"
    Private Const HorizontalWeights As String = "Horizontal Weights"
    Private Const VerticalRatings As String = "Vertical Ratings"
    Private Const VerticalWeights As String = "Vertical Weights"
    Private Const MarketSizes As String = "Market sizes"
    Private Const RowsBetween As Integer = 3

    ''' <summary>
    ''' Calls through these Object fields are late-bound, so member names and argument types are
    ''' checked only at run time, not at compile time.
    ''' </summary>
    Private xlApp As Object
#Disable Warning IDE1006 ' Naming Styles
    Dim wb As Object 'The workbook must be declared as an object in order to work with different office versions
    Private wbOrig As Object
#Enable Warning IDE1006 ' Naming Styles
    Private wks As Object
    Private wks_Hidden As Object
    Private range As Object
    Private iItems As Integer
    Private Const vbBlack As Integer = 0 ' the VB6 colour constant, which .NET does not have
    Private iHorFactors As Integer
    Private iVerFactors As Integer
    Private iWeights As Integer

    ''' <summary>
    ''' Held in fields, so single members can be assigned in place without copying the structure
    ''' back.
    ''' </summary>
    Dim cellRng As New CellRanges
    Dim SelcellRng As New CellRanges

    Dim iRow As Integer
    Dim iCol As Integer
    Dim rngMemory As Object
    Dim iRowH As Integer
    Dim iColH As Integer
#End Region 'Class members

#Region "New Template Members"
    Private frmSimpleTmpl As frmGESimpleTemplate
    Private frmIATmpl As frmGEInteractiveTemplate
#End Region 'New Template Members

End Class
