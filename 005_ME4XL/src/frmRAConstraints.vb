''' <summary>
''' A form that shows one constraint row per segment, plus a global row at index 0, and reports each
''' row's minimum and maximum checkboxes and values by index. Callers set NumSegments and call
''' SetRecommendedRanges before the form loads. On load, the rows are created if needed; row 0 goes
''' in the global group box and the others in the scroll panel, each labelled from ScenarioNames.
''' </summary>
Public Class frmRAConstraints

    Public NumSegments As Integer
    Private ScenarioNames() As String

    Public Sub SetRecommendedRanges(ByVal rng As Microsoft.Office.Interop.Excel.Range)
        ' ReDim to Columns.Count gives indices 0 to Count, so slot 0 holds the global label and
        ' the columns fill slots 1 onward; three columns give four names.
        ReDim ScenarioNames(rng.Columns.Count)
        ScenarioNames(0) = "Global effort"
        For i As Integer = 1 To rng.Columns.Count
            ScenarioNames(i) = rng.Cells(1, i).Value
        Next
    End Sub
    Private iTop As Integer = 32
    Private iheight As Integer = 20
    Private iLeft As Integer = 0

    Public segmentArray() As usrRAConstraint
    Default Public ReadOnly Property IsMin(ByVal SegmentIndex As Integer) As Boolean
        Get
            ' An array holding only row 0 (NumSegments = 0) also fails this check.
            If segmentArray.GetUpperBound(0) > 0 Then
                Return segmentArray(SegmentIndex).cbMinimum.Checked
            Else
                Throw New Exception("FRAC0100:  No array available")
            End If
        End Get
    End Property

    Public ReadOnly Property IsMax(ByVal SegmentIndex As Integer) As Boolean
        Get
            If segmentArray.GetUpperBound(0) > 0 Then
                Return segmentArray(SegmentIndex).cbMaximum.Checked
            Else
                Throw New Exception("FRAC0200:  No array available")
            End If
        End Get
    End Property

    Public ReadOnly Property GetMin(ByVal SegmentIndex As Integer) As Double
        Get
            If segmentArray.GetUpperBound(0) > 0 Then
                Return CDbl(segmentArray(SegmentIndex).numMinimum.Value)
            Else
                Throw New Exception("FRAC0300:  No array available")
            End If

        End Get
    End Property

    Public ReadOnly Property GetMax(ByVal SegmentIndex As Integer) As Double
        Get
            If segmentArray.GetUpperBound(0) > 0 Then
                Return CDbl(segmentArray(SegmentIndex).numMaximum.Value)
            Else
                Throw New Exception("FRAC0400:  No array available")
            End If
        End Get
    End Property

    Public Sub Initialize()
        ' NumSegments + 1 rows are created because index 0 is the global row.
        ReDim segmentArray(NumSegments)
        For i As Integer = 0 To NumSegments
            segmentArray(i) = New usrRAConstraint
        Next
    End Sub

    Private Sub frmRAConstraints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If segmentArray Is Nothing Then
            Initialize()
        End If
        For i As Integer = 0 To NumSegments
            If i = 0 Then
                segmentArray(i).Top = iTop
                segmentArray(i).Left = iLeft + 6
            Else
                ' Segment rows stack 24 pixels apart from iTop, so row 1 sits at 32 and row 2 at
                ' 56.
                segmentArray(i).Top = iTop + (i * 24) - 24
                segmentArray(i).Left = iLeft
            End If
            ' ScenarioNames needs at least NumSegments + 1 entries, so the range must have at
            ' least NumSegments columns.
            segmentArray(i).lblSegmentName.Text = ScenarioNames(i)
            segmentArray(i).Visible = True
            If i = 0 Then
                gbGlobalConstraint.Controls.Add(segmentArray(i))
            Else
                scrPanel.Controls.Add(segmentArray(i))
            End If


        Next
        HelpProvider4Me.HelpNamespace = InstallInfo.GetPath(False) + "MExl.chm"
    End Sub


End Class
