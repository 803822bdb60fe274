''' <summary>
''' Network drive helpers. The back office only imports this class (frmDetail.6.vb); it calls no member of it.
''' </summary>
Public NotInheritable Class cNetDrive
    Private Sub New()
    End Sub
End Class
