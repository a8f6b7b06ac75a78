' A setup dialog for positioning maps. Its map-type radio buttons (perceptual, preference or both)
' set the prompt text and enable or check the preference-type buttons, then call SetAdvanced or
' PrefMapChanged. Those two methods keep the Advanced section consistent: the form stays expanded
' only while the ideal preference type is checked, and it collapses back to the height saved at
' load. Both methods end in CheckEnableSegs, which decides whether segmentation data can be
' chosen. Heights are recorded in the Load handler, so resizing relies on Load having run.
Option Strict On

Imports System.Windows.Forms.Application

Public Class frmPositioningSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while the form is expanded; kept in step with the button caption, "&lt; Advanced" when
    ''' open and "Advanced &gt;" when closed.
    ''' </summary>
    Dim bAdvancedOpen As Boolean = False
    ''' <summary>
    ''' Form heights in pixels, captured in the Load handler and reused by every expand or collapse.
    ''' </summary>
    Dim OriginalSize As Integer
    Dim AdvancedSize As Integer

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        Dim obTempPath As New System.Drawing.Drawing2D.GraphicsPath
        obTempPath.Dispose()

    End Sub

    Private Sub frmSetupPositioning_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim inst As New InstallInfo
        ' The help file is looked up in the folder returned by InstallInfo.GetPath(False).
        HelpProvider4Me.HelpNamespace = inst.GetPath(False) & "MExl.chm"

        OriginalSize = Me.Height
        ' The expanded height is 21.6% taller, e.g. 400 * 1.216 = 486.4, which CInt rounds to 486.
        AdvancedSize = CInt(OriginalSize * 1.216)

        ' This only traces whether the form scales by font; it does not change the form.
        If Me.AutoScaleMode = Windows.Forms.AutoScaleMode.Font Then
            Trace.WriteLine(String.Format("fPS-oL00000 Is good: [{0}][{1}]", Me.AutoScaleMode, [Enum].GetName(GetType(Windows.Forms.AutoScaleMode), Me.AutoScaleMode)))
        Else
            Trace.WriteLine(String.Format("fPS-oL00000 Is bad: [{0}][{1}]", Me.AutoScaleMode, [Enum].GetName(GetType(Windows.Forms.AutoScaleMode), Me.AutoScaleMode)))
        End If
    End Sub

    Private Sub SetAdvanced()
        ' Advanced is offered only when the ideal type is both checked and enabled; otherwise it
        ' is disabled, and an open section is collapsed.
        If rbPrefTypeIdeal.Checked And rbPrefTypeIdeal.Enabled Then
            btnAdvanced.Enabled = True
        Else
            btnAdvanced.Enabled = False
            If bAdvancedOpen Then
                bAdvancedOpen = False
                btnAdvanced.Text = "Advanced >"
                Me.Height = OriginalSize
            End If
        End If
        CheckEnableSegs()

    End Sub

    Private Sub rbPrefMapIdeal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrefMapIdeal.CheckedChanged
        SetAdvanced()
    End Sub

    Private Sub rbIdealPointOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbIdealPointOnly.CheckedChanged

        Me.SetAdvanced()

    End Sub

    Private Sub rbMapPerceptual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMapPerceptual.CheckedChanged
        If rbMapPerceptual.Checked = True Then
            ' A perceptual-only map disables both preference types, so the SetAdvanced call below
            ' always disables Advanced.
            rbPerceptual.Checked = True
            Me.lblNext.Text = "Next, you will be asked to select the Cell Range for Perceptual Data."
            rbPrefTypeIdeal.Enabled = False
            rbPrefTypeVector.Enabled = False
        End If
        SetAdvanced()
    End Sub

    Private Sub rbMapPreference_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMapPreference.CheckedChanged
        If rbMapPreference.Checked Then
            rbIdealPointOnly.Checked = True
            Me.lblNext.Text = "Next, you will be asked to select the Cell Range for Preference Data."
            rbPrefTypeIdeal.Enabled = True
            ' A preference-only map forces the ideal type, which keeps Advanced available, while
            ' the vector type is disabled.
            rbPrefTypeIdeal.Checked = True
            rbPrefTypeVector.Enabled = False
        End If
        SetAdvanced()

    End Sub

    Private Sub rbMapBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMapBoth.CheckedChanged
        If rbMapBoth.Checked Then
            ' This runs before the type buttons change, so it copies the current type into
            ' rbPrefMapIdeal or rbPrefMapVector; checking vector below raises its handler and runs
            ' PrefMapChanged again.
            PrefMapChanged()
            Me.lblNext.Text = "Next, you will be asked to select Cell Ranges for Perceptual Data, then for Preference Data."
            rbPrefTypeIdeal.Enabled = True
            rbPrefTypeVector.Enabled = True
            rbPrefTypeVector.Checked = True
        End If
        SetAdvanced()
    End Sub

    Private Sub CheckEnableSegs()
        ' Segmentation requires interactive 3D together with a preference or combined map; a
        ' perceptual-only map disables it.
        If chk3Dinteractive.Checked And (rbMapPreference.Checked Or rbMapBoth.Checked) Then 'just like perceptual - can be enabled for preference also.
            chkSegmentationData.Enabled = True
        Else
            chkSegmentationData.Enabled = False
        End If
    End Sub

    Public Sub PrefMapChanged()
        If rbMapBoth.Checked Then
            If rbPrefTypeIdeal.Checked Then rbPrefMapIdeal.Checked = True
            If rbPrefTypeVector.Checked Then rbPrefMapVector.Checked = True
        End If

        ' This collapses an open Advanced section when ideal is not checked, but unlike
        ' SetAdvanced it leaves btnAdvanced enabled.
        If bAdvancedOpen And Not rbPrefTypeIdeal.Checked Then
            bAdvancedOpen = False
            btnAdvanced.Text = "Advanced >"
            Me.Height = OriginalSize
        End If
        CheckEnableSegs()
    End Sub

    Private Sub rbPrefTypeIdeal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrefTypeIdeal.CheckedChanged
        PrefMapChanged()
    End Sub

    Private Sub rbPrefTypeVector_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrefTypeVector.CheckedChanged
        PrefMapChanged()
    End Sub


    ''' <summary>
    ''' Each time the form is activated, the Advanced section and segmentation state are
    ''' resynchronized with the current selections.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        'make sure Advanced options are set properly
        PrefMapChanged()
    End Sub

    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvanced.Click

        If bAdvancedOpen Then
            bAdvancedOpen = False
            btnAdvanced.Text = "Advanced >"
            Me.Height = OriginalSize
        Else
            bAdvancedOpen = True
            btnAdvanced.Text = "< Advanced"
            Me.Height = AdvancedSize
        End If

    End Sub

    Private Sub chk3Dinteractive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk3Dinteractive.CheckedChanged
        If chk3Dinteractive.Checked Then
            ' Interactive 3D forces the three-dimension option; PrefMapChanged then re-evaluates
            ' whether segmentation is enabled.
            rb3dim.Checked = True
        End If
        PrefMapChanged()

    End Sub
End Class
