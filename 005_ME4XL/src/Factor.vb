' Reads tables of numbers from a text file into arrays the caller sizes. GetFactorLoading skips a
' header block whose length depends on rows and drops a leading label from each data line, while
' GetFactorScoring skips two lines and reads every token. Both methods split lines on spaces and
' fill one array row per line.
Option Strict On
Option Explicit On 
Public Class Factor

    ''' <summary>
    ''' loadings must already have room for every data line and cols columns; Finally closes the
    ''' file even when parsing throws.
    ''' </summary>
    Public Sub GetFactorLoading(ByVal theFactFile As String, ByVal rows As Integer, ByVal cols As Integer, ByRef loadings(,) As Double)

        Dim inpStr As String, fnum As Integer, i As Integer, j As Integer, pos As Integer, k As Integer
        Dim tempStr() As String, ReadStr As String, tempInpStr As String

        fnum = FreeFile()
        FileClose(fnum)
        FileOpen(fnum, theFactFile, OpenMode.Input, OpenAccess.Read)
        Try

        pos = 0 : j = 0
        Do While Not EOF(fnum)
            inpStr = LineInput(fnum)
            If pos > (20 + rows) Then
                ReDim tempStr(2)		' with polarity option this will change
                ReadStr = Trim(inpStr)
                ' Drops the row label and keeps everything from the first space onward.
                tempInpStr = ReadStr.Substring(ReadStr.IndexOf(" "))
                For i = 0 To cols - 2
                    tempInpStr = Trim(tempInpStr)
                    k = tempInpStr.IndexOf(" ")
                    loadings(j, i) = CDbl(tempInpStr.Substring(0, k))
                    tempInpStr = tempInpStr.Substring(k)
                Next
                ' After the loop, i equals cols - 1, so the remainder goes into the last column;
                ' with cols = 3 the loop fills columns 0 and 1 and this line fills column 2.
                loadings(j, i) = CDbl(tempInpStr.Trim())
                j = j + 1
            End If
            pos = pos + 1
        Loop
        Finally
        FileClose(fnum)
        End Try

    End Sub

    Public Sub GetFactorScoring(ByVal theFactFile As String, ByVal rows As Integer, ByVal cols As Integer, ByRef scorings(,) As Double)

        Dim inpStr As String, fnum As Integer, i As Integer, j As Integer, pos As Integer, k As Integer
        Dim tempStr() As String, tempInpStr As String

        fnum = FreeFile()
        FileClose(fnum)
        FileOpen(fnum, theFactFile, OpenMode.Input, OpenAccess.Read)
        Try

        pos = 0 : j = 0

        ' Discards two header lines before reading data.
        inpStr = LineInput(fnum) : inpStr = LineInput(fnum)
        Do While Not EOF(fnum)
            inpStr = LineInput(fnum)
            ReDim tempStr(2)		' with polarity option this will change
            tempInpStr = inpStr

            For i = 0 To cols - 2
                tempInpStr = Trim(tempInpStr)
                k = tempInpStr.IndexOf(" ")
                scorings(j, i) = CDbl(tempInpStr.Substring(0, k))
                tempInpStr = tempInpStr.Substring(k)
            Next
            ' As in GetFactorLoading, i is cols - 1 here, so the trimmed remainder becomes the
            ' last column of row j.
            scorings(j, i) = CDbl(tempInpStr.Trim())
            j = j + 1
            pos = pos + 1
        Loop
        Finally
        FileClose(fnum)
        End Try

    End Sub

End Class
