' Stand-in for the spreadsheet host's object model: helpers for addresses (A1 and R1C1), formula
' text and values typed as a user would type them. Internal to the stand-in.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>One rectangular area: 1-based rows and columns, inclusive.</summary>
    Friend Structure Area
        Public R1, C1, R2, C2 As Integer
        Public Sub New(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            Me.R1 = Math.Min(r1, r2) : Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
        End Sub
    End Structure

    Friend Module RefUtil
        Public Const MaxRow As Integer = 1048576
        Public Const MaxCol As Integer = 16384

        Public Function IsMissing(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is System.Reflection.Missing OrElse TypeOf o Is DBNull
        End Function

        Public Function ColLetter(c As Integer) As String
            Dim s = ""
            While c > 0
                Dim m = (c - 1) Mod 26
                s = ChrW(65 + m) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function

        Public Function ColNumber(s As String) As Integer
            Dim n = 0
            For Each ch In s.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - 64)
            Next
            Return n
        End Function

        ''' <summary>Splits "'Sheet'!A1:B2" into sheet name (or Nothing) and the local part. Drops a
        ''' leading "=" and a "[Book]" prefix.</summary>
        Public Sub SplitSheet(text As String, ByRef sheet As String, ByRef local As String)
            Dim t = text.Trim()
            If t.StartsWith("=") Then t = t.Substring(1).Trim()
            sheet = Nothing
            Dim bang = t.LastIndexOf("!"c)
            If bang >= 0 Then
                Dim s = t.Substring(0, bang).Trim()
                local = t.Substring(bang + 1).Trim()
                If s.StartsWith("'") AndAlso s.EndsWith("'") AndAlso s.Length >= 2 Then s = s.Substring(1, s.Length - 2).Replace("''", "'")
                If s.StartsWith("'") Then s = s.Substring(1)
                Dim rb = s.IndexOf("]"c)
                If s.StartsWith("[") AndAlso rb > 0 Then s = s.Substring(rb + 1)
                Dim slash = s.LastIndexOf("\"c)
                If slash >= 0 AndAlso s.IndexOf("]"c) > slash Then s = s.Substring(s.IndexOf("]"c) + 1)
                sheet = s
            Else
                local = t
            End If
        End Sub

        ''' <summary>Splits a comma-separated list of references, respecting quoted sheet names.</summary>
        Public Function SplitAreas(text As String) As List(Of String)
            Dim res As New List(Of String)
            Dim sb As New StringBuilder
            Dim inQ = False
            For Each ch In text
                If ch = "'"c Then inQ = Not inQ
                If ch = ","c AndAlso Not inQ Then
                    res.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(ch)
                End If
            Next
            res.Add(sb.ToString())
            Return res
        End Function

        Private ReadOnly ReA1 As New Regex("^\$?([A-Za-z]{1,3})\$?(\d+)$")
        Private ReadOnly ReCol As New Regex("^\$?([A-Za-z]{1,3})$")
        Private ReadOnly ReRow As New Regex("^\$?(\d+)$")
        Private ReadOnly ReR1C1 As New Regex("^[Rr](\[-?\d+\]|\d+)?[Cc](\[-?\d+\]|\d+)?$")

        ''' <summary>Parses one cell or column/row part. kind: 0 cell, 1 whole column, 2 whole row.</summary>
        Private Function ParsePart(p As String, baseRow As Integer, baseCol As Integer, ByRef r As Integer, ByRef c As Integer, ByRef kind As Integer) As Boolean
            p = p.Trim()
            Dim m = ReA1.Match(p)
            If m.Success Then
                c = ColNumber(m.Groups(1).Value) : r = CInt(m.Groups(2).Value) : kind = 0
                Return c <= MaxCol AndAlso r >= 1 AndAlso r <= MaxRow
            End If
            m = ReR1C1.Match(p)
            If m.Success Then
                r = R1C1Part(m.Groups(1).Value, baseRow) : c = R1C1Part(m.Groups(2).Value, baseCol) : kind = 0
                ' R1C1 parts are checked only against 1, so rows past 1048576 or columns past
                ' 16384 are accepted here, where Excel refuses such a reference.
                Return r >= 1 AndAlso c >= 1
            End If
            m = ReCol.Match(p)
            If m.Success Then
                c = ColNumber(m.Groups(1).Value) : r = 0 : kind = 1
                Return c <= MaxCol
            End If
            m = ReRow.Match(p)
            If m.Success Then
                r = CInt(m.Groups(1).Value) : c = 0 : kind = 2
                Return r >= 1
            End If
            Return False
        End Function

        Private Function R1C1Part(g As String, base As Integer) As Integer
            If g = "" Then Return base
            If g.StartsWith("[") Then Return base + CInt(g.Substring(1, g.Length - 2))
            Return CInt(g)
        End Function

        ''' <summary>Parses a local reference "A1", "$A$1:$B$2", "A:A", "B", "1:3", "R1C1", "R[1]C[2]:R3C4".
        ''' Relative R1C1 parts are taken relative to (baseRow, baseCol).</summary>
        Public Function TryParseLocal(text As String, baseRow As Integer, baseCol As Integer, ByRef a As Area) As Boolean
            Dim parts = text.Split(":"c)
            If parts.Length > 2 OrElse text.Trim() = "" Then Return False
            Dim r1, c1, k1, r2, c2, k2 As Integer
            If Not ParsePart(parts(0), baseRow, baseCol, r1, c1, k1) Then Return False
            If parts.Length = 2 Then
                If Not ParsePart(parts(1), baseRow, baseCol, r2, c2, k2) Then Return False
                If k1 <> k2 Then Return False
            Else
                r2 = r1 : c2 = c1 : k2 = k1
                ' A lone column such as "B" is accepted here and becomes the whole column, whereas
                ' Excel takes a column only as "B:B" and reads a bare "B" as a name.
                If k1 = 2 Then Return False ' a lone number is no reference
            End If
            Select Case k1
                Case 1 : a = New Area(1, c1, MaxRow, c2)
                Case 2 : a = New Area(r1, 1, r2, MaxCol)
                Case Else : a = New Area(r1, c1, r2, c2)
            End Select
            Return True
        End Function

        Public Function CellA1(r As Integer, c As Integer, rowAbs As Boolean, colAbs As Boolean) As String
            Return If(colAbs, "$", "") & ColLetter(c) & If(rowAbs, "$", "") & r.ToString()
        End Function

        Public Function CellR1C1(r As Integer, c As Integer, rowAbs As Boolean, colAbs As Boolean, baseRow As Integer, baseCol As Integer) As String
            Dim rs = If(rowAbs, "R" & r, If(r = baseRow, "R", "R[" & (r - baseRow) & "]"))
            Dim cs = If(colAbs, "C" & c, If(c = baseCol, "C", "C[" & (c - baseCol) & "]"))
            Return rs & cs
        End Function

        Public Function AreaAddress(a As Area, rowAbs As Boolean, colAbs As Boolean, r1c1 As Boolean, baseRow As Integer, baseCol As Integer) As String
            If r1c1 Then
                If a.R1 = 1 AndAlso a.R2 = MaxRow Then
                    Return If(colAbs, "C" & a.C1, "C[" & (a.C1 - baseCol) & "]") & If(a.C1 = a.C2, "", ":" & If(colAbs, "C" & a.C2, "C[" & (a.C2 - baseCol) & "]"))
                End If
                ' A whole-row area falls through to cell form in R1C1 style: rows 1 to 3 with
                ' absolute flags give "R1C1:R3C16384", where Excel writes "R1:R3".
                Dim s = CellR1C1(a.R1, a.C1, rowAbs, colAbs, baseRow, baseCol)
                If a.R1 <> a.R2 OrElse a.C1 <> a.C2 Then s &= ":" & CellR1C1(a.R2, a.C2, rowAbs, colAbs, baseRow, baseCol)
                Return s
            End If
            If a.R1 = 1 AndAlso a.R2 = MaxRow Then
                Return If(colAbs, "$", "") & ColLetter(a.C1) & ":" & If(colAbs, "$", "") & ColLetter(a.C2)
            End If
            If a.C1 = 1 AndAlso a.C2 = MaxCol Then
                Return If(rowAbs, "$", "") & a.R1 & ":" & If(rowAbs, "$", "") & a.R2
            End If
            Dim t = CellA1(a.R1, a.C1, rowAbs, colAbs)
            If a.R1 <> a.R2 OrElse a.C1 <> a.C2 Then t &= ":" & CellA1(a.R2, a.C2, rowAbs, colAbs)
            Return t
        End Function

        Public Function QuoteSheet(name As String) As String
            If Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_.]*$") AndAlso Not Regex.IsMatch(name, "^[A-Za-z]{1,3}\d+$") Then Return name
            Return "'" & name.Replace("'", "''") & "'"
        End Function

        ' R1C1 reference tokens inside formula text.
        Private ReadOnly ReR1C1Token As New Regex("(?<![A-Za-z0-9_.$\]\[])[Rr](\[-?\d+\]|\d+)?[Cc](\[-?\d+\]|\d+)?(?![A-Za-z0-9_(\[])")
        Private ReadOnly ReStrongR1C1 As New Regex("(?<![A-Za-z0-9_.$])[Rr](\[-?\d+\]|\d+)[Cc](\[-?\d+\]|\d+)?(?![A-Za-z0-9_(])|(?<![A-Za-z0-9_.$])[Rr][Cc](\[-?\d+\]|\d+)(?![A-Za-z0-9_(])")

        ''' <summary>Applies f to each piece of formula text outside string literals.</summary>
        Public Function MapOutsideStrings(formula As String, f As Func(Of String, String)) As String
            Dim sb As New StringBuilder
            Dim i = 0
            While i < formula.Length
                Dim q = formula.IndexOf(""""c, i)
                If q < 0 Then sb.Append(f(formula.Substring(i))) : Exit While
                sb.Append(f(formula.Substring(i, q - i)))
                Dim e = q + 1
                While e < formula.Length
                    If formula(e) = """"c Then
                        If e + 1 < formula.Length AndAlso formula(e + 1) = """"c Then e += 2 : Continue While
                        Exit While
                    End If
                    e += 1
                End While
                sb.Append(formula.Substring(q, Math.Min(formula.Length, e + 1) - q))
                i = e + 1
            End While
            Return sb.ToString()
        End Function

        Public Function LooksR1C1(formula As String) As Boolean
            Dim found = False
            MapOutsideStrings(formula, Function(s)
                                           If ReStrongR1C1.IsMatch(s) Then found = True
                                           Return s
                                       End Function)
            Return found
        End Function

        ''' <summary>Converts the R1C1 references of a formula to A1 relative to (baseRow, baseCol).</summary>
        Public Function R1C1ToA1(formula As String, baseRow As Integer, baseCol As Integer, Optional forceAbsolute As Boolean = False) As String
            Return MapOutsideStrings(formula, Function(s) ReR1C1Token.Replace(s, Function(m)
                                                                                       Dim rg = m.Groups(1).Value, cg = m.Groups(2).Value
                                                                                       Dim r = R1C1Part(rg, baseRow), c = R1C1Part(cg, baseCol)
                                                                                       Dim rAbs = forceAbsolute OrElse (rg <> "" AndAlso Not rg.StartsWith("["))
                                                                                       Dim cAbs = forceAbsolute OrElse (cg <> "" AndAlso Not cg.StartsWith("["))
                                                                                       Return CellA1(r, c, rAbs, cAbs)
                                                                                   End Function))
        End Function

        ''' <summary>Turns text as a user would type it into a value: formula text (String starting
        ''' with "="), Double, Boolean or String.</summary>
        Public Function ParseTyped(s As String, numberFormat As String, ByRef isFormula As Boolean) As Object
            isFormula = False
            If s.StartsWith("'") Then Return s.Substring(1)
            If numberFormat = "@" Then Return s
            Dim t = s.Trim()
            If t.Length > 1 AndAlso t.StartsWith("=") Then isFormula = True : Return t
            If t = "" Then Return s
            Dim d As Double
            ' Only plain numbers, percentages and TRUE/FALSE are recognised; typed dates, times
            ' and currency amounts stay strings here, while Excel turns them into numbers.
            If TryNumber(t, d) Then Return d
            If t.EndsWith("%") AndAlso TryNumber(t.Substring(0, t.Length - 1).Trim(), d) Then Return d / 100.0
            If String.Equals(t, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(t, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            Return s
        End Function

        Public Function TryNumber(t As String, ByRef d As Double) As Boolean
            Const st = NumberStyles.Float Or NumberStyles.AllowThousands
            If t.Length = 0 OrElse Char.IsWhiteSpace(t(0)) Then Return False
            Return Double.TryParse(t, st, CultureInfo.CurrentCulture, d) OrElse Double.TryParse(t, st, CultureInfo.InvariantCulture, d)
        End Function
    End Module

End Namespace
