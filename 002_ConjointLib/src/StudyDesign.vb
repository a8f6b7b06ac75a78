''' <summary>
''' Holds a conjoint study design as parallel per-attribute lists: attribute names, orderings and
''' ordering flags, plus one level list per attribute with matching revenue potentials and inclusion
''' flags. AddAttribute and AddLevel append entries, reject case-insensitive duplicates and treat a
''' blank entry as an end marker. The move and delete methods keep every parallel list aligned by
''' index. IsValid checks minimum sizes, and the Output methods turn the design into line lists for
''' conj32.exe. IsUsablePkg and CalculatePackageRevenue evaluate a package given as one level index
''' per attribute, and m_LastErr holds the latest failure message, read through getDiag.
''' </summary>
Public Class StudyDesign

#Region "Variables"

    ''' <summary>
    ''' Attribute names; position i here is the attribute index used by every other per-attribute
    ''' list in this class.
    ''' </summary>
    Protected m_Attributes As New ArrayList
    ''' <summary>
    ''' One ArrayList of level names per attribute, at the same index as the attribute in
    ''' m_Attributes.
    ''' </summary>
    Protected m_Levels As New ArrayList
    ''' <summary>
    ''' Ordering code per attribute, with the sign read as described for ORD; created in New rather
    ''' than by an initializer.
    ''' </summary>
    Protected m_Ordering As ArrayList
    ''' <summary>
    ''' One Boolean per attribute, True when the ordering passed to AddAttribute was nonzero; it is
    ''' swapped and removed along with the attribute.
    ''' </summary>
    Protected m_OrderingEnabled As ArrayList
    ''' <summary>
    ''' Message from the latest failed check or add; a later success does not clear it.
    ''' </summary>
    Protected m_LastErr As String
    ''' <summary>
    ''' Set once a blank name reaches AddAttribute, after which every further nonblank attribute is
    ''' refused.
    ''' </summary>
    Protected m_BlankAttributeAdded As Boolean = False
    ''' <summary>
    ''' One Boolean per attribute, set when a blank level is passed to AddLevel for that attribute.
    ''' </summary>
    Protected m_BlankLevelAdded As ArrayList = New ArrayList()
    ''' <summary>
    ''' Per attribute, a list of Double revenue potentials with one entry per level, each starting
    ''' at 0.
    ''' </summary>
    Protected m_RevenuePotentials As ArrayList = New ArrayList()
    ''' <summary>
    ''' Per attribute, a list of Integer inclusion flags with one entry per level, each starting at
    ''' 1; IsUsablePkg sums the chosen ones.
    ''' </summary>
    Protected m_LevelInclusions As ArrayList = New ArrayList()
    ''' <summary>
    ''' Fixed revenue that CalculatePackageRevenue starts from and that OuputRevenueForConj32 writes
    ''' into its header line.
    ''' </summary>
    Public m_BaseRevenue As Double

#End Region

#Region "Ordering codes"

    ''' <summary>
    ''' The ordering of an attribute's levels. Only the sign counts: negative is Decreasing,
    ''' positive Increasing, zero Unordered. The raw value goes into the design spec.
    ''' </summary>
    Public Enum ORD As Integer
        DECREASING = -1
        NONE = 0
        INCREASING = 1
    End Enum

    Public Enum OrderingCode As Integer
        Decreasing = -1
        Unordered = 0
        Increasing = 1
    End Enum

#End Region

#Region "Attributes and Levels"

    Public Function getNumAttributes() As Integer
        Return m_Attributes.Count
    End Function

    ''' <summary>
    ''' Compares ignoring case, so "PRICE" is refused when "Price" already exists, and the reason is
    ''' left in m_LastErr.
    ''' </summary>
    Public Function canAddAttribute(ByVal val As String) As Boolean
        Dim i As Integer
        For i = 0 To m_Attributes.Count - 1
            If String.Compare(val, CType(m_Attributes(i), String), True) = 0 Then
                m_LastErr = "Could not add attribute " & val & ": duplicate attribute"
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' A blank name returns True without adding anything but closes the list, so every later
    ''' nonblank name fails. Otherwise the call appends one entry to each per-attribute list, which
    ''' keeps them aligned by index.
    ''' </summary>
    Public Function AddAttribute(ByVal AttributeValue As String, ByVal ordering As Integer) As Boolean
        If AttributeValue = "" Then
            m_BlankAttributeAdded = True
            Return True
        ElseIf m_BlankAttributeAdded Then
            m_LastErr = "A blank attribute means the end of the design.  Can not add any more attributes."
            Return False
        End If

        If Not canAddAttribute(AttributeValue) Then
            Return False
        End If

        m_Attributes.Add(AttributeValue)
        m_BlankLevelAdded.Add(False)
        m_Levels.Add(New ArrayList)
        m_RevenuePotentials.Add(New ArrayList)
        m_LevelInclusions.Add(New ArrayList)
        m_Ordering.Add(ordering)
        ' Only zero versus nonzero decides the enabled flag; the raw value is stored unchanged for
        ' the spec output.
        If ordering = 0 Then
            m_OrderingEnabled.Add(False)
        Else
            m_OrderingEnabled.Add(True)
        End If
        Return True

    End Function

    ''' <summary>
    ''' attrib must be an existing attribute index. Levels are compared ignoring case, as attributes
    ''' are.
    ''' </summary>
    Public Function CanAddLevel(ByVal attrib As Integer, ByVal val As String) As Boolean
        Dim lv As Integer
        Dim attribLev As ArrayList = CType(m_Levels(attrib), ArrayList)
        For lv = 0 To attribLev.Count - 1
            If String.Compare(val, CType(attribLev(lv), String), True) = 0 Then
                m_LastErr = "Could not add level " & val & ": duplicate level"
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Follows the same blank-marker rule as AddAttribute, but per attribute: a blank level closes
    ''' only that attribute's level list. A new level gets revenue 0 and inclusion 1, which keeps
    ''' the three level lists of the attribute the same length.
    ''' </summary>
    Public Function AddLevel(ByVal attrib As Integer, ByVal LevelValue As String) As Boolean
        If LevelValue = "" Then
            m_BlankLevelAdded(attrib) = True
            Return True

        ElseIf CType(m_BlankLevelAdded(attrib), Boolean) Then
            m_LastErr = "A blank level means the end of the design.  Can not add any more levels."
            Return False

        End If

        If Not CanAddLevel(attrib, LevelValue) Then
            Return False
        End If

        CType(m_Levels(attrib), ArrayList).Add(LevelValue)
        CType(m_RevenuePotentials(attrib), ArrayList).Add(CDbl(0))
        CType(m_LevelInclusions(attrib), ArrayList).Add(CInt(1))
        Return True

    End Function

    Public Function getAttribute(ByVal i As Integer) As String
        Return CType(m_Attributes(i), String)
    End Function

    Public Function getNumLevels(ByVal i As Integer) As Integer
        Return CType(m_Levels(i), ArrayList).Count
    End Function

    Public Function getLevels(ByVal attrib As Integer, ByVal level As Integer) As String
        Return CType(CType(m_Levels(attrib), ArrayList)(level), String)
    End Function

    Public Function getOrdering(ByVal i As Integer) As Integer
        Return CType(m_Ordering(i), Integer)
    End Function

    Public Function getOrderingEnabled(ByVal i As Integer) As Boolean
        ' A negative index returns False, so a caller with no selection (-1) can ask without an
        ' out-of-range error.
        If i < 0 Then
            Return False
        End If
        Return CType(m_OrderingEnabled(i), Boolean)
    End Function

    Public Sub setOrdering(ByVal i As Integer, ByVal ord As Integer)
        ' A negative index is ignored; StudyDesignController passes -1 when no attribute row is
        ' selected.
        If i >= 0 Then
            m_Ordering(i) = ord
        End If
    End Sub

    Public Sub setOrderingEnabled(ByVal i As Integer, ByVal val As Boolean)
        If i >= 0 Then
            m_OrderingEnabled(i) = val
        End If
    End Sub

    Public Function getDiag() As String
        Return m_LastErr
    End Function

    ''' <summary>
    ''' Requires at least 2 attributes, each with at least 2 levels. The first rule that fails sets
    ''' m_LastErr and ends the check. Blank markers add no entries, so they never count toward these
    ''' sizes.
    ''' </summary>
    Public Function IsValid() As Boolean

        If getNumAttributes() < 2 Then
            m_LastErr = "Study Design Template must have at least 2 attributes"
            Return False
        End If

        Dim attrib As Integer
        For attrib = 0 To getNumAttributes() - 1

            If getNumLevels(attrib) < 2 Then
                m_LastErr = "Study Design Template must have at least 2 levels for each attribute"
                Return False
            End If

        Next

        Return True

    End Function

