Partial Public Class ConjointUtility

#Region "Product Search"
  'NOTES:  Now let's construct an array of scenarios 

  'It gives true when the new product package does not match any existing packages
  Protected Shared Function PkgNotExist(ByVal currPkg() As Integer, ByVal existingProfiles(,) As Integer) As Boolean
    Dim i As Integer
    Dim j As Integer
    Dim exists As Boolean

    ' Attributes run along dimension 1 and products along dimension 2; currPkg needs at least as
    ' many entries as dimension 1.
    For j = 0 To UBound(existingProfiles, 2)
      exists = True
      For i = 0 To UBound(existingProfiles, 1)
        If (existingProfiles(i, j) <> currPkg(i)) Then
          exists = False
        End If
      Next
      If exists Then
        Return False
      End If
    Next

    Return True
  End Function

  'this is the routine (2/20/03) used in the full optimization product search
  'to move to the next product.  
  Protected Shared Function GenNewPkg(ByRef currPkg() As Integer, ByVal dsgn As StudyDesign) As Boolean
    Dim i As Integer

    ' Counts like an odometer, with the last attribute changing fastest. Example: with 3 and 2
    ' levels, {0,1} becomes {1,0}. After the last profile every entry is reset to 0 and False is
    ' returned.
    For i = dsgn.getNumAttributes() - 1 To 0 Step -1
      If (currPkg(i) < dsgn.getNumLevels(i) - 1) Then
        currPkg(i) = currPkg(i) + 1
        Return True
      Else
        currPkg(i) = 0
      End If
    Next

    Return False
  End Function

  'looping code used in full optimization grid user start product search
  Protected Shared Sub GenAllProfiles(ByRef pkgFile As System.IO.StreamWriter, ByVal dsgn As StudyDesign, ByVal existingProfiles(,) As Integer)
    Dim a() As Integer
    Dim i As Integer

    ReDim a(dsgn.getNumAttributes - 1)
    For i = 0 To dsgn.getNumAttributes - 1
      a(i) = 0
    Next

    ' A post-tested loop, so the all-zero profile is also checked.
    Do
      If (PkgNotExist(a, existingProfiles) AndAlso dsgn.IsUsablePkg(a)) Then
        For i = 0 To dsgn.getNumAttributes - 1
          pkgFile.Write(a(i).ToString() + " ")
        Next

        pkgFile.WriteLine()
      End If
    Loop While GenNewPkg(a, dsgn)
  End Sub

#End Region

