''' <summary>
''' Answers the program's next message box (SyvozaMessage) as a user would, from a timer of the
''' UI thread that runs while the box is shown modally.
''' </summary>
Public Class MessageBoxAnswer
    Implements IDisposable

    Private WithEvents tm As New Timer With {.Interval = 50}
    Private ReadOnly answer As DialogResult
    Public ReadOnly Texts As New List(Of String)

    Public Sub New(answer As DialogResult)
        Me.answer = answer
        tm.Start()
    End Sub

    Private Sub tm_Tick(sender As Object, e As EventArgs) Handles tm.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.IsDisposed AndAlso f.Name = "frmSyvozaMessage" AndAlso f.Visible Then
                Texts.Add(String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                f.DialogResult = answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tm.Stop()
        tm.Dispose()
    End Sub
End Class

Public Module FormControls
    ''' <summary>
    ''' The control of a form with the given name, searched in all its containers.
    ''' </summary>
    Public Function Find(Of T As Control)(parent As Control, name As String) As T
        For Each c As Control In parent.Controls
            If c.Name = name Then Return CType(c, T)
            Dim inner As T = Find(Of T)(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Function Names(parent As Control) As String
        Return String.Join(",", parent.Controls.Cast(Of Control).Select(Function(c) c.Name & "(" & Names(c) & ")"))
    End Function
End Module
