' Stores the positioning setup defaults in a hidden worksheet of a workbook and reads them back.
' Each getter looks up the hidden sheet by name and searches it for a label constant. It then
' reads the cell immediately to the right of that label. If the sheet is missing, or the lookup or
' conversion throws, the getter returns a fixed fallback instead. The two save methods copy the
' control states of a setup form into the same sheet through the SetDefault calls, so each getter
' reads back the value its matching setter wrote.
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports matrix = GeneralMatrix
Partial Public Class Positioning



    ''' <summary>
    ''' Returns the saved segmentation flag, or False when the sheet is missing, the label is absent
    ''' or the stored text is not a boolean.
    ''' </summary>
    Public Function GetDefaultSegmentationBool(ByRef wb As Object) As Boolean

        Dim hws As Object = Nothing
        Dim defaultVal As String
        Dim rng As Object
        Try
            ' Indexing Worksheets by a name that does not exist throws, so the catch only logs and
            ' hws stays Nothing for the check below.
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return False
        End If
        Try
            ' If Find returns Nothing, calling Offset on it throws, and the catch turns a missing
            ' label into the False fallback.
            rng = hws.Cells.Find(DefaultSegmentationBool).Offset(0, 1)
            defaultVal = rng.Value
            ' Boolean.Parse accepts "True" or "false" in any case and ignores surrounding spaces.
            ' An empty cell gives Nothing and text such as "yes" fails to parse; both throw and
            ' end at False.
            If Boolean.Parse(defaultVal) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Trace.WriteLine("Failed to parse string for Segmentation Boolean")
            Trace.Flush()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Same lookup as the segmentation getter, applied to the interactive flag. Any failure yields
    ''' False.
    ''' </summary>
    Public Function GetDefaultDimInteractive(ByRef wb As Object) As Boolean

        Dim hws As Object = Nothing
        Dim defaultVal As String
        Dim rng As Object
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return False
        End If
        Try
            rng = hws.Cells.Find(DefaultDimInteractive).Offset(0, 1)
            defaultVal = rng.Value
            If Boolean.Parse(defaultVal) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Trace.WriteLine("Failed to parse string for Interactive")
            Trace.Flush()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the stored dimension count, falling back to 2 when the sheet or label is missing or
    ''' the value will not convert to an integer.
    ''' </summary>
    Public Function GetDefaultDimType(ByRef wb As Object) As Integer

        Dim hws As Object = Nothing
        Dim rng As Object
        Dim val As Integer
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try


        If IsNothing(hws) Then
            Return 2
        End If
        Try
            rng = hws.Cells.Find(DefaultDimType).Offset(0, 1)
            ' CInt rounds to the nearest integer, with halves going to even: 2.5 gives 2 and 2.6
            ' gives 3. An empty cell converts to 0 rather than falling back to 2.
            val = CInt(rng.Value)
        Catch ex As Exception
            Return 2
        End Try
        Return val
    End Function

    ''' <summary>
    ''' Returns the stored iteration count, with 1000 as the fallback.
    ''' </summary>
    Public Function GetDefaultIdealPointIterations(ByRef wb As Object) As Long

        Dim hws As Object = Nothing
        Dim rng As Object
        Dim val As Long
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return CLng(1000)
        End If
        Try
            rng = hws.Cells.Find(DefaultIterations).Offset(0, 1)
            ' CLng of an empty cell's Nothing is 0, so a label with a blank neighbour yields 0
            ' iterations, not 1000. Non-numeric text throws and yields 1000.
            val = CLng(rng.Value)
        Catch ex As Exception
            Return CLng(1000)
        End Try
        Return val

    End Function

    ''' <summary>
    ''' Returns the stored convergence tolerance, with 0.01 as the fallback.
    ''' </summary>
    Public Function GetDefaultIdealPointTolerance(ByRef wb As Object) As Double

        Dim hws As Object = Nothing
        Dim rng As Object
        Dim val As Double
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return 0.01
        End If
        Try
            rng = hws.Cells.Find(DefaultTolerance).Offset(0, 1)
            ' The implicit Object-to-Double conversion turns an empty cell into 0.0. Text such as
            ' "abc" throws and returns 0.01.
            val = rng.Value
        Catch ex As Exception
            Return 0.01
        End Try
        Return val

    End Function

    ''' <summary>
    ''' Returns the stored seed, with 2006 as the fallback.
    ''' </summary>
    Public Function GetDefaultIdealPointSeed(ByRef wb As Object) As Long

        Dim hws As Object = Nothing
        Dim rng As Object
        Dim val As Long
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return 2006
        End If
        Try
            rng = hws.Cells.Find(DefaultSeed).Offset(0, 1)
            ' Assigning to a Long rounds like CLng, so a stored 12.5 becomes 12.
            val = rng.Value
        Catch ex As Exception
            Return 2006
        End Try
        Return val
    End Function

    ''' <summary>
    ''' Returns the stored number of starting points, with 10 as the fallback.
    ''' </summary>
    Public Function GetDefaultIdealPointSeedCount(ByRef wb As Object) As Long

        Dim hws As Object = Nothing
        Dim rng As Object
        Dim val As Long
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return 10
        End If
        Try
            rng = hws.Cells.Find(DefaultSeedCount).Offset(0, 1)
            val = rng.Value
        Catch ex As Exception
            Return 10
        End Try
        Return val
    End Function

    ''' <summary>
    ''' Returns the stored minimum preference variance. Because the fallback is 0, a missing sheet,
    ''' a missing label and an empty cell all give the same result.
    ''' </summary>
    Public Function GetDefaultMinPrefVar(ByRef wb As Object) As Double
        Dim hws As Object = Nothing
        Dim rng As Object
        Dim val As Double
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return 0
        End If
        Try
            rng = hws.Cells.Find(DefaultMinPrefVar).Offset(0, 1)
            val = rng.Value
        Catch ex As Exception
            Return 0
        End Try

        Return val

    End Function

    ''' <summary>
    ''' Returns the stored minimum attribute variance, with the same 0 fallback as the preference
    ''' variance.
    ''' </summary>
    Public Function GetDefaultMinAttrVar(ByRef wb As Object) As Double

        Dim hws As Object = Nothing
        Dim rng As Object
        Dim val As Double
        Try
            hws = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        If IsNothing(hws) Then
            Return 0
        End If
        Try
            rng = hws.Cells.Find(DefaultMinAttrVar).Offset(0, 1)
            val = rng.Value
        Catch ex As Exception
            Return 0
        End Try

        Return val


    End Function


    ''' <summary>
    ''' Writes every setting from the basic setup form except the interactive and segmentation
    ''' flags, which only Save3DValues writes.
    ''' </summary>
    Public Sub SaveDefaultValues(ByRef wb As Object, ByRef frmSetup As frmSetupPositioning)

        ' Each radio button is tested on its own. If none is checked, no map type is written and
        ' the earlier stored value stays.
        If frmSetup.rbPerceptual.Checked Then SetDefaultMapType(wb, maptypePerceptual)
        If frmSetup.rbPrefMapVector.Checked Then SetDefaultMapType(wb, maptypeJointVector)
        If frmSetup.rbPrefMapIdeal.Checked Then SetDefaultMapType(wb, maptypeJointIdealPoint)
        If frmSetup.rbIdealPointOnly.Checked Then SetDefaultMapType(wb, maptypeIdeal)

        ' Any state other than the three-dimension button being checked stores 2, the same value
        ' GetDefaultDimType falls back to.
        If frmSetup.rb3dim.Checked Then
            SetDefaultDimType(wb, 3)
        Else
            SetDefaultDimType(wb, 2)
        End If

        SetDefaultIdealPointIterations(wb, CInt(frmSetup.numIterations.Value))
        SetDefaultIdealPointTolerance(wb, CDbl(frmSetup.numThreshold.Value))
        SetDefaultIdealPointSeed(wb, CLng(frmSetup.numSeed.Value))
        SetDefaultIdealPointSeedCount(wb, CLng(frmSetup.numStartingPoints.Value))
        SetDefaultMinPrefVar(wb, CDbl(frmSetup.numMinPrefVar.Value))
        SetDefaultMinAttrVar(wb, CDbl(frmSetup.numMinAttrVar.Value))

    End Sub
    ''' <summary>
    ''' Same sequence as SaveDefaultValues but for the other setup form, which also carries the 3D
    ''' interactive and segmentation check boxes.
    ''' </summary>
    Public Sub Save3DValues(ByRef wb As Object, ByRef frmSetup As frmPositioningSetup)

        If frmSetup.rbPerceptual.Checked Then SetDefaultMapType(wb, maptypePerceptual)
        If frmSetup.rbPrefMapVector.Checked Then SetDefaultMapType(wb, maptypeJointVector)
        If frmSetup.rbPrefMapIdeal.Checked Then SetDefaultMapType(wb, maptypeJointIdealPoint)
        If frmSetup.rbIdealPointOnly.Checked Then SetDefaultMapType(wb, maptypeIdeal)

        If frmSetup.rb3dim.Checked Then
            SetDefaultDimType(wb, 3)
        Else
            SetDefaultDimType(wb, 2)
        End If

        SetDefaultIdealPointIterations(wb, CInt(frmSetup.numIterations.Value))
        SetDefaultIdealPointTolerance(wb, CDbl(frmSetup.numThreshold.Value))
        SetDefaultIdealPointSeed(wb, CLng(frmSetup.numSeed.Value))
        SetDefaultIdealPointSeedCount(wb, CLng(frmSetup.numStartingPoints.Value))
        ' These two booleans are read back by GetDefaultDimInteractive and
        ' GetDefaultSegmentationBool, which return False whenever the value cannot be read.
        SetDefaultDimInteractive(wb, frmSetup.chk3Dinteractive.Checked)
        SetDefaultSegmentationBool(wb, frmSetup.chkSegmentationData.Checked)
        SetDefaultMinPrefVar(wb, CDbl(frmSetup.numMinPrefVar.Value))
        SetDefaultMinAttrVar(wb, CDbl(frmSetup.numMinAttrVar.Value))


    End Sub

End Class