#Region "New Product Output Utility Routines"

  'NOTES:  This routine is used to copy the market share and new product array entries from
  'the product with best total product share to the next lower rank.  This is the first step
  'if you find a new product in the comparison loop that beats a current existing new product.
  'If there is only 1 slot (SLOTS = 1), this loop that calls this won't even get executed

  'set certain slot to certain values. (based on copyslot)
  Protected Shared Sub CopySlot(ByVal fromIdx As Integer, ByVal toIdx As Integer, ByRef slotUsed() As Boolean, ByRef allNewProducts(,) As Integer, ByRef allMarketShares(,) As Double)
    Dim i As Integer

    slotUsed(toIdx) = slotUsed(fromIdx)

    ' Products are stored attribute by slot, but shares slot by column, so the indexes are
    ' swapped between the two loops.
    For i = 0 To UBound(allNewProducts, 1)
      allNewProducts(i, toIdx) = allNewProducts(i, fromIdx)
    Next

    For i = 0 To UBound(allMarketShares, 2)
      allMarketShares(toIdx, i) = allMarketShares(fromIdx, i)
    Next

  End Sub

  Protected Shared Sub SetSlot(ByRef newProd() As Integer, ByRef newMarketShare() As Double, ByVal toIdx As Integer, ByRef slotUsed() As Boolean, ByRef allNewProducts(,) As Integer, ByRef allMarketShares(,) As Double)
    Dim i As Integer

    slotUsed(toIdx) = True

    For i = 0 To UBound(newProd)
      allNewProducts(i, toIdx) = newProd(i)
    Next

    For i = 0 To UBound(newMarketShare)
      allMarketShares(toIdx, i) = newMarketShare(i)
    Next

  End Sub

  Protected Shared Function HowManySlots(ByVal slotUsed() As Boolean) As Integer
    Dim i As Integer

    For i = 0 To UBound(slotUsed)
      If (Not slotUsed(i)) Then
        Return i
      End If
    Next

    ' All slots are used.
    Return UBound(slotUsed) + 1
  End Function

  'this is the routine used in AddNewProduct (added 2/20/03)
  Protected Shared Function AddSlots(ByRef study As StudyDesign, ByVal iprf As Integer, _
          ByVal maxSlots As Integer, ByRef slotUsed() As Boolean, ByRef allNewProducts(,) As Integer, _
          ByRef allMarketShares(,) As Double, ByRef newProd() As Integer, _
          ByVal marketShare() As Double, ByVal optimizeFactor As Boolean) As Integer
    If (study Is Nothing) Then
      Throw New ArgumentNullException("study")
    End If

    If (slotUsed Is Nothing) Then
      Throw New ArgumentNullException("slotUsed")
    End If

    If (allMarketShares Is Nothing) Then
      Throw New ArgumentNullException("allMarketShares")
    End If

    If (allNewProducts Is Nothing) Then
      Throw New ArgumentNullException("allNewProducts")
    End If

    Dim i As Integer
    Dim j As Integer
    Dim lastIndex As Integer = UBound(marketShare)
    ' The array is passed by reference, so the caller's shares array is changed here. Example:
    ' share 0.25 and revenue 400 store 400 and then 100 in the last two entries.
    If (iprf = 1) Then
      Dim marketShare1 As Double
      Dim fullRevenue As Double = study.CalculatePackageRevenue(newProd)

      'Revenue code
      marketShare1 = marketShare(0) * fullRevenue
      marketShare(lastIndex - 1) = fullRevenue
      marketShare(lastIndex) = marketShare1
    End If

    For i = 0 To maxSlots - 1
      Dim needToAddProduct As Boolean = False

      If (optimizeFactor) Then
        If (slotUsed(i)) Then
          ' Slots are kept in descending order of score, so the first slot the new product beats
          ' is its rank. The strict < means a tie keeps the earlier product ahead.
          needToAddProduct = (allMarketShares(i, 0) < marketShare(0))
        End If
      Else
        If (slotUsed(i)) Then
          ' With optimizeFactor False the rank uses the last column, which holds the revenue
          ' amount when iprf = 1.
          needToAddProduct = (allMarketShares(i, lastIndex) < marketShare(lastIndex))
        End If
      End If

      ' Slots fill from index 0 with no gaps, so the first unused slot ends the list and i + 1
      ' is the new count.
      If (Not slotUsed(i)) Then
        SetSlot(newProd, marketShare, i, slotUsed, allNewProducts, allMarketShares)
        Dim SLOTS As Integer
        SLOTS = i + 1

        Return (SLOTS)
      End If

      If (needToAddProduct) Then
        'handle the case where just one slot
        If (i = maxSlots - 1) Then
          SetSlot(newProd, marketShare, i, slotUsed, allNewProducts, allMarketShares)

          Return (HowManySlots(slotUsed))
        End If

        ' Shift from the second-to-last slot down to i so each slot is copied before it is
        ' overwritten; the product in the last slot falls off the list.
        For j = maxSlots - 1 - 1 To i Step -1
          CopySlot(j, j + 1, slotUsed, allNewProducts, allMarketShares)
        Next

        SetSlot(newProd, marketShare, i, slotUsed, allNewProducts, allMarketShares)

        Return (HowManySlots(slotUsed))
      End If
    Next

    ' Reached only when every slot is used and the product beat none of them.
    Return (maxSlots)
  End Function

  'This routine gets invoked to read the full optimization product search result.
  'Because of the number of lines in the output file, I experimented with two
  'ways to read this that were faster than those classic ways.  (Besides the reduced memory
  'design introduced 2/13/03, but also included in the code.)  I called these different
  'methodologies ReadFullOptim.  So, there are many sub-functions calls used only
  'here throughout this source file.  This was introduced 2/26/03
  Protected Shared Function ReadFullOptim(ByVal iprf As Integer, ByVal theNewProducts As String, ByVal theOptimal As String, ByVal maxSlots As Integer, _
                                          ByVal dsgn As StudyDesign, ByVal existingProducts(,) As Integer, _
                       ByRef newProducts(,) As Integer, ByVal optimizeFactor As Boolean, ByRef marketShares(,) As Double) As Boolean

    Dim i As Integer
    Dim ii As Integer

    Dim SLOTS As Integer

    Dim tmp(,) As Integer, tmp2(,) As Double
    Dim shares() As Double
    ReDim tmp(dsgn.getNumAttributes - 1, maxSlots - 1)
    ' Each row holds one entry per existing product plus one, and two more for revenue when iprf
    ' = 1. Example: 4 existing products give 5 entries, or 7 with revenue.
    If (iprf = 1) Then
      ReDim tmp2(maxSlots - 1, UBound(existingProducts, 2) + 3)
      ReDim shares(UBound(existingProducts, 2) + 3)
    Else
      ReDim tmp2(maxSlots - 1, UBound(existingProducts, 2) + 1)
      ReDim shares(UBound(existingProducts, 2) + 1)
    End If

    Dim slotUsed(maxSlots - 1) As Boolean
    Dim newProduct(dsgn.getNumAttributes - 1) As Integer

    For i = 0 To maxSlots - 1
      slotUsed(i) = False
    Next

    SLOTS = 0

    Dim sr1 As System.IO.StreamReader = Nothing
    Dim sr2 As System.IO.StreamReader = Nothing
    Dim strLine1 As String
    Dim strLine2 As String
    Dim splitStr1() As String
    Dim index As Integer

    Try
    sr1 = System.IO.File.OpenText(theNewProducts)
    sr2 = System.IO.File.OpenText(theOptimal)
    strLine1 = sr1.ReadLine()
    strLine2 = sr2.ReadLine()

    ' In VB a String equals Nothing when it is empty, so a blank line in either file also ends
    ' the read. The two files are read in step: line n of each describes the same product.
    Do While Not strLine1 = Nothing And Not strLine2 = Nothing

      ' Trim removes the trailing space written by GenAllProfiles, so no empty token reaches
      ' CInt.
      splitStr1 = strLine1.Trim.Split(" ")
      For i = splitStr1.GetLowerBound(0) To splitStr1.GetUpperBound(0)
        Dim newProductValue As Integer
        newProductValue = CInt(splitStr1(i))
        newProduct(i) = newProductValue
      Next

      splitStr1 = strLine2.Trim.Split(" ")
      index = 0
      For i = splitStr1.GetLowerBound(0) To splitStr1.GetUpperBound(0)
        ' Empty tokens from repeated spaces are skipped, so index counts only real values.
        If Not splitStr1(i) = "" Then
          shares(index) = CDbl(splitStr1(i))
          index = index + 1
        End If
      Next

      SLOTS = AddSlots(dsgn, iprf, maxSlots, slotUsed, tmp, tmp2, newProduct, shares, optimizeFactor)

      strLine1 = sr1.ReadLine
      strLine2 = sr2.ReadLine

    Loop

    Finally
      If sr1 IsNot Nothing Then sr1.Close()
      If sr2 IsNot Nothing Then sr2.Close()
    End Try

    ' No line was read, so the ByRef outputs are left untouched.
    If SLOTS = 0 Then
      ReadFullOptim = False
      Exit Function
    End If

    ' The outputs are trimmed to the slots actually filled.
    ReDim newProducts(dsgn.getNumAttributes - 1, SLOTS - 1)
    If (iprf = 1) Then
      ReDim marketShares(SLOTS - 1, UBound(existingProducts, 2) + 3)
    Else
      ReDim marketShares(SLOTS - 1, UBound(existingProducts, 2) + 1)
    End If


    For i = 0 To SLOTS - 1
      For ii = 0 To dsgn.getNumAttributes - 1
        newProducts(ii, i) = tmp(ii, i)
      Next
      For ii = 0 To UBound(tmp2, 2)
        marketShares(i, ii) = tmp2(i, ii)
      Next
    Next

    ReadFullOptim = True

  End Function

