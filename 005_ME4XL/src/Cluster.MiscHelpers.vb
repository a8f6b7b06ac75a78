' Helper routines for the Cluster class. One gives an Office shape a metal 3D extrusion with no
' shadow. One checks that the segmentation and discrimination ranges have equal row counts. One
' turns per-cluster membership strings into an observation-to-cluster array plus per-cluster
' counts, returned through reallocated ByRef arrays.
Imports Microsoft.VisualBasic
Imports stdole
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word

Partial Public Class Cluster

    ''' <summary>
    ''' thisLine is late-bound, so ThreeD and Shadow are resolved at run time. The numbered trace
    ''' markers are flushed at once so the last step reached shows in the trace.
    ''' </summary>
    Private Sub Format3D(ByRef thisLine As Object)

        Trace.WriteLine("        CLUF3 0100")
        Trace.Flush()
        With thisLine.ThreeD
            .SetThreeDFormat(Core.MsoPresetThreeDFormat.msoThreeD1)
            .ExtrusionColor.SchemeColor = 12
            .Visible = Core.MsoTriState.msoTrue
        End With

        Trace.WriteLine("        CLUF3 0400")
        Trace.Flush()
        With thisLine.Shadow
            .Visible = Core.MsoTriState.msoFalse
        End With
        ' Depth, lighting and material are set after the preset so they apply on top of it.
        With thisLine.ThreeD
            .Depth = 16.0
            .PresetLightingDirection = Core.MsoPresetLightingDirection.msoLightingTopRight
            .PresetMaterial = Core.MsoPresetMaterial.msoMaterialMetal
        End With
        Trace.WriteLine("        CLUF3 0800")
        Trace.Flush()

    End Sub
    Public Function CheckInitialData(ByRef rngData As Object, ByRef rngDisc As Object, ByRef frmSetup As frmClustAnalysis) As Boolean

        ' make sure that the number of observations is the same in all data sources

        CheckInitialData = True
        ' Without the discriminant option the row check is skipped and True is returned.
        If frmSetup.checkDiscriminant.Checked Then
            If rngData.Rows.Count <> rngDisc.Rows.Count Then
                CheckInitialData = False
                MsgBox("Segmentation and Discrimination data must contain the same # of rows", MsgBoxStyle.Exclamation)
            End If
        End If

    End Function
    Public Sub TransformMembership(ByRef clustMembership() As String, ByVal numClusters As Integer, ByVal numObs As Integer, ByRef membership() As Integer, _
    ByRef memberCount() As Integer)
        ' convert string membership result from PROC FASTCLUS to something more usable

        Dim j As Integer

        ' Sized 0..numObs so observation IDs up to numObs can be used as indexes directly.
        ReDim membership(numObs)
        ReDim memberCount(numClusters)

        For j = 0 To numClusters - 1
            memberCount(j) = 0
        Next
        For j = 0 To numObs - 1
            membership(j) = 0
        Next

        Dim thisClust, thisMem As String
        Dim spPos As Integer
        Dim thisID As Integer

        For j = 0 To numClusters - 1

            ' Removing "*" and trimming means the first character is never a space, so IndexOf
            ' gives either a positive position or -1. For example, " 4 9* 15" in slot 1 gives IDs
            ' 4, 9 and 15 cluster 2 and a count of 3.
            thisMem = clustMembership(j).Replace("*", "")
            thisMem = thisMem.Trim
            Do While thisMem.Length > 0

                spPos = thisMem.IndexOf(" ")
                If spPos > 0 Then
                    thisClust = thisMem.Substring(0, thisMem.IndexOf(" "))
                    thisMem = thisMem.Substring(thisMem.IndexOf(" ")).Trim
                Else
                    thisClust = thisMem
                    thisMem = ""
                End If
                thisID = CInt(thisClust)
                ' An ID of zero is treated as false and is skipped.
                If thisID Then
                    membership(thisID) = j + 1
                    memberCount(j) = memberCount(j) + 1
                End If
            Loop
        Next
    End Sub

End Class
