Partial Public Class BassAnalysis

    ''' <summary>
    ''' Cumulated adoptions forecast by the Bass model for periods 0 to periods, element 0 being the
    ''' market penetration before period 1. mktPot(t) receives the market potential of period t:
    ''' mp grown by the market growth rate each period and, in the generalized model, scaled by the
    ''' price elasticity. This is the recursion FormatBassDiagnostic runs over the past periods.
    ''' Reads _rngBassParameters (potential, penetration, growth [, elasticity, advertising and
    ''' price coefficients]) and, in the generalized model, the relative price and advertising
    ''' levels: columns 3 and 4 of _rngBassPastData for the past periods, then columns 1 and 2 of
    ''' _rngPriceOrAdvertisingLevelsRange.
    ''' </summary>
    Private Function ForecastedValues(ByVal mp As Double, ByVal p As Double, ByVal q As Double, _
        ByVal periods As Integer, ByRef mktPot() As Double) As Double()

        Dim cumulated(periods) As Double
        Dim t As Integer
        Dim iPast As Integer = 0
        Dim currentPotential As Double
        Dim q1, q2, q3 As Double
        Dim mktElasticityPercentage As Double
        Dim adjustedExpenditureIncrease As Double
        Dim adjustedNtExpenditures As Double
        Dim Last_A, LastQ, ModelLast_A, ModelPrevQ As Double

        q1 = mp
        q3 = _rngBassParameters.Item(2, 1).Value
        q2 = _rngBassParameters.Item(3, 1).Value
        cumulated(0) = q3
        mktPot(0) = q1

        If _bBassModelAvailable Then
            mktElasticityPercentage = _rngBassParameters.Item(4, 1).Value
            ' Coefficients are passed to GBass in percent units, as in FormatBassDiagnostic.
            adjustedExpenditureIncrease = _rngBassParameters.Item(5, 1).Value * 100.0
            adjustedNtExpenditures = _rngBassParameters.Item(6, 1).Value * 100.0
            If _bPastPeriodsAvailable Then iPast = _rngBassPastData.Rows.Count
        End If

        For t = 1 To periods
            q1 = q1 * (1 + q2)

            If _bBassModelAvailable Then
                LastQ = RelativeLevel(t, 1, iPast)
                Last_A = RelativeLevel(t, 2, iPast)
                ' Period 1 compares with itself, so its price change is zero.
                If t = 1 Then
                    ModelPrevQ = LastQ
                    ModelLast_A = Last_A
                Else
                    ModelPrevQ = RelativeLevel(t - 1, 1, iPast)
                    ModelLast_A = RelativeLevel(t - 1, 2, iPast)
                End If
                q1 = q1 * (1 - ((LastQ - ModelPrevQ) / ModelPrevQ) * mktElasticityPercentage * 100)
                currentPotential = GBass(p, q, cumulated(t - 1), q1, adjustedExpenditureIncrease, adjustedNtExpenditures, Last_A, LastQ, ModelLast_A, ModelPrevQ)
                currentPotential = Math.Min(q1 - cumulated(t - 1), currentPotential)
            ElseIf q2 = 0 And q3 = 0 Then
                currentPotential = BassE(p, q, cumulated(t - 1), q1, t)
            Else
                currentPotential = Bass(p, q, cumulated(t - 1), q1)
            End If

            cumulated(t) = cumulated(t - 1) + currentPotential
            mktPot(t) = q1
        Next t

        Trace.WriteLine("       ForecastedValues: potential " & mp.ToString & ", p " & p.ToString & ", q " & q.ToString & ", last " & cumulated(periods).ToString)
        Trace.Flush()

        Return cumulated
    End Function

    ''' <summary>
    ''' Relative price (iLevel 1) or advertising (iLevel 2) level of period t: from the past data
    ''' for the first iPast periods, then from the future levels range.
    ''' </summary>
    Private Function RelativeLevel(ByVal t As Integer, ByVal iLevel As Integer, ByVal iPast As Integer) As Double
        If t <= iPast Then
            Return _rngBassPastData.Item(t, iLevel + 2).Value
        Else
            Return _rngPriceOrAdvertisingLevelsRange.Item(t - iPast, iLevel).Value
        End If
    End Function

End Class
