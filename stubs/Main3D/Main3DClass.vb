' Stand-in for the 3D map window renderer of the add-in (MEXLgui.Main3DClass). Connect.Run3D fills
' its fields with the positioning map (brands, attribute vectors, preference vectors or ideal points)
' and calls CreateWindow, which shows the map in a modal window; dragging with the mouse turns it.

''' <summary>The positioning map in three dimensions, drawn in a window of its own.</summary>
Public Class Main3DClass
    Public svdOut As Double()
    Public p1labels As String()
    Public p1x, p1y, p1z As Double()
    Public ns, np, nrw, nf As Long
    Public dblMinDisplayedAttr, dblMinDisplayedPref As Double
    Public variance, attrmeans, attrvar, attrvarExpl As Double()
    Public segNames As String()
    ''' <summary>0 = preference vectors, 1 = ideal points.</summary>
    Public prefmode As Integer
    Public prefXvals, prefYvals, prefZvals As Double()
    Public data As Double(,)
    Public prefSegs As Integer()

    Private _yaw As Double = 0.6, _pitch As Double = 0.4
    Private _drag As Point

    ''' <summary>Opens the map window and returns when it is closed.</summary>
    Public Sub CreateWindow()
        Using frm As New Form
            frm.Text = "3D Positioning Map"
            frm.ClientSize = New Size(640, 560)
            frm.BackColor = Color.White
            frm.StartPosition = FormStartPosition.CenterScreen
            Dim view As New Panel With {.Dock = DockStyle.Fill}
            view.GetType().GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(view, True, Nothing)
            AddHandler view.Paint, Sub(s, e) Draw(e.Graphics, view.ClientSize)
            AddHandler view.MouseDown, Sub(s, e) _drag = e.Location
            AddHandler view.MouseMove,
                Sub(s, e)
                    If e.Button <> MouseButtons.Left Then Return
                    _yaw += (e.X - _drag.X) / 100.0
                    _pitch += (e.Y - _drag.Y) / 100.0
                    _drag = e.Location
                    view.Invalidate()
                End Sub
            frm.Controls.Add(view)
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>Screen position of a map point: turned by yaw and pitch, then projected.</summary>
    Private Function Project(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal area As Size) As PointF
        Dim x1 = x * Math.Cos(_yaw) - z * Math.Sin(_yaw)
        Dim z1 = x * Math.Sin(_yaw) + z * Math.Cos(_yaw)
        Dim y1 = y * Math.Cos(_pitch) - z1 * Math.Sin(_pitch)
        Dim scale = Math.Min(area.Width, area.Height) * 0.4
        Return New PointF(CSng(area.Width / 2 + x1 * scale), CSng(area.Height / 2 - y1 * scale))
    End Function

    Private Shared Function At(ByVal a As Double(), ByVal i As Long) As Double
        If a Is Nothing OrElse i >= a.Length Then Return 0
        Return a(CInt(i))
    End Function

    Private Sub Draw(ByVal g As Graphics, ByVal area As Size)
        Dim origin = Project(0, 0, 0, area)
        Dim font = SystemFonts.DefaultFont
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        For Each axis In {New Double() {1, 0, 0}, New Double() {0, 1, 0}, New Double() {0, 0, 1}}
            g.DrawLine(Pens.LightGray, origin, Project(axis(0), axis(1), axis(2), area))
        Next
        ' attribute vectors whose explained variance (in %) reaches the minimum shown
        For k As Long = 0 To np - 1
            If At(attrvarExpl, k) * 100 < dblMinDisplayedAttr Then Continue For
            Dim tip = Project(At(p1x, ns + k), At(p1y, ns + k), At(p1z, ns + k), area)
            g.DrawLine(Pens.Blue, origin, tip)
            g.DrawString(p1labels(CInt(ns + k)), font, Brushes.Blue, tip)
        Next
        ' preference vectors (length = root of the explained variance) or ideal points by segment
        Dim palette = {Color.Magenta, Color.DarkOrange, Color.Teal, Color.Olive, Color.Purple, Color.Brown}
        For r As Long = 0 To nrw - 1
            Dim seg = If(prefSegs Is Nothing OrElse r >= prefSegs.Length, 1, Math.Max(1, prefSegs(CInt(r))))
            Dim p = Project(At(prefXvals, r), At(prefYvals, r), At(prefZvals, r), area)
            Using pen As New Pen(palette((seg - 1) Mod palette.Length))
                If prefmode = 0 Then
                    Dim len2 = At(prefXvals, r) ^ 2 + At(prefYvals, r) ^ 2 + At(prefZvals, r) ^ 2
                    If len2 * 100 >= dblMinDisplayedPref Then g.DrawLine(pen, origin, p)
                Else
                    g.DrawPolygon(pen, {New PointF(p.X, p.Y - 4), New PointF(p.X + 4, p.Y), New PointF(p.X, p.Y + 4), New PointF(p.X - 4, p.Y)})
                End If
            End Using
        Next
        ' brands
        For j As Long = 0 To ns - 1
            Dim p = Project(At(p1x, j), At(p1y, j), At(p1z, j), area)
            g.FillEllipse(Brushes.Red, p.X - 4, p.Y - 4, 8, 8)
            g.DrawString(p1labels(CInt(j)), New Font(font, FontStyle.Bold), Brushes.Black, p.X + 5, p.Y - 6)
        Next
        If variance IsNot Nothing AndAlso variance.Length >= 3 Then
            g.DrawString(String.Format("Variance explained: {0:0.0%}, {1:0.0%}, {2:0.0%}", variance(0), variance(1), variance(2)), font, Brushes.Gray, 4, 4)
        End If
    End Sub
End Class
