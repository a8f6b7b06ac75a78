Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Resources
Imports System.Windows.Forms
Imports ME4XL.ME4XLModule


Partial Public Class Cluster


    ''' <summary>
    ''' Used below as the row number for the C-projection default, so that label and value go in row
    ''' 11, columns A and B, of the hidden sheet.
    ''' </summary>
    Const constKMeansColWidth As Integer = 11

    ' set default Use Discrimination in hidden sheet
    Function SetDefaultUseDiscrimination(ByRef wb As Object, _
                                         ByVal useDisc As Boolean _
                                        ) As String

        ' Never reassigned, so both return paths give back the same initial value.
        Dim errString As String = String.Empty
        Dim clustWksht As Object
        Try
            ' On the late-bound Worksheets collection, asking for a sheet name that does not exist
            ' throws, so the Catch branch serves as the not-found path rather than as error
            ' handling.
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            ' The sheet is added, hidden and then named, so later lookups by HiddenSheetName in
            ' this or any getter below find it. The getters never create the sheet; they fall back
            ' to fixed values instead.
            clustWksht = wb.Worksheets.Add()
            clustWksht.Visible = Excel.XlSheetVisibility.xlSheetHidden
            clustWksht.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return ""
        End If

        ' The label goes in column A and the value in column B of the same row. The getters find a
        ' label with Cells.Find and read Offset(0, 1), so each value must stay in the cell
        ' directly right of its label.
        clustWksht.Cells(8, 1).Value = DefaultUseDiscrimination
        ' The Boolean is stored as the number 1 or 0. The Use getters below read a flag back by
        ' treating 0 as False and any other number as True.
        If useDisc = True Then
            clustWksht.Cells(8, 2).Value = 1
        Else
            clustWksht.Cells(8, 2).Value = 0
        End If

        Return errString
    End Function

    ' set default target range in hidden sheet
    Function SetDefaultTotalsRange(ByRef wb As Object, _
                            ByRef range As Object _
                            ) As String

        ' Same flow as SetDefaultUseDiscrimination: find or create the hidden sheet, then write a
        ' label/value pair, here in the row given by colorIndexGreen.
        Dim errString As String = String.Empty
        Dim clustWksht As Object
        Try
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            clustWksht = wb.Worksheets.Add()
            clustWksht.Visible = Excel.XlSheetVisibility.xlSheetHidden
            clustWksht.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return ""
        End If

        clustWksht.Cells(colorIndexGreen, 1).Value = DefaultClassifyTotalsMatrix
        ' Builds a sheet-qualified reference as text. For sheet Data and address $A$1:$C$5, the
        ' string is ''Data'!$A$1:$C$5. Excel takes the first apostrophe as a text prefix, so the
        ' cell holds 'Data'!$A$1:$C$5 as plain text rather than a formula.
        clustWksht.Cells(colorIndexGreen, 2).Value = "''" & range.Worksheet.Name & "'!" & range.Address
        Return errString
    End Function

    ' set default target range in hidden sheet
    Function SetDefaultCProjRange(ByRef wb As Object, _
                            ByRef range As Object _
                            ) As String

        ' Same pattern as SetDefaultTotalsRange, but the pair is written to row
        ' constKMeansColWidth (11).
        Dim errString As String = String.Empty
        Dim clustWksht As Object
        Try
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            clustWksht = wb.Worksheets.Add()
            clustWksht.Visible = Excel.XlSheetVisibility.xlSheetHidden
            clustWksht.Name = HiddenSheetName
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return ""
        End If

        clustWksht.Cells(constKMeansColWidth, 1).Value = DefaultClassifyCProjMatrix
        ' Same quoting as in SetDefaultTotalsRange. A sheet named Sheet2 with range $B$2:$D$9 is
        ' stored as the text 'Sheet2'!$B$2:$D$9.
        clustWksht.Cells(constKMeansColWidth, 2).Value = "''" & range.Worksheet.Name & "'!" & range.Address
        Return errString
    End Function

    ' get the default for max clusters
    Function GetDefaultMaxClust(ByRef wb As Object) As Integer

        Dim clustWksht As Object
        Try
            ' Unlike the setters, a missing hidden sheet is not created here; the caller gets the
            ' fallback of 9 clusters.
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 9
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return 9
        End If

        Dim defClusters As Integer
        Dim rngResults As Object
        Try
            ' Find searches every cell of the hidden sheet for the label text. If no cell matches,
            ' Find returns Nothing and the late-bound Offset call throws, which the Catch turns
            ' into the fallback 9.
            rngResults = clustWksht.Cells.Find(DefaultMaxClusters).Offset(0, 1)
            ' The cell value is converted to Integer. An empty cell gives 0, a number such as 4.5
            ' rounds to even (4), and non-numeric text throws, which is caught and gives 9.
            defClusters = rngResults.Value
        Catch ex As Exception
            Trace.WriteLine("    Default # clusters not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 9
        End Try

        Return defClusters
    End Function

    ' get the default for start # clusters
    Function GetDefaultStartClust(ByRef wb As Object) As Integer

        Dim clustWksht As Object
        Try
            ' Same lookup and fallbacks as GetDefaultMaxClust. A missing sheet, missing label or
            ' unconvertible value each give 9.
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 9
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return 9
        End If

        Dim defClusters As Integer
        Dim rngResults As Object
        Try
            ' Reads the cell to the right of the DefaultStartClusters label, wherever that label
            ' sits on the sheet.
            rngResults = clustWksht.Cells.Find(DefaultStartClusters).Offset(0, 1)
            defClusters = rngResults.Value
        Catch ex As Exception
            Trace.WriteLine("    Default # clusters not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 9
        End Try

        Return defClusters
    End Function

    ' get default for use start clusters
    Function GetDefaultUseStartClust(ByRef wb As Object) As Boolean

        Dim clustWksht As Object
        Dim returnedValue As Integer
        Dim copiedPricingColls As Object
        Dim booleanUseStartClust As Boolean

        Try
            ' Boolean counterpart of the count getters. Any failure to find the sheet or label
            ' gives False.
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return False
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return False
        End If

        Try
            ' copiedPricingColls holds the value cell one column right of the
            ' DefaultUseStartClusters label.
            copiedPricingColls = clustWksht.Cells.Find(DefaultUseStartClusters).Offset(0, 1)
            ' The value passes through Integer before the zero test. A stored 1 or 2 gives True,
            ' while 0 or an empty cell gives False.
            returnedValue = copiedPricingColls.Value
            If returnedValue = 0 Then
                booleanUseStartClust = False
            Else
                booleanUseStartClust = True
            End If
            Trace.WriteLine("    Start # of clusters?  " & booleanUseStartClust)
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Default starting # clusters not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return False
        End Try

        Return booleanUseStartClust
    End Function

    ' get default for use max clusters
    Function GetDefaultUseMaxClust(ByRef wb As Object) As Boolean

        Dim clustWksht As Object
        Dim returnedValue As Integer
        Dim copiedPricingColls As Object
        Dim booleanUseMaxClust As Boolean

        Try
            ' Mirrors GetDefaultUseStartClust for the max-clusters flag, with False as every
            ' fallback.
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return False
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return False
        End If

        Try
            copiedPricingColls = clustWksht.Cells.Find(DefaultUseMaxClusters).Offset(0, 1)
            ' As in the start flag, 0 or an empty cell means False and any other number means
            ' True. Text that cannot convert throws and also ends in False.
            returnedValue = copiedPricingColls.Value
            If returnedValue = 0 Then
                booleanUseMaxClust = False
            Else
                booleanUseMaxClust = True
            End If
            Trace.WriteLine("    Max # of clusters?  " & booleanUseMaxClust)
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Default max # clusters not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return False
        End Try

        Return booleanUseMaxClust
    End Function

    ' get the default for # clusters
    Function GetDefaultNumClust(ByRef wb As Object) As Integer

        Dim clustWksht As Object
        Try
            ' Same pattern as GetDefaultMaxClust, keyed on the DefaultNumClusters label, with 9 as
            ' the fallback on each failure path.
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 9
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return 9
        End If

        Dim defClusters As Integer
        Dim rngResults As Object
        Try
            rngResults = clustWksht.Cells.Find(DefaultNumClusters).Offset(0, 1)
            defClusters = rngResults.Value
        Catch ex As Exception
            Trace.WriteLine("    Default # clusters not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 9
        End Try

        Return defClusters
    End Function

    ' get default model criterion
    Function GetDefaultModelCriterion(ByRef wb As Object) As Integer

        Dim clustWksht As Object
        Try
            ' Same lookup flow as the count getters, but every fallback returns 0 instead of 9.
            clustWksht = wb.Worksheets(HiddenSheetName)
            Trace.WriteLine("    Hidden worksheet was found in original workbook " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
        Catch ex As Exception
            Trace.WriteLine("    Hidden worksheet was not found " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 0
        End Try

        ' check if wksht var is filled...this indicates if a hidden clust wksht was found
        If IsNothing(clustWksht) Then
            Return 0
        End If

        Dim defCriterion As Integer
        Dim rngResults As Object
        Try
            ' The criterion is whatever integer sits right of the DefaultModelCriterion label. It
            ' is returned as stored, with no check against a valid set of values.
            rngResults = clustWksht.Cells.Find(DefaultModelCriterion).Offset(0, 1)
            defCriterion = rngResults.Value
        Catch ex As Exception
            Trace.WriteLine("    Default # clusters not found in hidden worksheet " & Now.ToString("H:mm:ss:ffff"))
            Trace.Flush()
            Return 0
        End Try

        Return defCriterion
    End Function
End Class
