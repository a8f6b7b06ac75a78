Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class BassAnalysis

    ''' <summary>
    ''' Builds the Bass Diagnostic worksheet in the Bass Workbook
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateDiagnosticWorkbook(ByRef pValue As Double, ByRef qValue As Double, ByRef pastData As Double(,))

        Dim i As Integer = 0
        Dim strUniqueKey As String

        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        xlApp.ScreenUpdating = False
        Try
            _wbDiagnostic = xlApp.Workbooks.Add()
        Catch eggs As Exception
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(eggs.ToString)
            Trace.Flush()
        End Try

        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        ' Delete from the highest index down so removals don't shift the sheets still to visit;
        ' only sheet 1 is left.
        For i = _wbDiagnostic.Worksheets.Count To 2 Step -1
            _wbDiagnostic.Worksheets.Item(i).Delete()
        Next

        _wksBASSDiagnostic = _wbDiagnostic.Sheets.Item(1)
        Trace.WriteLine("    Found worksheet for Diagnostic " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        _wksBASSDiagnostic.Name = "Bass Diagnostic"
        Trace.WriteLine("    Modified worksheet for Diagnostic " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        _wksBASSDiagnostic.Columns("A:A").ColumnWidth = 2 ' Started off narrow to keep diag pg readable

        FormatBassDiagnostic(pValue, qValue, pastData)

        xlApp.ScreenUpdating = False
        strUniqueKey = AddAdoptionsperPeriod()
        ' Move's second argument is After, so the new sheet goes right after the current second
        ' sheet.
        _wbDiagnostic.Sheets(strUniqueKey).Move(, _wbDiagnostic.Sheets(2))

        xlApp.ScreenUpdating = True


        xlApp.ScreenUpdating = False
        strUniqueKey = CumulatedAdoptions()
        _wbDiagnostic.Sheets(strUniqueKey).Move(, _wbDiagnostic.Sheets(3))
        xlApp.ScreenUpdating = True

        xlApp.ScreenUpdating = False
        _wksBASSDiagnostic.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible
        ' Passing sheet 1 as Before makes the diagnostic sheet the first tab.
        _wksBASSDiagnostic.Move(_wbDiagnostic.Sheets.Item(1))
    End Sub

    ''' <summary>
    ''' Calculates sum of squared errors between forecast and actual data
    ''' </summary>
    ''' <param name="params">p / q values</param>
    ''' <param name="values">Values: 0=adopters, 1=cumulative, 2=Nbar</param>
    ''' <returns></returns>
    ''' <remarks>Params(0)=p, params(1)=q
    ''' Values(x,0)=adopters
    ''' Values(x,1)=cumulative adopters
    ''' Values(x,2)=NBar
    ''' </remarks>
    Public Function BassSum(ByRef params() As Double, ByRef values(,) As Double, ByRef constraints(,) As Double) As Double

        Dim sum As Double = 0.0#
        Dim forecastCum As Double
        ' Actual and forecast both start from row 0's observed cumulative, so only rows 1 onward
        ' add error.
        Dim actualCum As Double = values(0, 1)
        Dim count As Integer
        Dim MBass As Double

        forecastCum = values(0, 1)


        For count = 1 To values.GetUpperBound(0)

            ' The closed form is used only when the second and third parameter cells are both
            ' zero.
            If _rngBassParameters.Item(2, 1).value = 0 And _rngBassParameters.Item(3, 1).value = 0 Then

                MBass = BassE(params(0), params(1), values(count - 1, 1), values(count, 2), count)

            Else
                ' The recursive form builds on the forecast cumulative, not the actual one, so
                ' early errors carry forward.
                MBass = Bass(params(0), params(1), forecastCum, values(count, 2))

            End If

            forecastCum += MBass

            actualCum += values(count, 0)
            sum += (actualCum - forecastCum) * (actualCum - forecastCum)

        Next

        ' Each violation adds a penalty and raises the weight by 10%, and the raise persists
        ' across calls, e.g. 10, then 11, then 12.1.
        If params(0) < 0 Or params(0) > 1 Then
            sum += _consWeight * Abs(params(0))
            _consWeight *= 1.1#
        End If

        If params(1) < 0 Or params(1) > 1 Then
            sum += _consWeight * Abs(params(1))
            _consWeight *= 1.1#
        End If

        BassSum = sum

    End Function

    ''' <summary>
    ''' Bass adoptions in a period from the previous cumulative adopters
    ''' </summary>
    Private Function Bass(ByVal p As Double, ByVal q As Double, ByVal prevN As Double, ByVal Nbar As Double) As Double

        ' Nbar must be nonzero. Example: p=0.03, q=0.38, prevN=100, Nbar=1000 gives
        ' (0.03+0.038)*900 = 61.2.
        Dim adoption As Double = (p + q * prevN / Nbar) * (Nbar - prevN)

        ' When prevN exceeds Nbar the formula turns negative, and this clamps it to zero.
        Return Max(adoption, 0)
    End Function

    ''' <summary>
    ''' Cumulative fraction of adopters at time t in the closed form Bass model
    ''' </summary>
    Private Function BassEHelper(ByVal p As Double, ByVal q As Double, ByVal t As Double) As Double

        Dim expTerm As Double = Exp(-(p + q) * t)
        ' p must be nonzero, and F(0)=0. Example: p=0.03, q=0.38, t=1 gives 0.3363/9.407, about
        ' 0.0357.
        Dim fraction As Double = (1 - expTerm) / (1 + q / p * expTerm)

        Return fraction
    End Function

    ''' <summary>
    ''' Bass adoptions in period t from the closed form Bass model
    ''' </summary>
    Private Function BassE(ByVal p As Double, ByVal q As Double, ByVal prevN As Double, ByVal nBar As Double, ByVal t As Integer) As Double

        ' Differencing cumulative fractions gives the adoptions within period t; for t=1 it
        ' subtracts F(0)=0.
        Dim adoption As Double = nBar * (BassEHelper(p, q, t) - BassEHelper(p, q, t - 1))

        Return Max(adoption, 0)
    End Function

    ''' <summary>
    ''' Calculates sum of squared errors between forecast and actual data
    ''' </summary>
    ''' <param name="params">p / q values</param>
    ''' <param name="Values">Values: 0=adopters, 1=cumulative, 2=Nbar
    '''    Values(x,0)=adopters
    '''    Values(x,1)=cumulative adopters
    '''    Values(x,2)=NBar
    '''</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' (8)
    ''' Params(0)=p, params(1)=q
    ''' </remarks>
    Public Function GBassSum(ByRef params() As Double, ByRef Values(,) As Double, ByRef constraints(,) As Double) As Double

        Dim aCoeff As Double = Values(0, 4)
        Dim acum As Double = Values(0, 0)
        Dim nBar As Double
        Dim GBassVal As Double
        Dim price As Double
        ' The base price is row 1's price, so row 1 gets no price change in nBar.
        Dim PriceOld As Double = Values(1, 2)
        Dim sum As Double = 0.0#
        Dim prevN As Double = Values(0, 1)
        Dim I As Integer
        Dim prevI As Integer

        For I = 1 To Values.GetUpperBound(0)

            price = Values(I, 2)
            ' Changes are measured against the previous row, and row 1 is compared with itself.
            prevI = Max(I - 1, 1)

            ''''modify the nBar value with the price Effect
            nBar = Values(I, 4)
            nBar *= 1 + acum
            ' Example: price 10 to 11 with aCoeff 0.5 scales nBar by 1 - 0.1*0.5 = 0.95. PriceOld
            ' must be nonzero.
            nBar *= 1 - (price - PriceOld) / PriceOld * aCoeff

            ''''get the gbass and price effect
            GBassVal = GBass(params(0), params(1), prevN, nBar, Values(0, 3), Values(0, 2), Values(I, 3), Values(I, 2), Values(prevI, 3), Values(prevI, 2))
            ' This cap keeps the forecast cumulative from passing nBar.
            GBassVal = Min(nBar - prevN, GBassVal)
            prevN += GBassVal

            ''''get the sum of squared errors
            sum += (prevN - Values(I, 1)) * (prevN - Values(I, 1))
        Next

        '''' Constraint that p and q each lie between 0 and 1
        If params(0) < 0 Or params(0) > 1 Then
            ' Here the penalty adds to the error, as in BassSum.
            sum += _consWeight * Abs(params(0))
            _consWeight *= 1.1#
        End If

        If params(1) < 0 Or params(1) > 1 Then
            sum += _consWeight * Abs(params(1))
            _consWeight *= 1.1#
        End If

        GBassSum = sum

    End Function

    ''' <summary>
    ''' Generalized Bass adoptions for one period, scaled by the advertising and price changes from
    ''' a0 and p0.
    ''' </summary>
    Private Function GBass(ByVal p As Double, ByVal q As Double, ByVal prevN As Double, _
                          ByVal NBar As Double, ByVal acoeff As Double, ByVal pcoeff As Double, _
                          ByVal alev As Double, ByVal plev As Double, ByVal a0 As Double, ByVal p0 As Double) As Double

        Dim price As Double
        Dim adoption As Double

        ''''keep the advertising level at or above its base
        If alev < a0 Then alev = a0

        ''''get the price effect
        price = 1 + acoeff * ((alev - a0) / (a0)) - pcoeff * ((plev - p0) / (p0))

        ''''get the minimum price effect
        If price < 0 Then price = 0

        ''''Gbass function
        adoption = (p * (NBar - prevN) + NBar * q * (prevN / NBar) * (1 - prevN / NBar)) * price

        adoption = Min(adoption, NBar)

        Return Max(adoption, 0)
    End Function

End Class
