Imports Syvoza.slBaseGrid

''' <summary>
''' Cancelled sales: the tickets of the chosen stores whose options carry TicketOptions.Annule,
''' latest first.
''' </summary>
Public Class frmVentesAnnulees
    Inherits frmBaseRech

    Public Sub New()
        MyBase.New()
        Text = "Ventes annulées"
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc("Date", GetType(Date), "g"), New cGridColDesc("Magasin", GetType(String)),
            New cGridColDesc("Ticket", GetType(Integer)), New cGridColDesc("Vendeur", GetType(String)),
            New cGridColDesc("Client", GetType(String)), New cGridColDesc("Montant", GetType(Decimal), "N2"),
            New cGridColDesc("Observations", GetType(String))}
        hasTotalRow = False
    End Sub

    Public Overloads Function ShowDialog() As DialogResult
        ' The icon and the required access are set before the base ShowDialog runs.
        SetIcon(My.Resources.Caisse_Remises_16)
        RequiredAccess = UserAccess.acCaisses
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function FillGrid() As Integer
        ' The store comes from the till (Caisse) the ticket was made on. The bitwise AND keeps any
        ' ticket whose options include the Annule bit, whatever its other bits are. A null
        ' optionTicket counts as 0 and is left out. A ticket with no seller still shows, with an
        ' empty name.
        Dim dt = QueryTable("SELECT t.heure, m.raison_sociale, t.id, ISNULL(v.nom, ''), ISNULL(t.nomClient, ''), t.montant, ISNULL(t.obs, '') " &
                            "FROM Ticket t INNER JOIN Caisse c ON t.idCaisse = c.id INNER JOIN FournMag m ON c.idMag = m.id " &
                            "LEFT JOIN Vendeur v ON t.idVendeur = v.id " &
                            "WHERE c.idMag IN (@mags) AND (ISNULL(t.optionTicket, 0) & @annule) <> 0 ORDER BY t.heure DESC",
                            "@mags", SelectedMagList(), "@annule", CInt(TicketOptions.Annule))
        Return AddRows(fgResult, dt)
    End Function
End Class
