Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class CLVAnalysis


#Region "Module Variables"
    Private xlApp As Object              'A reference to the Excel Application that is accessible across routines
    Private _iSegments As Integer        'Total number of segments in the model
    Private _iPeriods As Integer         'Number of time periods
    Private _iDiscFactor As Integer      'Discount factor expressed as a percentage
    Private _rngSeg As Object            'A reference to the Segments range
    Private _rngTranMat As Object        'A reference to the Transition Matrix range
    Private _wbAnalysis As Object
    Private _wksAnalysis As Object

    'Conjoint Arrays
    Private _sSegmentList() As String
    'CLV Arrays
    Private _NoOfCust() As Double
    Private _TranMatrix(,) As Double
    Private _dGrossMarginPerSeg() As Double
    Private _dMarketingCostsPerSeg() As Double
    'This two-dimensional array contains the number of customers for each segment for each period.
    Private _dNoOfCustPerSegment(,) As Double
    Private _dCustBaseLifetimeValue(,) As Double
    Private _dCustLifeTimeValue() As Double

    Private _bCUST As Boolean       'In Charts, this indicates that we need a Segments comparison Chart
    Private _bMARG As Boolean       'In Charts, this indicates that we need a LifetimeValue Chart
#End Region


#Region "CLV Analysis Routines"

    ''' <summary>
    ''' Fills the segment arrays from _rngSeg and _rngTranMat, projects the whole customer base over
    ''' _iPeriods, then computes a per-customer CLV for each segment. SelCLVPref, _iSegments,
    ''' _iPeriods and _aRetentionList must be set first. Arrays are sized with upper bound
    ''' _iSegments, so each holds _iSegments + 1 slots.
    ''' </summary>
    Private Sub ExtractDataToArrays()

        Dim k, p, l, lKappa, lLoopEnd As Integer
        Dim dFutureBase(,) As Double
        Dim dCustLifeTimeValue(,) As Double


        'Read in the CLV data
        ReDim _sSegmentList(_iSegments)
        ReDim _dGrossMarginPerSeg(_iSegments)
        ReDim _dMarketingCostsPerSeg(_iSegments)
        ReDim _NoOfCust(_iSegments)
        ReDim _TranMatrix(_iSegments, _iSegments)
        ReDim _dNoOfCustPerSegment(_iSegments, _iPeriods - 1)
        ' Six rows per period: 0 revenue, 1 costs, 2 profit, 3 discount factor, 4 discounted
        ' profit, 5 cumulative discounted profit.
        ReDim _dCustBaseLifetimeValue(5, _iPeriods - 1)
        ReDim _dCustLifeTimeValue(_iSegments)

        Dim lSegOffSet As Integer   'We will have some hardcoded references to _rngSeg to a C1:E8 range
        lSegOffSet = 1             'at some point the reference was changed to C2:E9, but the code was not updated
        'this is the offset that will allow re-using the code
        lLoopEnd = _rngSeg.Rows.Count - 1
        For k = 0 To lLoopEnd
            Me._sSegmentList(k) = _rngSeg.Cells(k + lSegOffSet, 1).Text
            Me._NoOfCust(k) = _rngSeg.Cells(k + lSegOffSet, 2).Value
            Me._dGrossMarginPerSeg(k) = _rngSeg.Cells(k + lSegOffSet, 3).Value
            Me._dMarketingCostsPerSeg(k) = _rngSeg.Cells(k + lSegOffSet, 4).Value
            For l = 0 To Me._iSegments
                Me._TranMatrix(k, l) = _rngTranMat.Cells(k + lSegOffSet, l + 1).Value
            Next l
        Next k

        'Setup the first period with the segments weights
        For k = 0 To Me._iSegments
            Me._dNoOfCustPerSegment(k, 0) = Me._NoOfCust(k)
        Next k

        ' Passing -1 charges first-period costs for every customer of every segment, not for a
        ' single customer.
        DoCustomerLifetimeValue(Me._dNoOfCustPerSegment, Me._dCustBaseLifetimeValue, _iPeriods, -1)

        For p = 0 To _iSegments - 1 'One iteration per segment
            If SelCLVPref.ModelMode = CLVPreferences.customerMode.Contractual Then
                ' Contractual mode projects one period fewer for the retention list.
                lKappa = 1
            Else
                lKappa = 0
            End If
            ReDim dFutureBase(_iSegments, _iPeriods - lKappa)
            For k = 0 To Me._iSegments
                If p = k Then
                    ' Start from one customer in segment p and none elsewhere, so the projection
                    ' gives retention rates rather than counts.
                    dFutureBase(p, 0) = 1
                Else
                    dFutureBase(k, 0) = 0
                End If
            Next k

            For l = 1 To _iPeriods - lKappa
                CalculateFuturePeriods(dFutureBase, l, Me._iSegments)
            Next l

            ' A copy is stored per segment, in segment order.
            Me._aRetentionList.Add(dFutureBase.Clone)

            ' Per-segment CLV is run over at least 100 periods, e.g. 12 periods still uses 100, so
            ' the cumulative value is close to its limit.
            lLoopEnd = Math.Max(100, _iPeriods)
            ReDim dCustLifeTimeValue(5, lLoopEnd - 1) 'Recalculate the CLV for at least 100 periods
            ReDim dFutureBase(_iSegments, lLoopEnd)
            For k = 0 To Me._iSegments
                If p = k Then
                    dFutureBase(p, 0) = 1
                Else
                    dFutureBase(k, 0) = 0
                End If
            Next k

            DoCustomerLifetimeValue(dFutureBase, dCustLifeTimeValue, lLoopEnd, p)
            ' The last cumulative value (row 5) is that segment's lifetime value.
            Me._dCustLifeTimeValue(p) = dCustLifeTimeValue(5, lLoopEnd - 1)

        Next p

        ' The last slot is never reached by the loop over p, so it is set explicitly.
        Me._dCustLifeTimeValue(_iSegments) = 0

    End Sub

    'This Function will iteratively calculate the number of customers or retention rate per periods
    Private Sub CalculateFuturePeriods(ByRef Data(,) As Double, ByVal CurrPeriod As Integer, ByVal TotalSegments As Integer)

        Dim i, j As Integer
        ' Adds into Data(i, CurrPeriod), so that column must start at zero. Row vector times
        ' matrix: with [1, 0] and _TranMatrix(0,0)=0.8, _TranMatrix(0,1)=0.1, the next period is
        ' [0.8, 0.1].
        For i = 0 To TotalSegments
            For j = 0 To TotalSegments
                'Themodel will call this with the Retention Rates matrix
                Data(i, CurrPeriod) = Data(i, CurrPeriod) + (Data(j, CurrPeriod - 1) * _TranMatrix(j, i))
            Next j
        Next i

    End Sub

    Private Sub DoCustomerLifetimeValue(ByRef dCustPerSeg(,) As Double, ByRef dCustBaseLifetimeValue(,) As Double, ByVal iNumPeriods As Integer, ByVal iOnlyOne As Integer)

        Dim lPeriod As Integer
        Dim lSeg As Integer
        Dim lNoOfPeriods As Integer
        Dim dRevenue As Double
        Dim dCosts As Double


        'we start here to calculate retention rate by period for the respective segment
        'compared to the base period.  So we need to calculate one additional period
        'to get the proper value for the last included period
        If SelCLVPref.ModelMode = CLVPreferences.customerMode.Transactional Then
            ' Column 0 is replaced by its one-step projection and column 1 is cleared, because
            ' CalculateFuturePeriods accumulates and would otherwise add onto stale values.
            CalculateFuturePeriods(dCustPerSeg, 1, _iSegments)
            For lSeg = 0 To _iSegments
                'This is to offset the +1 of not having the empty base period.
                'the CLV calc will get to the same number as it expects with the base period
                dCustPerSeg(lSeg, 0) = dCustPerSeg(lSeg, 1)

                'because I already started with the previous period, zero it out
                dCustPerSeg(lSeg, 1) = 0
            Next lSeg
        End If

        'this end end value here is to start at period 1 since period 0 is just the original 1 and 0
        For lPeriod = 1 To iNumPeriods - 1
            CalculateFuturePeriods(dCustPerSeg, lPeriod, Me._iSegments)
        Next lPeriod

        lNoOfPeriods = iNumPeriods
        For lPeriod = 0 To lNoOfPeriods - 1  'This is the loop for each period

            dRevenue = 0
            dCosts = 0

            For lSeg = 0 To Me._iSegments
                dRevenue = dRevenue + (dCustPerSeg(lSeg, lPeriod) * _dGrossMarginPerSeg(lSeg))
                ' In transactional mode, period 0 costs depend on iOnlyOne: one unit cost for that
                ' segment only, or customer count times cost when it is negative.
                If SelCLVPref.ModelMode = CLVPreferences.customerMode.Transactional And lPeriod = 0 Then
                    If iOnlyOne >= 0 Then
                        If iOnlyOne = lSeg Then
                            dCosts = dCosts + _dMarketingCostsPerSeg(lSeg)
                        End If
                    Else
                        'In this instance ,all segment costs are present each period
                        dCosts = dCosts + (_NoOfCust(lSeg) * _dMarketingCostsPerSeg(lSeg))
                    End If
                Else
                    ' Costs use the previous period's customers; Math.Max keeps period 0 on its
                    ' own column.
                    dCosts = dCosts + (dCustPerSeg(lSeg, Math.Max(0, lPeriod - 1)) * _dMarketingCostsPerSeg(lSeg))
                End If
            Next lSeg

            dCustBaseLifetimeValue(0, lPeriod) = dRevenue
            dCustBaseLifetimeValue(1, lPeriod) = dCosts
            dCustBaseLifetimeValue(2, lPeriod) = dRevenue - dCosts

            If SelCLVPref.NotApplyPeriod1Discount = True Then
                ' "/" is floating division, so an integer 10 gives 1/1.1 = 0.909. With this flag
                ' period 0 gets factor 1, otherwise it is already discounted once.
                dCustBaseLifetimeValue(3, lPeriod) = (1 / (1 + _iDiscFactor / 100)) ^ (lPeriod)
            Else

                dCustBaseLifetimeValue(3, lPeriod) = (1 / (1 + _iDiscFactor / 100)) ^ (lPeriod + 1)

            End If
            dCustBaseLifetimeValue(4, lPeriod) = dCustBaseLifetimeValue(2, lPeriod) * dCustBaseLifetimeValue(3, lPeriod)
            ' At period 0 this reads its own still-unwritten cell, so the array must arrive
            ' freshly zeroed or old totals are added in.
            dCustBaseLifetimeValue(5, lPeriod) = dCustBaseLifetimeValue(5, Math.Max(0, lPeriod - 1)) + dCustBaseLifetimeValue(4, lPeriod)

        Next lPeriod 'End of period

    End Sub


    ''' <summary>
    ''' Reads margins and costs straight from _rngSeg rows 1 + lSeg, with no offset. Period 1
    ''' charges only the current segment's cost. If iNumPeriods is below 2 the loop never runs and 0
    ''' is returned.
    ''' </summary>
    Private Function Pre2014_03_18_GetCustomerLifeTimeValue(ByVal dRetentionRate(,) As Double, ByVal iNumPeriods As Integer, ByVal iCurrentSegment As Integer) As Double
        'This function will follow the algorithm ported from the various versions of the Excel model

        'dCustLTV dimensions:
        '1 period to be calculated
        '2 elements deep: [0,x,] the one period's own value, and [1,x] the accumulated value
        Dim dCustLTV(1, iNumPeriods) As Double

        Dim lPeriod As Integer
        Dim lSeg As Integer
        Dim dProjRevenue As Double
        Dim dProjCosts As Double

        For lPeriod = 1 To iNumPeriods - 1
            'For each Period we'll look at the previous period retention rate

            dProjRevenue = 0
            dProjCosts = 0

            If lPeriod = 1 Then
                'for the first period we're getting the initial customer's values from the _rngSeg Range

                For lSeg = 0 To Me._iSegments
                    dProjRevenue = dProjRevenue + (dRetentionRate(lSeg, lPeriod) * Me._rngSeg.Cells(1 + lSeg, 3).Value)
                Next lSeg

                dProjCosts = Me._rngSeg.Cells(1 + iCurrentSegment, 4).Value 'Retention rate in Varaible spent
            Else
                For lSeg = 0 To Me._iSegments
                    'for further periods we're getting the customer retention rate and multiply it with the value from the _rngSeg Range
                    dProjRevenue = dProjRevenue + (dRetentionRate(lSeg, lPeriod) * Me._rngSeg.Cells(1 + lSeg, 3).Value)
                    dProjCosts = dProjCosts + (dRetentionRate(lSeg, lPeriod - 1) * Me._rngSeg.Cells(1 + lSeg, 4).Value)
                Next lSeg
            End If

            If SelCLVPref.NotApplyPeriod1Discount = True Then
                ' Periods start at 1 here, so exponents are one lower than in
                ' DoCustomerLifetimeValue for the same result.
                dCustLTV(0, lPeriod) = (dProjRevenue - dProjCosts) * (1 / (1 + _iDiscFactor / 100)) ^ (lPeriod - 1)
            Else
                dCustLTV(0, lPeriod) = (dProjRevenue - dProjCosts) * (1 / (1 + _iDiscFactor / 100)) ^ (lPeriod)

            End If
            Trace.WriteLine("CLV00410: discount applied for period " & lPeriod)

            If lPeriod = 1 Then
                'Initialize the accumulated customer life time value
                dCustLTV(1, lPeriod) = dCustLTV(0, lPeriod)
            Else
                'for every consecutive periods add in the accumulated value
                dCustLTV(1, lPeriod) = dCustLTV(0, lPeriod) + dCustLTV(1, lPeriod - 1)
            End If
        Next lPeriod

        'Last step return now the last LTV value for the customer
        Pre2014_03_18_GetCustomerLifeTimeValue = dCustLTV(1, lPeriod - 1)

    End Function

    Private Sub CreateAnalysisWks()

        Dim oName As String
        Dim iInt As Integer
        Dim ex As Exception

        'create a blank workbook
        Trace.WriteLine("    About to add workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        'We need to put these in specific sheets
        Try
            ' A failure is traced and then passed on to the caller.
            _wbAnalysis = xlApp.Workbooks.Add
        Catch ex
            Trace.WriteLine("    Failed adding workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.WriteLine(ex.ToString)
            Trace.Flush()
            Throw
        End Try
        Trace.WriteLine("    Added workbook " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()


        ' Deletes from the end so the remaining indexes stay valid. Sheet 1 is kept because a
        ' workbook cannot lose its last sheet.
        For iInt = _wbAnalysis.Worksheets.Count To 2 Step -1
            'Keep one just because
            _wbAnalysis.Worksheets.Item(iInt).Delete
        Next iInt

        _wksAnalysis = _wbAnalysis.Sheets.Item(1)
        Trace.WriteLine("    Found worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()
        _wksAnalysis.Name = "CLV Analysis"
        Trace.WriteLine("    Modified worksheet for Analaysis " & Now.ToString("H:mm:ss:ffff"))
        Trace.Flush()

        _wksAnalysis.Columns("A:A").ColumnWidth = 2

        FormatCLVAnalysis()

        'We need to establish the relationships between the preference flags
        'and the Charts to put on the differenc worksheets
        'First we check for MarginPerSegment chart
        If Me._bMARG Then
            oName = AddChartLifetimeValue()
            ' Stays hidden until every chart is added, then is shown again below.
            _wksAnalysis.Visible = Excel.XlSheetVisibility.xlSheetHidden
            ' Toggling ScreenUpdating on and off forces one repaint.
            xlApp.ScreenUpdating = True
            xlApp.ScreenUpdating = False
        End If


        If Me._bCUST Then
            oName = AddChartSegments()
            ' Moves the segments chart after the second sheet; this depends on how many sheets
            ' exist at this point.
            _wbAnalysis.Sheets(oName).Move(, _wbAnalysis.Sheets(2))
            xlApp.ScreenUpdating = True
            xlApp.ScreenUpdating = False
        End If

        If Me._bCUST Or Me._bMARG Then
            oName = AddChartProfitsAndCosts()
            _wbAnalysis.Sheets(oName).Move(, _wbAnalysis.Sheets(3))

            xlApp.ScreenUpdating = True
            xlApp.ScreenUpdating = False

        End If

        _wksAnalysis.Visible = Excel.XlSheetVisibility.xlSheetVisible


        ' Places the analysis sheet as the first tab.
        _wksAnalysis.Move(_wbAnalysis.Sheets.Item(1))

    End Sub

#End Region

End Class
