''' <summary>
''' Plays the user's part in the program's modal dialogs: each step waits for a visible form of
''' the given kind and acts on it (types, clicks), in order, from a timer of the UI thread that runs
''' while the dialogs are shown. The texts of the message boxes answered are kept.
''' </summary>
Public Class UiScript
    Implements IDisposable

    Private WithEvents tm As New Timer With {.Interval = 50}
    Private ReadOnly steps As New Queue(Of Tuple(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly handled As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)
    Public Failure As Exception

    Public Sub New()
        tm.Start()
    End Sub

    ''' <summary>Next step: a form of type T.</summary>
    Public Function OnForm(Of T As Form)(act As Action(Of T)) As UiScript
        steps.Enqueue(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) act(CType(f, T))))
        Return Me
    End Function

    ''' <summary>Next step: a message box (SyvozaMessage), answered with answer.</summary>
    Public Function OnMessage(answer As DialogResult, Optional thenDo As Action = Nothing) As UiScript
        steps.Enqueue(Tuple.Create(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) f.Name = "frmSyvozaMessage",
            Sub(f)
                Messages.Add(AllText(f))
                f.DialogResult = answer
                ' What the user does next, once the box is closed.
                If thenDo IsNot Nothing Then f.BeginInvoke(thenDo)
            End Sub))
        Return Me
    End Function

    Public ReadOnly Property Done As Boolean
        Get
            Return steps.Count = 0
        End Get
    End Property

    Private ReadOnly started As Date = Date.Now

    Private Sub tm_Tick(sender As Object, e As EventArgs) Handles tm.Tick
        ' A form shown again (a search dialog reopened in a loop) is a new step.
        handled.RemoveWhere(Function(f) f.IsDisposed OrElse Not f.Visible)
        If Date.Now > started.AddSeconds(60) Then
            ' A step never came, or a dialog stayed open after the last one: close what is open rather than hang the test run.
            Dim open = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).Select(Function(f) f.Name & " """ & Left(AllText(f), 300) & """")
            If Failure Is Nothing Then Failure = New TimeoutException(steps.Count & " UI step(s) never reached, or a dialog left open: " & String.Join("; ", open))
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.Visible Then f.Close()
            Next
            Return
        End If
        If steps.Count = 0 Then Return
        Dim stepNow = steps.Peek()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.IsDisposed OrElse Not f.Visible OrElse handled.Contains(f) OrElse Not stepNow.Item1(f) Then Continue For
            steps.Dequeue()
            handled.Add(f)
            ' The action runs once the tick is over, so a dialog it opens doesn't nest in the tick.
            f.BeginInvoke(New MethodInvoker(Sub()
                                                Try
                                                    stepNow.Item2.Invoke(f)
                                                Catch ex As Exception
                                                    If Failure Is Nothing Then Failure = ex
                                                    f.Close()
                                                End Try
                                            End Sub))
            Exit For
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tm.Stop()
        tm.Dispose()
        If Failure IsNot Nothing Then Throw New InvalidOperationException("UI step failed", Failure)
    End Sub

    ' ---- what a user does on a form

    ''' <summary>The control of a form with the given name, searched in all its containers.</summary>
    Public Shared Function Ctl(Of T As Control)(parent As Control, name As String) As T
        For Each c As Control In parent.Controls
            If c.Name = name Then Return CType(c, T)
            Dim inner As T = Ctl(Of T)(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Types a text and leaves the field, so its data binding takes the value.</summary>
    Public Shared Sub Type(f As Form, name As String, text As String)
        Dim c As Control = Ctl(Of Control)(f, name)
        If c Is Nothing Then Throw New ArgumentException("no control " & name & " on " & f.Name)
        c.Text = text
        For Each b As Binding In c.DataBindings
            b.WriteValue()
        Next
    End Sub

    Public Shared Sub Click(f As Form, name As String)
        Dim b As Button = Ctl(Of Button)(f, name)
        If b Is Nothing Then Throw New ArgumentException("no button " & name & " on " & f.Name)
        b.PerformClick()
    End Sub

    Public Shared Function AllText(c As Control) As String
        Return c.Text & " " & String.Join(" ", c.Controls.Cast(Of Control).Select(Function(x) AllText(x)))
    End Function
End Class
