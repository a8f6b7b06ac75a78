#Region "Imports"

Imports System
Imports System.Math
Imports System.Diagnostics
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

#End Region

Partial Public Class Positioning
    Public Sub getPositioningDataFromDia2(ByVal theInputFile As String, ByVal theDiagFile As String, _
                                             ByVal numAttr As Integer, ByVal numPref As Integer, _
                                             ByRef variance As Array, ByRef t2means As Array, ByRef t2Variance As Array, ByRef t2varExpl As Array, _
                                             ByRef p1xvals As Array, ByRef p1yvals As Array, ByRef p1zvals As Array, _
                                             ByRef prefXvals As Array, ByRef prefYvals As Array, ByRef prefZvals As Array, _
                                             ByRef prefVariance As Array())
        ' This function is called to populate the data for a p1 with t^2 data (from phase2)

        Dim i, j, g, o As Integer

        Dim dataStream As New IO.StreamReader(theInputFile)
        Dim tVariance As List(Of String), tLine As List(Of String)
        Dim dStr As String
        Dim diagLines As New List(Of String)
        Dim inputLines As New List(Of String)
        Dim temp() As String
        Dim theMeans As New List(Of String)
        Dim theVariances As New List(Of String)
        Dim theExplained As New List(Of String)

        Dim normalPositions As Boolean
        Dim tempX, tempY, tempZ As Double

        tVariance = New List(Of String)
        tLine = New List(Of String)

        ' Read the entire dataset into our dataLines list collection
        Using dataReader As IO.StreamReader = New IO.StreamReader(theInputFile)
            Do While dataReader.Peek() >= 0
                dStr = dataReader.ReadLine
                inputLines.Add(dStr)
            Loop
        End Using
        dataStream.Close()

        Using dReader As IO.StreamReader = New IO.StreamReader(theDiagFile)
            Do While dReader.Peek() >= 0
                dStr = dReader.ReadLine
                diagLines.Add(dStr)

                If dStr = " Diagnostics for preference map (Metric vector model)" Then
                    ' Count already includes the header line, so o is the index two lines past it.
                    ' Preference rows are then read from o + 4 onward.
                    o = diagLines.Count + 1 ' go to the next line
                End If

                If dStr.Contains("Attribute/Object") Then
                    ' If several lines contain this text, the last one wins. Attribute rows start
                    ' two lines below it.
                    g = diagLines.Count + 1
                End If
            Loop
        End Using

        ' The eighth diagnostics line holds the dimension variances. Double.Parse uses the current
        ' culture, and a non-numeric token throws out of this method.
        temp = Regex.Split(diagLines.Item(7).Replace("""", String.Empty).Trim(), "\s+")
        variance = Array.ConvertAll(temp, New Converter(Of String, Double)(AddressOf Double.Parse))

        For i = 0 To numAttr - 1
            ' Column 0 is the attribute name. Columns 1 to 3 hold the mean, the variance and the
            ' explained variance.
            temp = Regex.Split(diagLines(i + g).Trim, "\s+")
            tVariance.Add(temp(1))
            theVariances.Add(temp(2))
            theExplained.Add(temp(3))
        Next
        t2means = Array.ConvertAll(tVariance.ToArray, New Converter(Of String, Double)(AddressOf Double.Parse))
        t2Variance = Array.ConvertAll(theVariances.ToArray, New Converter(Of String, Double)(AddressOf Double.Parse))
        t2varExpl = Array.ConvertAll(theExplained.ToArray, New Converter(Of String, Double)(AddressOf Double.Parse))

        ' o stays 0 when the preference header is never found, and then prefVariance is left
        ' untouched.
        If o Then
            ' Get preference variance
            Try
                For i = 0 To numPref - 1
                    temp = Regex.Split(diagLines.Item(i + o + 4).Trim(), "\s+")
                    tLine.Add(temp(1))
                    theMeans.Add(temp(2))
                Next
                ' The second-to-last diagnostics line is added as one extra entry, so both
                ' prefVariance arrays hold numPref + 1 values.
                temp = Regex.Split(diagLines.Item(diagLines.Count - 2).Trim(), "\s+")
                tLine.Add(temp(1))
                theMeans.Add(temp(2))
                prefVariance(0) = Array.ConvertAll(tLine.ToArray, New Converter(Of String, Double)(AddressOf Double.Parse))
                prefVariance(1) = Array.ConvertAll(theMeans.ToArray, New Converter(Of String, Double)(AddressOf Double.Parse))
            Catch e As Exception
                Trace.WriteLine("POS:gPDFD2ex1 - iDPSneZ: " & e.Message)
            End Try
        End If

        j = 0
        ' Get coordinates for preference vectors, if any
        If numPref > 0 Then
            Trace.WriteLine(".....There is pref data, storing it")
            prefXvals = Array.CreateInstance(GetType(Double), numPref)
            prefYvals = Array.CreateInstance(GetType(Double), numPref)
            prefZvals = Array.CreateInstance(GetType(Double), numPref)
            Do While j < numPref
                ' Get and store preference vector values
                temp = Regex.Split(inputLines(j + 1).Replace("""", String.Empty).Trim(), "\s+")
                ' First value in temp array is name of preference DECISION_MAKER - not added by ME
                prefXvals(j) = CDbl(temp(1))
                prefYvals(j) = CDbl(temp(2))
                ' With a two-dimensional map there is no fourth field, and z is stored as 0.
                If (temp.Length > 3) Then
                    prefZvals(j) = CDbl(temp(3))
                Else
                    prefZvals(j) = 0
                End If
                j = j + 1
            Loop
        End If
        ' End POS34 changes

        ' ME Pref file is in the format of
        ' ATTR/OBJ,     DIM1,     DIM2
        ' ============================
        ' N_29,    0.2500000,   -0.1250000
        ' D_01,    0.1250000,         .
        ' D_02,   -0.1250000,    0.1875000
        '  ..

        ' make array size of the original input file:
        p1xvals = Array.CreateInstance(GetType(Double), (inputLines.Count - numPref))
        p1yvals = Array.CreateInstance(GetType(Double), (inputLines.Count - numPref))
        p1zvals = Array.CreateInstance(GetType(Double), (inputLines.Count - numPref))

        ' Get coordinates for objects (p1)
        Trace.WriteLine("      ...Extract X,Y,Z values for perceptual map")
        Trace.Flush()
        normalPositions = True
        ' A parse failure stops the loop. Rows already stored are kept, and the rest stay 0.
        Try
            For j = numPref To inputLines.Count - 2
                ' Read the numeric values of the X,Y,Z points for each input line (many are not needed, because not in the mds solution):
                ' For each line, split the coordinates into X, Y, Z
                temp = Regex.Split(inputLines(j + 1).Replace("""", String.Empty).Trim(), "\s+")
                ' Rows with fewer than three fields leave their slots at 0.
                If temp.Length >= 3 Then
                    ' We have an x, a y, and maybe a z
                    tempX = CDbl(temp(1))
                    tempY = CDbl(temp(2))
                    ' Get z if it exists
                    If temp.Length = 3 Then
                        ' Once cleared, this flag is never set back, so every later object also
                        ' gets z = 0, even if its row has a z column.
                        normalPositions = False          ' There is no z
                    End If
                    ' AndAlso matters here: when a row has only three fields, temp(3) is never
                    ' read, so no IndexOutOfRangeException is raised.
                    If normalPositions AndAlso IsNumeric(temp(3)) Then
                        tempZ = CDbl(temp(3))
                    Else
                        tempZ = 0
                        normalPositions = False
                    End If
                    p1xvals(j - numPref) = tempX
                    p1yvals(j - numPref) = tempY
                    p1zvals(j - numPref) = tempZ
                End If
            Next
        Catch e As Exception
            Trace.WriteLine("POS:gPDFD2ex2 - iDPSneZ: " & e.Message)
        End Try

    End Sub
End Class