#End Region

#Region "String Utility Routines"

  Protected Shared Function ConvertProfilesToArrayList(ByVal profile(,) As Integer, ByVal profileNames() As String) As System.Collections.ArrayList

    Dim i As Integer, j As Integer
    Dim al As New System.Collections.ArrayList
    Dim ar As System.Collections.ArrayList

    For j = 0 To UBound(profileNames)
      ar = New System.Collections.ArrayList
      ar.Add(profileNames(j))
      ' UBound reads dimension 1, the attributes; each inner list is a name followed by that
      ' profile's levels.
      For i = 0 To UBound(profile)
        ar.Add(profile(i, j))
      Next
      al.Add(ar)
    Next

    Return (al)

  End Function


#End Region

#Region "Excel utility functions"

  'NOTES:  This code is used only to write a command like "D5:E6" given a range r.
  'Useful for naming dynamic chart labels.
  Protected Shared Function RangeToString(ByVal r As Microsoft.Office.Interop.Excel.Range) As String

    Dim leftString As String
    Dim rightString As String

    ' Example: a 2x2 range starting at column 4, row 5 gives "=D5:E6".
    leftString = ColNumToChar(r.Column) & CType(r.Row, String)
    rightString = ColNumToChar(r.Column + r.Columns.Count - 1) & CType(r.Row + r.Rows.Count - 1, String)

    Dim str As String
    str = leftString & ":" & rightString

    Return "=" & str

  End Function

  'NOTES:  Creates a pie chart out of "r", a range of cells. New code to do the trick
  Protected Shared Sub CreatePieChart(ByVal applicationObject As Object, ByVal name As String, ByVal sheetName As String, ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, _
                                      ByVal r As Microsoft.Office.Interop.Excel.Range, ByVal row As Integer, ByVal numCols As Integer, ByVal labelRange As Microsoft.Office.Interop.Excel.Range)

    Dim ch As Object, s As Object
    Dim rs As Object

    ' row is 1-based within r. The data starts at column 2 and spans numCols + 1 cells.
    rs = r.Rows(row)
    rs = ws.Range(rs.Cells(1, 2), rs.Cells(1, 2 + numCols))
    ch = applicationObject.Charts.Add
    ch.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlPie
    ch.SetSourceData(rs, Microsoft.Office.Interop.Excel.XlRowCol.xlRows)
    s = ch.SeriesCollection(1)
    CType(s, Microsoft.Office.Interop.Excel.Series).XValues = labelRange
    s.ApplyDataLabels(AutoText:=True, LegendKey:=False, HasLeaderLines:=True, ShowSeriesName:=False, _
                       ShowCategoryName:=True, ShowValue:=True, ShowPercentage:=False, ShowBubbleSize:=False)
    ch.Location(Where:=Microsoft.Office.Interop.Excel.XlChartLocation.xlLocationAsNewSheet, name:=sheetName)
    ch.PlotArea.Border.LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
    ch.PlotArea.Interior.ColorIndex = 2
    With ch
      .HasTitle = True
      .ChartTitle.Characters.Text = name
    End With
  End Sub

#End Region

End Class
