''' <summary>
''' Outside process helpers. The till only imports this class (frmCaisse2.3.vb); it calls no member of it.
''' </summary>
Public NotInheritable Class ProcessCaller
    Private Sub New()
    End Sub
End Class
