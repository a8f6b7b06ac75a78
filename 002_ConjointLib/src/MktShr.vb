' Wraps the native mktshr routine in MKTSHR.dll, which runs a market share or revenue simulation.
' Callers fill the private fields through the set methods: file names, simulation type, weights,
' the part-worth matrix and per-attribute base potentials from the study design. They can write
' the design out with writeDesign, then call rawRunMktShr. That method passes every field to the
' native routine in one call and reports any failure in a message box. Revenue reuses this whole
' flow and changes only the profit flag and the design text that writeDesign produces.
Imports System.Runtime.InteropServices

Public Class MktShr
#Region "API for Market Share program"
    ''' <summary>
    ''' The pwgts, pwmatrix and base_pot_pkg arguments receive the first element of an array, so the
    ''' native side gets the address of each contiguous block; ierr is read back after the call as
    ''' the error code.
    ''' </summary>
    <DllImport("MKTSHR.dll", EntryPoint:="mktshr", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Sub mktshrNative(ByRef ierr As Long, _
                                    ByRef itypValue As Long, _
                                    ByRef iprfValue As Long, _
                                    ByVal new_prod As String, _
                                    ByVal exist_prod As String, _
                                    ByVal forinp As String, _
                                    ByVal part_worth As String, _
                                    ByVal out As String, _
                                    ByRef pwgts As Single, _
                                    ByRef np As Long, _
                                    ByRef pwmatrix As Single, _
                                    ByRef nprt As Long, _
                                    ByRef base_pot_pkg As Long)
    End Sub

    ''' <summary>
    ''' Values 0 to 3 are passed unchanged to the native routine as the simulation type, through
    ''' m_Ityp.
    ''' </summary>
    Public Enum ITYP As Integer
        FIRSTCHOICE
        SHAREOFPREF
        LOGIT
        ALPHA
    End Enum

    ''' <summary>
    ''' 0 selects market share and 1 selects revenue; the value reaches the native routine through
    ''' m_Iprf.
    ''' </summary>
    Public Enum IPRF As Integer
        MKTSHR
        REVENUE
    End Enum

    Protected m_Design As StudyDesign
    Protected m_Iprf As Long = 0   ' run market share (set to IPRF.REVENUE for Revenue)
    Private m_Ityp As Long
    Private m_ExistingProducts As String
    Private m_NewProducts As String
    Private m_ForInp As String
    Private m_Partworths As String
    Private m_Output As String
    Private m_Weights() As Single
    Private m_PwRows As Long
    Private m_PwCols As Long
    ''' <summary>
    ''' Row-major copy of the part-worth matrix built by setPartworths; its row count is passed as
    ''' np and its column count as nprt.
    ''' </summary>
    Private m_PartWorthArray() As Single
    ''' <summary>
    ''' One base revenue potential per design attribute, in attribute index order.
    ''' </summary>
    Private m_BasePotArray() As Long
#End Region   ' API

    Public Sub setITyp(ByVal val As ITYP)
        m_Ityp = val
    End Sub
    Public Sub setExistingProducts(ByVal existProducts As String)
        m_ExistingProducts = existProducts
    End Sub
    Public Sub setNewProducts(ByVal newProducts As String)
        m_NewProducts = newProducts
    End Sub
    Public Sub setDesignFile(ByVal design As String)
        m_ForInp = design
    End Sub
    Public Sub setPartworthsFile(ByVal partworths As String)
        m_Partworths = partworths
    End Sub
    Public Sub setOutput(ByVal output As String)
        m_Output = output
    End Sub
    Public Sub setWeights(ByVal weights() As Single)
        m_Weights = weights
    End Sub
    ''' <summary>
    ''' Flattens the matrix row by row into Single values, losing Double precision; for a 2 x 3
    ''' matrix, element (1, 2) lands at k = 1*3 + 2 = 5.
    ''' </summary>
    Public Sub setPartworths(ByVal partworths(,) As Double)
        m_PwRows = UBound(partworths, 1) + 1
        m_PwCols = UBound(partworths, 2) + 1
        ReDim m_PartWorthArray(m_PwRows * m_PwCols)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer = 0
        For i = 0 To UBound(partworths, 1)
            For j = 0 To UBound(partworths, 2)
                m_PartWorthArray(k) = CSng(partworths(i, j))
                k += 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' Must run before writeDesign or rawRunMktShr, because both rely on m_Design or
    ''' m_BasePotArray; each attribute's revenue potential is converted with CLng.
    ''' </summary>
    Public Sub setDesign(ByVal dsgn As StudyDesign)
        m_Design = dsgn
        ReDim m_BasePotArray(dsgn.getNumAttributes - 1)
        Dim i As Integer
        For i = 0 To dsgn.getNumAttributes - 1
            m_BasePotArray(i) = CLng(dsgn.getAttributeRevenuePotential(i))
        Next
    End Sub
    ''' <summary>
    ''' Overridable so that Revenue can supply its own design text while writeDesign stays shared.
    ''' </summary>
    Protected Overridable Function writeDesignToArrayList() As ArrayList
        Return m_Design.OutputForConj32()
    End Function
    Public Sub writeDesign(ByVal fileName As String)
        Dim designLines As ArrayList = writeDesignToArrayList()
        ' AppendText keeps any existing file content and adds the design lines after it, creating
        ' the file if it does not exist.
        Dim writer As IO.StreamWriter = IO.File.AppendText(fileName)
        Dim i As Integer
        For i = 0 To designLines.Count - 1
            writer.WriteLine(CStr(designLines(i)))
        Next
        writer.Flush()
        writer.Close()
    End Sub
    Public Function rawRunMktShr() As Boolean
        Dim ierr As Long = 0
        ' Copied to a local so that a write-back through the ByRef parameter cannot change the
        ' field between runs.
        Dim iprfValue As Long = m_Iprf
        Try
            ' The element arguments are evaluated inside the Try. An unset or empty weight,
            ' part-worth or base-potential array therefore raises an exception that is shown to
            ' the user and turned into False, as does a failure to load the DLL.
            mktshrNative(ierr, _
                   m_Ityp, _
                   iprfValue, _
                   m_NewProducts, _
                   m_ExistingProducts, _
                   m_ForInp, _
                   m_Partworths, _
                   m_Output, _
                   m_Weights(0), _
                   m_PwRows, _
                   m_PartWorthArray(0), _
                   m_PwCols, _
                   m_BasePotArray(0))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Conjoint Analysis")
            Return False
        End Try
        ' A nonzero ierr is the native routine's error code, shown to the user by number.
        If ierr <> 0 Then
            MsgBox("MktShr error " & ierr.ToString(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Conjoint Analysis")
            Return False
        Else
            Return True
        End If
    End Function
End Class

Public Class Revenue
    Inherits MktShr
    ''' <summary>
    ''' This flag is the only runtime difference from a market share run; the native call path is
    ''' shared.
    ''' </summary>
    Public Sub New()
        m_Iprf = IPRF.REVENUE
    End Sub
    Protected Overrides Function writeDesignToArrayList() As System.Collections.ArrayList
        Return m_Design.OuputRevenueForConj32()
    End Function
End Class