#End Region

#Region "Outputting data for conj32.exe"
    ''' <summary>
    ''' Builds the conj32.exe spec. The first line is the attribute count. For each attribute it
    ''' writes the label "A&lt;i&gt;", a line "&lt;levels&gt; &lt;ordering&gt; 0" and one label
    ''' "A&lt;i&gt;L&lt;j&gt;" per level, and it ends with "1". For example, 2 attributes with 2 and
    ''' 3 levels and orderings 0 and 1 give "2","A0","2 0 0","A0L0","A0L1","A1","3 1
    ''' 0","A1L0","A1L1","A1L2","1". Labels come from indexes, not from names.
    ''' </summary>
    Public Function OutputForConj32() As ArrayList

        Dim outp As New ArrayList
        Dim attrib As Integer
        outp.Add(getNumAttributes().ToString)
        For attrib = 0 To getNumAttributes() - 1
            outp.Add("A" & attrib.ToString(System.Globalization.CultureInfo.InvariantCulture))
            outp.Add(getNumLevels(attrib).ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & _
                getOrdering(attrib).ToString(System.Globalization.CultureInfo.InvariantCulture) & " 0")
            Dim lev As Integer
            For lev = 0 To getNumLevels(attrib) - 1
                outp.Add("A" & attrib.ToString(System.Globalization.CultureInfo.InvariantCulture) & "L" & lev.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Next
        Next
        outp.Add("1")

        Return outp

    End Function

    ''' <summary>
    ''' Uses the same layout as OutputForConj32, but the header also carries m_BaseRevenue, and each
    ''' level line is prefixed with that level's revenue potential, as in "12.5 A1L0".
    ''' </summary>
    Public Function OuputRevenueForConj32() As ArrayList

        Dim outp As New ArrayList
        Dim attrib As Integer
        outp.Add(getNumAttributes().ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & m_BaseRevenue.ToString)
        For attrib = 0 To getNumAttributes() - 1
            outp.Add("A" & attrib.ToString())
            outp.Add(getNumLevels(attrib).ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & _
                getOrdering(attrib).ToString(System.Globalization.CultureInfo.InvariantCulture) & " 0")
            Dim lev As Integer
            For lev = 0 To getNumLevels(attrib) - 1
                outp.Add(CType(m_RevenuePotentials(attrib), ArrayList)(lev).ToString & " A" & attrib.ToString(System.Globalization.CultureInfo.InvariantCulture) & "L" & lev.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Next
        Next
        outp.Add("1")
        Return outp

    End Function

#End Region

#Region "Reordering Attributes and Options - Up Down buttons"

    ''' <summary>
    ''' Swaps the attribute with the one before it in all seven per-attribute lists. Leaving one
    ''' list out would attach levels, revenues or flags to the wrong attribute. Index 0 does
    ''' nothing.
    ''' </summary>
    Public Sub AttributeUp(ByVal attrib As Integer)
        If attrib > 0 Then
            Dim currAttrib As String = getAttribute(attrib)
            m_Attributes(attrib) = m_Attributes(attrib - 1)
            m_Attributes(attrib - 1) = currAttrib

            Dim attribOrdering As Integer = CType(m_Ordering(attrib), Integer)
            m_Ordering(attrib) = m_Ordering(attrib - 1)
            m_Ordering(attrib - 1) = attribOrdering

            Dim attribOnOff As Boolean = CType(m_OrderingEnabled(attrib), Boolean)
            m_OrderingEnabled(attrib) = m_OrderingEnabled(attrib - 1)
            m_OrderingEnabled(attrib - 1) = attribOnOff

            Dim attribLevels As ArrayList = CType(m_Levels(attrib), ArrayList)
            m_Levels(attrib) = m_Levels(attrib - 1)
            m_Levels(attrib - 1) = attribLevels

            Dim attribRev As ArrayList = CType(m_RevenuePotentials(attrib), ArrayList)
            m_RevenuePotentials(attrib) = m_RevenuePotentials(attrib - 1)
            m_RevenuePotentials(attrib - 1) = attribRev

            Dim attribInc As ArrayList = CType(m_LevelInclusions(attrib), ArrayList)
            m_LevelInclusions(attrib) = m_LevelInclusions(attrib - 1)
            m_LevelInclusions(attrib - 1) = attribInc

            Dim attribBlank As Boolean = CType(m_BlankLevelAdded(attrib), Boolean)
            m_BlankLevelAdded(attrib) = m_BlankLevelAdded(attrib - 1)
            m_BlankLevelAdded(attrib - 1) = attribBlank
        End If
    End Sub

    ''' <summary>
    ''' Mirror of AttributeUp that swaps with the next attribute; the last index does nothing.
    ''' </summary>
    Public Sub AttributeDown(ByVal attrib As Integer)
        If attrib < getNumAttributes() - 1 Then
            Dim currAttrib As String = getAttribute(attrib)
            m_Attributes(attrib) = m_Attributes(attrib + 1)
            m_Attributes(attrib + 1) = currAttrib

            Dim attribOrdering As Integer = CType(m_Ordering(attrib), Integer)
            m_Ordering(attrib) = m_Ordering(attrib + 1)
            m_Ordering(attrib + 1) = attribOrdering

            Dim attribOnOff As Boolean = CType(m_OrderingEnabled(attrib), Boolean)
            m_OrderingEnabled(attrib) = m_OrderingEnabled(attrib + 1)
            m_OrderingEnabled(attrib + 1) = attribOnOff

            Dim attribLevels As ArrayList = CType(m_Levels(attrib), ArrayList)
            m_Levels(attrib) = m_Levels(attrib + 1)
            m_Levels(attrib + 1) = attribLevels

            Dim attribRev As ArrayList = CType(m_RevenuePotentials(attrib), ArrayList)
            m_RevenuePotentials(attrib) = m_RevenuePotentials(attrib + 1)
            m_RevenuePotentials(attrib + 1) = attribRev

            Dim attribInc As ArrayList = CType(m_LevelInclusions(attrib), ArrayList)
            m_LevelInclusions(attrib) = m_LevelInclusions(attrib + 1)
            m_LevelInclusions(attrib + 1) = attribInc

            Dim attribBlank As Boolean = CType(m_BlankLevelAdded(attrib), Boolean)
            m_BlankLevelAdded(attrib) = m_BlankLevelAdded(attrib + 1)
            m_BlankLevelAdded(attrib + 1) = attribBlank
        End If
    End Sub

    ''' <summary>
    ''' Swaps the level with the previous one in the name, revenue and inclusion lists, so each
    ''' level keeps its own values. Level 0 does nothing.
    ''' </summary>
    Public Sub LevelUp(ByVal attrib As Integer, ByVal level As Integer)
        If level > 0 Then
            Dim currLevel As String = getLevels(attrib, level)
            CType(m_Levels(attrib), ArrayList)(level) = CType(m_Levels(attrib), ArrayList)(level - 1)
            CType(m_Levels(attrib), ArrayList)(level - 1) = currLevel

            Dim dblVal As Double = CType(CType(m_RevenuePotentials(attrib), ArrayList)(level), Double)
            CType(m_RevenuePotentials(attrib), ArrayList)(level) = CType(m_RevenuePotentials(attrib), ArrayList)(level - 1)
            CType(m_RevenuePotentials(attrib), ArrayList)(level - 1) = dblVal

            Dim intVal As Integer = CType(CType(m_LevelInclusions(attrib), ArrayList)(level), Integer)
            CType(m_LevelInclusions(attrib), ArrayList)(level) = CType(m_LevelInclusions(attrib), ArrayList)(level - 1)
            CType(m_LevelInclusions(attrib), ArrayList)(level - 1) = intVal
        End If
    End Sub

    ''' <summary>
    ''' Mirror of LevelUp that swaps with the next level; the last level does nothing.
    ''' </summary>
    Public Sub LevelDown(ByVal attrib As Integer, ByVal level As Integer)
        If level < getNumLevels(attrib) - 1 Then
            Dim currLevel As String = getLevels(attrib, level)
            CType(m_Levels(attrib), ArrayList)(level) = CType(m_Levels(attrib), ArrayList)(level + 1)
            CType(m_Levels(attrib), ArrayList)(level + 1) = currLevel

            Dim dblVal As Double = CType(CType(m_RevenuePotentials(attrib), ArrayList)(level), Double)
            CType(m_RevenuePotentials(attrib), ArrayList)(level) = CType(m_RevenuePotentials(attrib), ArrayList)(level + 1)
            CType(m_RevenuePotentials(attrib), ArrayList)(level + 1) = dblVal

            Dim intVal As Integer = CType(CType(m_LevelInclusions(attrib), ArrayList)(level), Integer)
            CType(m_LevelInclusions(attrib), ArrayList)(level) = CType(m_LevelInclusions(attrib), ArrayList)(level + 1)
            CType(m_LevelInclusions(attrib), ArrayList)(level + 1) = intVal

        End If
    End Sub

    ''' <summary>
    ''' Removes the attribute from each per-attribute list in turn. An out-of-range index fails at
    ''' the first RemoveAt and is written to Trace instead of being thrown to the caller.
    ''' </summary>
    Public Sub AttributeDelete(ByVal attrib As Integer)
        Try
            m_Attributes.RemoveAt(attrib)
            m_Ordering.RemoveAt(attrib)
            m_OrderingEnabled.RemoveAt(attrib)
            m_Levels.RemoveAt(attrib)
            m_RevenuePotentials.RemoveAt(attrib)
            m_LevelInclusions.RemoveAt(attrib)
            m_BlankLevelAdded.RemoveAt(attrib)
        Catch ex As SystemException
            Trace.WriteLine("Failed at CL:SD:AD: " & ex.Message)
            If ex.InnerException IsNot Nothing Then
                Trace.WriteLine("       " & ex.InnerException.Message)
            End If
            Trace.Flush()
        End Try
    End Sub

    ''' <summary>
    ''' Removes the level together with its revenue and inclusion entries; failures are traced, not
    ''' thrown.
    ''' </summary>
    Public Sub LevelDelete(ByVal attrib As Integer, ByVal level As Integer)
        Try
            CType(m_Levels(attrib), ArrayList).RemoveAt(level)
            CType(m_RevenuePotentials(attrib), ArrayList).RemoveAt(level)
            CType(m_LevelInclusions(attrib), ArrayList).RemoveAt(level)
        Catch ex As SystemException
            Trace.WriteLine("Failed at CL:SD:LD: " & ex.Message)
            If ex.InnerException IsNot Nothing Then
                Trace.WriteLine("       " & ex.InnerException.Message)
            End If
            Trace.Flush()
        End Try
    End Sub
