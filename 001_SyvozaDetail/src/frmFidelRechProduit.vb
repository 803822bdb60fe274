Imports Syvoza.slBaseGrid

''' <summary>
''' Loyalty search by product: the cards that bought an article whose code, reference or
''' description holds the text entered, with the purchase.
''' </summary>
Public Class frmFidelRechProduit
    Inherits frmBaseRech

    ''' <summary>
    ''' Search text; it is trimmed before each query and used both as a LIKE pattern and as an exact
    ''' article-id match.
    ''' </summary>
    Private tbProduit As New TextBox With {.Width = 200}

    Public Sub New()
        MyBase.New()
        Text = "Recherche fidélité par produit"
        ' The eight columns follow the order of the eight values selected in FillGrid, so adding
        ' or moving one means changing both.
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc("Carte", GetType(Integer)), New cGridColDesc("Nom", GetType(String)),
            New cGridColDesc("Prénom", GetType(String)), New cGridColDesc("Mobile", GetType(String)),
            New cGridColDesc("Date", GetType(Date), "d"), New cGridColDesc("Article", GetType(String)),
            New cGridColDesc("Quantité", GetType(Decimal), "N2"), New cGridColDesc("Prix vendu", GetType(Decimal), "N2")}
        ' Each row is a single purchase, and the grid shows no total row.
        hasTotalRow = False
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}
        pnl.Controls.Add(New Label With {.Text = "Produit (code, code-barre ou libellé) :", .AutoSize = True, .Margin = New Padding(3, 8, 3, 3)})
        pnl.Controls.Add(tbProduit)
        Controls.Add(pnl)
    End Sub

    ''' <summary>
    ''' Sets the window icon, then shows the base dialog.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        SetIcon(My.Resources.FidelRechEtend_16)
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function FillGrid() As Integer
        ' Wraps the text in % so it matches anywhere in the description, barcode or designation.
        ' The LEFT JOIN keeps purchases with no matching article, which can still be found by
        ' description. An empty box gives "%%", which matches every row with a non-null
        ' description. Newest purchases come first.
        Dim dt = QueryTable("SELECT f.id, f.nom, ISNULL(f.prenom, ''), ISNULL(f.mobile, ''), d.dateAchat, ISNULL(d.description, ''), d.quantite, ISNULL(d.pVendu, 0) " &
                            "FROM CarteFidelDetail d INNER JOIN CarteFidel f ON d.idCarteFidel = f.id LEFT JOIN Article a ON d.idArt = a.id " &
                            "WHERE f.idMag IN (@mags) AND (d.description LIKE @p OR a.codeB_EAN LIKE @p OR a.designation LIKE @p OR CAST(d.idArt AS VarChar(20)) = @code) ORDER BY d.dateAchat DESC",
                            "@mags", SelectedMagList(), "@p", "%" & tbProduit.Text.Trim & "%", "@code", tbProduit.Text.Trim)
        Return AddRows(fgResult, dt)
    End Function
End Class
