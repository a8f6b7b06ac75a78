Imports System.Windows.Forms

' The add-in's jobs open modal dialogs and message boxes; these tests answer them the way a user
' would, from a WinForms timer that ticks inside the dialog's message loop.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class UiDriver
    Implements IDisposable

    Private ReadOnly _answers As New List(Of Tuple(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly _timer As New Timer With {.Interval = 150}
    Private ReadOnly _handled As New HashSet(Of Form)
    Private ReadOnly _shown As New Dictionary(Of Form, Date)
    Private ReadOnly _unanswered As New List(Of String)
    ''' <summary>Texts of the message boxes that were answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub New()
        AddHandler _timer.Tick, AddressOf Tick
        _timer.Start()
    End Sub

    ''' <summary>Queues an answer for the next open form of type T.</summary>
    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        _answers.Add(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T))))
    End Sub

    ''' <summary>Queues a click on the button captioned <paramref name="button"/> of the next message box.</summary>
    Public Sub AnswerMessage(Optional ByVal button As String = "OK")
        _answers.Add(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(
                     Function(f) f.GetType().FullName.Contains("MessageBox"),
                     Sub(f)
                         Messages.Add(String.Join(" ", AllControls(f).OfType(Of Label).Select(Function(l) l.Text)) & " " & MessageText(f))
                         AllControls(f).OfType(Of Button).First(Function(x) x.Text.Replace("&", "") = button).PerformClick()
                     End Sub))
    End Sub

    ''' <summary>Queues an answer for the next open form whose type name is <paramref name="typeName"/>.</summary>
    Public Sub AnswerNamed(ByVal typeName As String, ByVal act As Action(Of Form))
        _answers.Add(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) f.GetType().Name = typeName, act))
    End Sub

    Public ReadOnly Property Pending As Integer
        Get
            Return _answers.Count
        End Get
    End Property

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse _handled.Contains(f) Then Continue For
            If _answers.Count > 0 AndAlso _answers(0).Item1(f) Then
                ' The answer runs after this tick returns, so a dialog it opens is answered in turn.
                Dim act = _answers(0).Item2
                _handled.Add(f)
                _answers.RemoveAt(0)
                f.BeginInvoke(act, f)
            ElseIf f.Modal Then
                ' A modal dialog that no answer takes would hold the test for ever: after a minute
                ' it is closed, and Dispose fails the test.
                If Not _shown.ContainsKey(f) Then _shown(f) = Date.Now
                If Date.Now - _shown(f) > TimeSpan.FromMinutes(1) Then
                    _handled.Add(f)
                    _unanswered.Add(Trim(f.Text & " " & MessageText(f)))
                    f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                End If
            End If
        Next
    End Sub

    Public Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Finds a control of the form by its Name.</summary>
    Public Shared Function Find(Of T As Control)(ByVal f As Control, ByVal name As String) As T
        Return AllControls(f).OfType(Of T).First(Function(x) x.Name = name)
    End Function

    Private Shared Function MessageText(ByVal f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi Is Nothing Then Return ""
        Return CStr(fi.GetValue(f))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        _timer.Dispose()
        If _unanswered.Count > 0 Then Throw New Xunit.Sdk.XunitException("Dialogs that no answer took were closed: " & String.Join(", ", _unanswered))
    End Sub
End Class
