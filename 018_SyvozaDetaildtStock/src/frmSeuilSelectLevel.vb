''' <summary>
''' Maps the checked radio button to a level: 1 or 2 for the first two buttons, and 3 otherwise,
''' even when neither is checked.
''' </summary>
Public Class frmSeuilSelectLevel

    Public ReadOnly Property Level() As Integer
        Get
            If (rbNiveau1.Checked = True) Then
                Return (1)
            ElseIf (rbNiveau2.Checked = True) Then
                Return (2)
            Else
                Return (3)
            End If
        End Get
    End Property

End Class
