''' <summary>
''' Entry of one line of a document: article code (barcode or internal id), quantity and
''' purchase price; ArticleEntered is raised on the Add button or Enter in the code box.
''' </summary>
Public Class ucSaisieArt

    Public Event ArticleEntered(ByVal sender As Object, ByVal code As String, ByVal qte As Decimal, ByVal pa As Decimal?)

    Public Sub New()
        InitializeComponent()
        tbQte.Value = 1D
    End Sub

    Private Sub Raise()
        If tbCode.Text.Trim.Length = 0 Then Exit Sub
        Dim pa As Decimal? = Nothing
        If tbPA.Value IsNot Nothing AndAlso Not IsDBNull(tbPA.Value) AndAlso CDec(tbPA.Value) <> 0 Then pa = CDec(tbPA.Value)
        RaiseEvent ArticleEntered(Me, tbCode.Text.Trim, CDec(If(IsDBNull(tbQte.Value), 1D, tbQte.Value)), pa)
        tbCode.Text = ""
        tbQte.Value = 1D
        tbPA.Value = 0D
        tbCode.Focus()
    End Sub

    Private Sub btAjouter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btAjouter.Click
        Raise()
    End Sub

    Private Sub tbCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Raise()
        End If
    End Sub

End Class