#End Region

#Region "Validating attributes"
    ''' <summary>
    ''' Looks up an attribute by exact, case-sensitive name and returns -999 when there is no match.
    ''' </summary>
    Public Function ValidateAttribute(ByVal attribName As String) As Integer
        Dim i As Integer
        For i = 0 To getNumAttributes() - 1
            If getAttribute(i) = attribName Then
                Return i
            End If
        Next
        Return (-999)
    End Function

    ''' <summary>
    ''' Level lookup with the same exact-match rule and the same -999 result for no match.
    ''' </summary>
    Public Function ValidateLevel(ByVal attribNum As Integer, ByVal levName As String) As Integer
        Dim i As Integer
        For i = 0 To getNumLevels(attribNum) - 1
            If getLevels(attribNum, i) = levName Then
                Return i
            End If
        Next
        Return -999
    End Function
#End Region

#Region "Revenue Potentials and Level Inclusions"

    ''' <summary>
    ''' No bounds check here; both indexes must already exist.
    ''' </summary>
    Public Sub setRevenuePotentials(ByVal attribNum As Integer, ByVal levNum As Integer, ByVal revPot As Double)
        CType(m_RevenuePotentials(attribNum), ArrayList)(levNum) = revPot
    End Sub

    Public Function getRevenuePotentials(ByVal attribNum As Integer, ByVal levNum As Integer) As Double
        Return CType(CType(m_RevenuePotentials(attribNum), ArrayList)(levNum), Double)
    End Function

    ''' <summary>
    ''' Stores incl as given; IsUsablePkg counts a package as usable only if the chosen levels'
    ''' flags add up to the attribute count.
    ''' </summary>
    Public Sub setLevelInclusion(ByVal attribNum As Integer, ByVal levNum As Integer, ByVal incl As Integer)
        CType(m_LevelInclusions(attribNum), ArrayList)(levNum) = incl
    End Sub

    Public Function getAttributeRevenuePotential(ByVal attribNum As Integer) As Double
        Dim retval As Integer = 0

        Dim i As Integer
        For i = 0 To CType(m_RevenuePotentials(attribNum), ArrayList).Count - 1
            If CType(m_RevenuePotentials(attribNum), ArrayList)(i) = 0 Then
                retval = i
                Exit For
            End If
        Next

        Return retval
    End Function


#End Region

#Region "New and Validate"

    Public Sub New()
        m_Ordering = New ArrayList
        m_OrderingEnabled = New ArrayList
    End Sub

    ''' <summary>
    ''' currPkg holds one level index per attribute. The method sums the inclusion flags of the
    ''' chosen levels and accepts only when the sum equals the attribute count. With 0/1 flags, 3
    ''' attributes whose chosen flags are 1, 1 and 0 sum to 2, which is not 3, so the package is
    ''' rejected.
    ''' </summary>
    Public Function IsUsablePkg(ByVal currPkg As Integer()) As Boolean
        Dim chk As Integer = 0
        Dim attrib As Integer
        For attrib = 0 To getNumAttributes() - 1
            Dim level As Integer = currPkg(attrib)
            chk += CType(m_LevelInclusions(attrib), ArrayList)(level)
        Next

        If chk = getNumAttributes() Then
            Return True
        Else
            Return False
        End If

    End Function

    ' Given a package of current attributes and options, calculate the revenue obtained
    Public Function CalculatePackageRevenue(ByVal Package() As Integer) As Double
        ' Starts from the base revenue and adds the chosen level's potential for each attribute;
        ' base 100 with potentials 5 and -2 gives 103.
        Dim retval As Double = m_BaseRevenue
        Dim attrib As Integer
        For attrib = 0 To getNumAttributes() - 1
            retval += getRevenuePotentials(attrib, Package(attrib))
        Next

        Return retval
    End Function

    ''' <summary>
    ''' Computes the same sum, but reads each attribute's level index from column row of a 2-D array
    ''' indexed (attribute, row), so one array can hold many packages.
    ''' </summary>
    Public Function CalculatePackageRevenue(ByVal Package(,) As Integer, ByVal row As Integer) As Double
        Dim retval As Double = m_BaseRevenue
        Dim attrib As Integer
        For attrib = 0 To getNumAttributes() - 1
            retval += getRevenuePotentials(attrib, Package(attrib, row))
        Next

        Return retval
    End Function

#End Region

End Class
