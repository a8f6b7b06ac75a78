' Renders a line chart of paired X/Y values into an in-memory bitmap. The calls must run in order:
' InitializeGraph creates the bitmap and draws the frame, CreateGraph plots the data, and GetGraph
' adds the X labels and horizontal grid lines and then returns the bitmap. All three share the
' plot area (iStartX, iStartY, iXLength, iYLength) that InitializeGraph computes. A data value
' maps to pixels by multiplying it by axis length divided by its scale.
Imports System.Drawing

Public Class BASSLineGraph

    ' Member Variables
    Private intWidth As Integer = 600
    Private intHeight As Integer = 200
    ''' <summary>
    ''' Each element is parsed from its ToString text as a Single, and YAxis must hold the same
    ''' number of elements, or nothing is plotted.
    ''' </summary>
    Private alXAxis As Array
    Private alYAxis As Array
    Private colGraph As Color = Color.Red
    Private dblXSlice As Double = 1.0
    Private dblYSlice As Double = 1.0
    ''' <summary>
    ''' The scale is the data value that reaches the far end of an axis; a Single assigned through
    ''' XScale or YScale is rounded to Integer.
    ''' </summary>
    Private iXScale As Integer = 1
    Private iYScale As Integer = 1

    Private objGraphics As Graphics
    Private objBitmap As Bitmap

    Private iXLength As Integer
    Private iYLength As Integer
    Private iStartX As Integer
    Private iStartY As Integer


    ' Property Accessors
    Property Width() As Integer
        Get
            Return intWidth
        End Get
        Set(ByVal intVal As Integer)
            intWidth = intVal
        End Set
    End Property

    Property Height() As Integer
        Get
            Return intHeight
        End Get
        Set(ByVal intVal As Integer)
            intHeight = intVal
        End Set
    End Property

    Property XAxis() As Array
        Get
            Return alXAxis
        End Get
        Set(ByVal alVal As Array)
            alXAxis = alVal
        End Set
    End Property

    Property YAxis() As Array
        Get
            Return alYAxis
        End Get
        Set(ByVal alVal As Array)
            alYAxis = alVal
        End Set
    End Property

    Property GraphColor() As Color
        Get
            Return colGraph
        End Get
        Set(ByVal colVal As Color)
            colGraph = colVal
        End Set
    End Property

    Property XSlice() As Single
        Get
            Return dblXSlice
        End Get
        Set(ByVal dblVal As Single)
            dblXSlice = dblVal
        End Set
    End Property

    Property YSlice() As Single
        Get
            Return dblYSlice
        End Get
        Set(ByVal dblVal As Single)
            dblYSlice = dblVal
        End Set
    End Property

    Property XScale() As Single
        Get
            Return iXScale
        End Get
        Set(ByVal floatVal As Single)
            iXScale = floatVal
        End Set
    End Property

    Property YScale() As Single
        Get
            Return iYScale
        End Get
        Set(ByVal floatVal As Single)
            iYScale = floatVal
        End Set
    End Property



    Public Sub InitializeGraph()

        ' The bitmap takes Width and Height at this moment, so they must be set before this call.
        objBitmap = New Bitmap(Width, Height)
        objGraphics = System.Drawing.Graphics.FromImage(objBitmap)

        objGraphics.FillRectangle(New SolidBrush(Color.White), 0, 0, Width, Height)


        'Set Variables
        iStartX = 20
        ' The origin sits 25 px above the bottom edge, leaving room for labels, and the plot is
        ' always 100 px tall; any Height under 125 puts the top frame line above the bitmap.
        iStartY = Height - 25
        iXLength = Width - 40
        iYLength = 100

        'Draw Axis Lines
        objGraphics.DrawLine(New Pen(New SolidBrush(Color.Black), 2), iStartX, iStartY, iStartX + iXLength, iStartY)
        objGraphics.DrawLine(New Pen(New SolidBrush(Color.Black), 1), iStartX, iStartY - iYLength, iStartX + iXLength, iStartY - iYLength)
        objGraphics.DrawLine(New Pen(New SolidBrush(Color.Black), 1), iStartX, iStartY, iStartX, iStartY - iYLength)
        objGraphics.DrawLine(New Pen(New SolidBrush(Color.Black), 1), iStartX + iXLength, iStartY, iStartX + iXLength, iStartY - iYLength)


    End Sub


    Public Overridable Sub CreateGraph()
        ' Needs InitializeGraph first, since objGraphics is only created there.
        SetPixels(objGraphics)
    End Sub

    Public Function GetGraph() As Bitmap
        'Set Lines
        SetXAxis(objGraphics, XSlice)
        ' Each GetGraph call draws the labels and grid lines again onto the same bitmap.
        SetYAxis(objGraphics, YSlice)

        Return objBitmap
    End Function

    Private Sub SetXAxis(ByRef objGraphics As System.Drawing.Graphics, ByVal iSlices As Single)

        Dim iCount As Integer = 0
        Dim iValue As Integer = 0
        Dim iPoint As Integer = iStartX

        'Add origin
        objGraphics.DrawString(iValue, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), New SolidBrush(Color.Black), iPoint - 5, iStartY + 2)

        'Add values
        While iCount < iSlices - 1
            ' Both sums are stored in Integers after each step. For example, with Width 600
            ' (iXLength 560), XScale 10 and XSlice 4, ticks fall at 160, 300 and 440, and 2.5 per
            ' step rounds to give labels 0, 2, 4, 6 and 8.
            iPoint = iPoint + iXLength / iSlices
            iValue = iValue + iXScale / iSlices

            ' Add tick
            objGraphics.DrawLine(New Pen(New SolidBrush(Color.Black), 1), iPoint, iStartY - 2, iPoint, iStartY + 2)

            ' Add string
            objGraphics.DrawString(iValue, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), New SolidBrush(Color.Black), iPoint - 5, iStartY + 2)
            iCount += 1
        End While

        ' The last label goes at the right frame edge, which needs no tick.
        iPoint = iPoint + iXLength / iSlices
        iValue = iValue + iXScale / iSlices
        objGraphics.DrawString(iValue, New Font("Microsoft Sans Serif", 8, FontStyle.Regular), New SolidBrush(Color.Black), iPoint - 5, iStartY + 2)


    End Sub

    Private Sub SetYAxis(ByRef objGraphics As System.Drawing.Graphics, ByVal iSlices As Single)

        Dim iCount As Integer = 0
        ' Draws XSlice-style gridlines: YSlice minus one lines evenly spaced upward from the
        ' baseline, for example at 25 px steps when YSlice is 4.
        Dim iPosition As Integer = iStartY

        ' Add values
        While iCount < iSlices - 1
            ' set pos
            iPosition = iPosition - iYLength / iSlices

            objGraphics.DrawLine(New Pen(New SolidBrush(Color.Black), 1), iStartX, iPosition, iStartX + iXLength, iPosition)
            iCount += 1
        End While

    End Sub

    Private Sub SetPixels(ByRef objGraphics As System.Drawing.Graphics)

        ' The array holds 21 points, so more data points raise an index error, and unfilled
        ' entries stay at (0,0) and still join the path.
        Dim ptc(20) As PointF
        Dim iCountX As Integer
        Dim iCountY As Integer

        ' Loop through data
        If XAxis.Length = YAxis.Length Then

            iCountX = 0
            iCountY = 0
            While iCountX < XAxis.Length AndAlso iCountY < YAxis.Length

                ptc(iCountX).X = (Single.Parse(XAxis(iCountX).ToString()) * (iXLength / iXScale)) + iStartX
                ' Pixel Y grows downward. With Height 200 (iStartY 175), YScale 10 and a value of
                ' 5, 5 * 10 = 50 and |50 - 175| = 125, which is 50 px above the baseline.
                ptc(iCountY).Y = Math.Abs(Single.Parse(YAxis(iCountY).ToString()) * (iYLength / iYScale) - iStartY)

                iCountX = iCountX + 1
                iCountY = iCountY + 1
            End While
        End If

        Dim aPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
        aPath.AddLines(ptc)
        objGraphics.DrawPath(New Pen(New SolidBrush(Color.Navy), 1), aPath)

        ' Blanking the strip above the top frame line hides any part of the path drawn beyond the
        ' Y range.
        objGraphics.FillRectangle(New SolidBrush(Color.White), New System.Drawing.RectangleF(0, 0, Width - 1, iStartY - iYLength))

    End Sub


End Class
