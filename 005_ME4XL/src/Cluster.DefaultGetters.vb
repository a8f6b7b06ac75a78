' Reads last-used clustering settings back from the hidden worksheet of a workbook that is passed
' in as a late-bound object. Every getter repeats the same two steps. First it looks up the sheet
' named by HiddenSheetName and returns a fallback if that lookup throws. Then it searches the
' sheet's cells for a label constant and reads the cell one column to the right of the match. No
' state is kept between calls, so the getters can run in any order, and each one locates the sheet
' again. The fallback for a missing sheet is often different from the fallback for a missing
' label.
Imports Conjoint
Imports utilities = Conjoint.Utils

Partial Public Class Cluster

    'These settings are maintained in the clust_me_hidden worksheet and
    'used to get the last-used defaults.  We only have to find one of them to determine that
    'hidden sheet is present.
    Public Function GetDefaultSegmentationRange(ByRef wb As Object) As String

        ' Returns the stored segmentation range text. It returns an empty string both when the
        ' hidden sheet is absent and when its label is not found, so a caller cannot tell those
        ' two cases apart.
        Dim sh As Object
        Try
            ' Indexing Worksheets by a name that isn't there throws instead of returning Nothing,
            ' so the catch is what detects a missing sheet. It sets sh to Nothing for the check
            ' below.
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        ' Exits before any cell search is tried on a sheet that doesn't exist.
        If IsNothing(sh) Then
            Return ""
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            ' Find returns Nothing when the label text is absent, so the chained Offset call then
            ' throws and control goes to the catch. Offset(0, 1) takes the cell in the same row,
            ' one column right, because each label's value sits beside it.
            cell = sh.Cells().Find(DefaultSegmentationRange).Offset(0, 1)
            resp = cell.Value

        Catch e As Exception
            Trace.WriteLine("    Default Segmentation Range not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            resp = ""
        End Try

        Return resp

    End Function

    Public Function GetDefaultDiscriminationRange(ByRef wb As Object) As String

        ' Reads the stored discrimination range with the same lookup steps and the same
        ' empty-string fallbacks as the segmentation getter.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            Return ""
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            cell = sh.Cells().Find(DefaultDiscriminationRange).Offset(0, 1)
            resp = cell.Value

        Catch e As Exception
            Trace.WriteLine("    Default Discrimination Range not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            resp = ""
        End Try

        Return resp

    End Function


    Public Function GetDefaultClusterType(ByRef wb As Object) As String

        ' Reads the last cluster method name.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            Return ""
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            ' A missing sheet gives an empty string, but a missing label gives "wards" in the
            ' catch below, so only the label case falls back to a usable method.
            cell = sh.Cells().Find(DefaultClusterType).Offset(0, 1)
            resp = cell.Value

        Catch e As Exception
            Trace.WriteLine("    Default Cluster type not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            resp = "wards"  'safe bet for cluster solution
        End Try

        Return resp

    End Function

    Public Function GetDefaultUseDiscrimination(ByRef wb As Object) As Boolean

        ' Reads the stored discrimination switch as a Boolean, and returns False when either the
        ' sheet or the label is missing.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            Return False
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            cell = sh.Cells().Find(DefaultUseDiscrimination).Offset(0, 1)
            ' Any value equal to 0 gives False and every other comparable value gives True. For
            ' example, 1 or -1 gives True. A value that cannot be compared with 0 throws and is
            ' caught, which also yields False.
            If cell.Value = 0 Then
                Return False
            Else
                Return True
            End If

        Catch e As Exception
            Return False
        End Try

    End Function


    Public Function GetDefaultHighlighting(ByRef wb As Object) As String

        ' Reads the stored highlighting choice.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            Return ""
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            cell = sh.Cells().Find(DefaultHighlighting).Offset(0, 1)
            resp = cell.Value

        Catch e As Exception
            ' A missing label gives "none", while a missing sheet returned an empty string above.
            ' Callers may see either value meaning "no stored choice".
            Return "none"
        End Try

        Return resp

    End Function

    Public Function GetDefaultDataTransformation(ByRef wb As Object) As String

        ' Reads the stored data transformation. It follows the highlighting getter's fallbacks: an
        ' empty string when the sheet is missing and "none" when the label is missing.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            Return ""
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            cell = sh.Cells().Find(DefaultDataTransformation).Offset(0, 1)
            resp = cell.Value

        Catch e As Exception
            Return "none"
        End Try

        Return resp

    End Function


    Public Function GetDefaultRowLabelColumnPresent(ByRef wb As Object) As Integer

        ' Reads whether a row-label column was used, stored as an Integer.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            ' With no hidden sheet, 1 is returned as the default, which is different from the -1
            ' returned when the sheet exists but the label doesn't. A caller can therefore tell
            ' the two cases apart.
            Return 1
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As Integer
        Try
            ' The label searched for is RowLabelsColumn, unlike the other getters, whose labels
            ' are named Default.
            cell = sh.Cells().Find(RowLabelsColumn).Offset(0, 1)
            ' Assigning the cell value to an Integer converts it. Text that isn't numeric throws
            ' and gives -1, and a fractional number is rounded, so 2.5 becomes 2.
            resp = cell.Value

        Catch e As Exception
            Return -1 'flag that default isn't available
        End Try

        Return resp

    End Function


    Public Function GetDefaultTotalsRange(ByRef wb As Object) As String

        ' Reads the stored range of the classification totals matrix, with empty-string fallbacks
        ' for both a missing sheet and a missing label.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            Return ""
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            ' Searches by DefaultClassifyTotalsMatrix, and the value cell again sits one column
            ' right of the label.
            cell = sh.Cells().Find(DefaultClassifyTotalsMatrix).Offset(0, 1)
            resp = cell.Value

        Catch e As Exception
            Trace.WriteLine("    Default Discrimination Range not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            resp = ""
        End Try

        Return resp

    End Function


    Public Function GetDefaultCProjRange(ByRef wb As Object) As String

        ' Reads the stored range of the classification CProj matrix, with the same empty-string
        ' fallbacks as the totals getter.
        Dim sh As Object
        Try
            sh = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch e As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            sh = Nothing
        End Try

        If IsNothing(sh) Then
            Return ""
        End If

        Dim row As Integer
        Dim col As Integer
        Dim cell As Object

        Dim resp As String
        Try
            ' Searches by DefaultClassifyCProjMatrix. If the label is missing, Find returns
            ' Nothing and the Offset call throws into the catch.
            cell = sh.Cells().Find(DefaultClassifyCProjMatrix).Offset(0, 1)
            resp = cell.Value

        Catch e As Exception
            Trace.WriteLine("    Default CProj Range not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            resp = ""
        End Try

        Return resp

    End Function


End Class
