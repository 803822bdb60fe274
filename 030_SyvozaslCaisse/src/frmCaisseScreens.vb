Imports Syvoza.slCommun
''' <summary>
''' Closing preparation of a register: the recap of its payments, the counted cash; Valider
''' closes the register (procedure ClotureCaisse) and returns OK.
''' </summary>
Public Class frmPrepareCloture
    Inherits frmCaisseListe

    ''' <summary>
    ''' Register to close, set by the ShowDialog overload or by IdCaisseACloturer before the grid
    ''' loads.
    ''' </summary>
    Private idCaisse As Integer
    Private lblEspeces As New Label With {.Text = "Espèces comptées :", .Location = New Point(10, 12), .Size = New Size(120, 20)}
    Private tbEspeces As New TextBox With {.Name = "tbEspeces", .Location = New Point(132, 9), .Size = New Size(100, 22), .TabIndex = 0}
    Private lblCommentaire As New Label With {.Text = "Commentaire :", .Location = New Point(245, 12), .Size = New Size(90, 20)}
    Private tbCommentaire As New TextBox With {.Name = "tbCommentaire", .Location = New Point(337, 9), .Size = New Size(300, 22), .TabIndex = 1}

    Public Sub New()
        MyBase.New("Préparation de la clôture", False)
        ' The period controls are replaced by the cash and comment fields, and the panel is shown
        ' even though no period was asked for.
        pnlFiltre.Controls.Clear()
        pnlFiltre.Controls.AddRange(New Control() {lblEspeces, tbEspeces, lblCommentaire, tbCommentaire})
        pnlFiltre.Visible = True
        ' Setting Text runs the base TextChanged handler, which widens the button to the left.
        btValider.Text = "Clôturer"
        btValider.Visible = True
    End Sub

    Public Overloads Function ShowDialog(ByVal idCaisse As Integer) As DialogResult
        Me.idCaisse = idCaisse
        Return MyBase.ShowDialog()
    End Function

    Public Property IdCaisseACloturer As Integer
        Get
            Return idCaisse
        End Get
        Set(value As Integer)
            idCaisse = value
        End Set
    End Property

    Protected Overrides Function LoadData() As DataTable
        Dim t As New DataTable
        t.Columns.Add("Règlement")
        t.Columns.Add("Montant", GetType(Decimal))
        Dim nb As Integer
        ' The rows are the recap lines: "Total des ventes" first, then one per payment type. The
        ' ticket count is not shown. A register id of 0 or below gives an empty grid.
        For Each l As KeyValuePair(Of String, Decimal) In New cBaseCaisseRecap(idCaisse).GetRecapLines(idCaisse, nb)
            t.Rows.Add(l.Key, l.Value)
        Next
        Return t
    End Function

    ''' <summary>Closes the register with the counted cash and the comment.</summary>
    Public Sub Cloturer(ByVal especes As Decimal, ByVal commentaire As String)
        Using pe As New slConnect.cProcExec("ClotureCaisse")
            pe.AddParam("idCaisse", idCaisse)
            pe.AddParam("espBillets", especes)
            pe.AddParam("commentaire", commentaire)
            pe.Exec()
        End Using
    End Sub

    Protected Overrides Sub OnValider()
        Dim especes As Decimal
        ' Text that does not parse under the current culture leaves especes at 0, and the closing
        ' still goes ahead with 0.
        Decimal.TryParse(tbEspeces.Text, especes)
        ' Answering anything but Yes leaves the dialog open and the register untouched.
        If SyvozaMessage.Show("Clôturer la caisse ? Plus aucune vente ne pourra y être saisie.", Text, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Cloturer(especes, tbCommentaire.Text)
        ' Reached only if the procedure did not throw, so OK means the register was closed.
        DialogResult = DialogResult.OK
    End Sub

End Class

''' <summary>Objectives of the register: the day's sales against the shop's objective (table Objectif), which may be set.</summary>
Public Class frmCaisseZoom
    Inherits frmCaisseListe

    Private idCaisse As Integer
    Private canEdit As Boolean

    Public Sub New()
        MyBase.New("Objectifs", False)
        btValider.Text = "Fixer l'objectif"
    End Sub

    Public Overloads Function ShowDialog(ByVal idCaisse As Integer, ByVal canEdit As Boolean) As DialogResult
        Me.idCaisse = idCaisse
        Me.canEdit = canEdit
        ' The button shows only for users allowed to edit, and must be set before the dialog
        ' opens.
        btValider.Visible = canEdit
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function LoadData() As DataTable
        ' One row for the register: the sum of its tickets and the shop's objectives for that
        ' date, each 0 when there are none. For example, tickets of 120 and 80 give Ventes 200. An
        ' unknown id gives no row.
        Return Query("SELECT c.[date] AS [Date], ISNULL((SELECT SUM(t.montant) FROM dbo.Ticket t WHERE t.idCaisse = c.id), 0) AS Ventes, ISNULL((SELECT SUM(o.montant) FROM dbo.Objectif o WHERE o.idMag = c.idMag AND o.[date] = c.[date]), 0) AS Objectif FROM dbo.Caisse c WHERE c.id = @id",
                     "@id", idCaisse)
    End Function

    Protected Overrides Sub OnValider()
        Dim s As String = cTools.GetInput("Objectif du jour", 12)
        Dim montant As Decimal
        ' Cancelling the input (Nothing) or typing a non-number leaves the objective unchanged.
        If s Is Nothing OrElse Not Decimal.TryParse(s, montant) Then Exit Sub
        Using pe As New slConnect.cProcExec("SetObjectifCaisse")
            pe.AddParam("idCaisse", idCaisse)
            pe.AddParam("montant", montant)
            pe.Exec()
        End Using
        ' Reloads the grid so the new objective shows.
        RefreshData()
    End Sub

End Class

''' <summary>Services (special articles sold to be done later), open or closed; Valider closes the selected one.</summary>
Public Class frmRechService
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Services", True)
        btValider.Text = "Clôturer le service"
        btValider.Visible = True
    End Sub

    Protected Overrides Function LoadData() As DataTable
        ' Services are filtered and sorted by their deposit date, whether closed or not.
        Return Query("SELECT s.id AS [N°], s.dateDepot AS [Date], s.idTicket AS Ticket, s.libelle AS Service, s.montant AS Montant, s.closed AS [Clôturé], s.dateCloture AS [Date clôture] FROM dbo.Service s WHERE s.dateDepot >= @debut AND s.dateDepot < @fin ORDER BY s.dateDepot DESC",
                     "@debut", DateDebut, "@fin", DateFin.AddDays(1))
    End Function

    Protected Overrides Sub OnValider()
        Dim r As DataRow = SelectedRow
        If r Is Nothing Then Exit Sub
        ' The shared manager of special articles is created on first use.
        If gArtSpecialDataMgr Is Nothing Then gArtSpecialDataMgr = New cArticleSpecialMgr
        ' The service id comes from the grid's "N°" column.
        gArtSpecialDataMgr.ClotureService(CInt(r("N°")), True)
        RefreshData()
    End Sub

End Class

''' <summary>Special articles sold (services, deposits, gift cards: ticket lines with a special type).</summary>
Public Class frmRechArtSpec
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Articles spéciaux", True)
    End Sub

    Protected Overrides Function LoadData() As DataTable
        ' Only ticket lines with a non-zero typeSpecial are listed, filtered by ticket time over
        ' whole days.
        Return Query("SELECT t.heure AS [Date], t.id AS Ticket, l.typeSpecial AS [Type], l.quantite AS [Qté], l.pVente AS Montant, t.obs AS Observations FROM dbo.TicketLigne l INNER JOIN dbo.Ticket t ON t.id = l.idTicket WHERE l.typeSpecial <> 0 AND t.heure >= @debut AND t.heure < @fin ORDER BY t.heure DESC",
                     "@debut", DateDebut, "@fin", DateFin.AddDays(1))
    End Function

End Class

''' <summary>Articles sold over a period in this shop, by article.</summary>
Public Class frmArticlesVendus
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Articles vendus", True)
        ' Today only by default, since DateFin also starts as today.
        DateDebut = Now.Date
    End Sub

    Protected Overrides Function LoadData() As DataTable
        ' Filtered on the register's date with <= @fin. The LEFT JOIN keeps lines whose article is
        ' not found, with an empty code and designation. There is one row per article, with
        ' quantities and amounts summed.
        Return Query("SELECT l.idArticle AS Article, a.codeB_EAN AS [Code barre], a.designation AS [Désignation], SUM(l.quantite) AS [Qté], SUM(l.pVente) AS Montant FROM dbo.TicketLigne l INNER JOIN dbo.Ticket t ON t.id = l.idTicket INNER JOIN dbo.Caisse c ON c.id = t.idCaisse LEFT JOIN dbo.Article a ON a.id = l.idArticle WHERE c.idMag = @idMag AND c.[date] >= @debut AND c.[date] <= @fin GROUP BY l.idArticle, a.codeB_EAN, a.designation ORDER BY l.idArticle",
                     "@idMag", slBase.defs.MyPoste.IdMag, "@debut", DateDebut, "@fin", DateFin)
    End Function

End Class

''' <summary>Dashboard: sales per day and shop over a period (cancelled tickets left out), with the objectives.</summary>
Public Class frmCaisseTB
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Tableau de bord", True)
    End Sub

    ''' <summary>The dashboard needs the right to see the till's figures (the level may be changed once).</summary>
    Public Function CheckRightsBeforeShow() As Boolean
        ' Without a rights object the dashboard opens freely.
        If slBase.defs.gAccessRights Is Nothing Then Return True
        If slBase.defs.gAccessRights.HasAccess(UserAccess.AdminSysteme) Then Return True
        ' The user gets one chance to raise their level, then the right is checked again.
        slBase.defs.gAccessRights.ChangeLevel()
        Return slBase.defs.gAccessRights.HasAccess(UserAccess.AdminSysteme)
    End Function

    Protected Overrides Function LoadData() As DataTable
        ' The cancelled test sits in the join, not in WHERE, so a register with only cancelled
        ' tickets still shows, with 0 tickets (COUNT(t.id) skips nulls) and 0 sales. Grouping by
        ' c.id gives one row per register, each with the shop's full objective for that day.
        Return Query("SELECT c.[date] AS [Date], f.raison_sociale AS Magasin, COUNT(t.id) AS Tickets, ISNULL(SUM(t.montant), 0) AS Ventes, ISNULL((SELECT SUM(o.montant) FROM dbo.Objectif o WHERE o.idMag = c.idMag AND o.[date] = c.[date]), 0) AS Objectif FROM dbo.Caisse c LEFT JOIN dbo.Ticket t ON t.idCaisse = c.id AND (ISNULL(t.optionTicket, 0) & @annule) = 0 LEFT JOIN dbo.FournMag f ON f.id = c.idMag WHERE c.[date] >= @debut AND c.[date] <= @fin GROUP BY c.id, c.[date], c.idMag, f.raison_sociale ORDER BY c.[date] DESC",
                     "@debut", DateDebut, "@fin", DateFin, "@annule", CInt(TicketOptions.Annule))
    End Function

End Class

''' <summary>Registers of a period with their sales (cancelled tickets left out) and state (back office).</summary>
Public Class frmCaisseStat
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Statistiques des caisses", True)
    End Sub

    Protected Overrides Function LoadData() As DataTable
        ' Subqueries rather than a join give one row per register. Both of them leave out tickets
        ' whose optionTicket has the Annule bit.
        Return Query("SELECT c.id AS Caisse, c.[date] AS [Date], f.raison_sociale AS Magasin, c.closed AS [Clôturée], (SELECT COUNT(*) FROM dbo.Ticket t WHERE t.idCaisse = c.id AND (ISNULL(t.optionTicket, 0) & @annule) = 0) AS Tickets, ISNULL((SELECT SUM(t.montant) FROM dbo.Ticket t WHERE t.idCaisse = c.id AND (ISNULL(t.optionTicket, 0) & @annule) = 0), 0) AS Ventes FROM dbo.Caisse c LEFT JOIN dbo.FournMag f ON f.id = c.idMag WHERE c.[date] >= @debut AND c.[date] <= @fin ORDER BY c.[date] DESC, c.id",
                     "@debut", DateDebut, "@fin", DateFin, "@annule", CInt(TicketOptions.Annule))
    End Function

End Class

''' <summary>Deferred cheques (payments of type Différé) of a period, by their date.</summary>
Public Class frmEchChqDiff
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Échéancier des chèques différés", True)
    End Sub

    Protected Overrides Function LoadData() As DataTable
        ' The period filters and sorts by the sale time, while the due date (r.date) is only
        ' shown.
        Return Query("SELECT r.[date] AS [Échéance], t.heure AS [Date vente], t.id AS Ticket, t.nomClient AS Client, r.libelle AS [N° chèque], r.montant AS Montant FROM dbo.TicketReglement r INNER JOIN dbo.Ticket t ON t.id = r.idTicket WHERE r.idTypeRegl = @type AND t.heure >= @debut AND t.heure < @fin ORDER BY t.heure",
                     "@type", CInt(TypeRegl.Differe), "@debut", DateDebut, "@fin", DateFin.AddDays(1))
    End Function

End Class

''' <summary>Tickets of the shop over a period; Valider prints the selected one again.</summary>
Public Class frmVentesPrint
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Liste des tickets", True)
        ' Today only by default.
        DateDebut = Now.Date
        btValider.Text = "Réimprimer"
        btValider.Visible = True
    End Sub

    Protected Overrides Function LoadData() As DataTable
        Return Query("SELECT t.id AS Ticket, t.heure AS [Heure], v.nom AS Vendeur, t.nomClient AS Client, t.montant AS Montant FROM dbo.Ticket t INNER JOIN dbo.Caisse c ON c.id = t.idCaisse LEFT JOIN dbo.Vendeur v ON v.id = t.idVendeur WHERE c.idMag = @idMag AND t.heure >= @debut AND t.heure < @fin ORDER BY t.heure DESC",
                     "@idMag", slBase.defs.MyPoste.IdMag, "@debut", DateDebut, "@fin", DateFin.AddDays(1))
    End Function

    ''' <summary>Prints a saved ticket again from its lines and payments.</summary>
    Public Shared Sub PrintTicket(ByVal idTicket As Integer)
        ' An unknown ticket prints nothing.
        Dim head As DataTable = Query("SELECT t.heure, t.montant, t.nomClient, v.nom FROM dbo.Ticket t LEFT JOIN dbo.Vendeur v ON v.id = t.idVendeur WHERE t.id = @id", "@id", idTicket)
        If head.Rows.Count = 0 Then Exit Sub
        Dim lignes As DataTable = Query("SELECT l.idArticle, l.quantite, l.pVente, l.remise, l.TVA, ISNULL(a.designation, '') AS designation FROM dbo.TicketLigne l LEFT JOIN dbo.Article a ON a.id = l.idArticle WHERE l.idTicket = @id ORDER BY l.id", "@id", idTicket)
        Dim regls As DataTable = Query("SELECT idTypeRegl, montant, ISNULL(libelle, '') AS libelle FROM dbo.TicketReglement WHERE idTicket = @id ORDER BY id", "@id", idTicket)
        Dim getLine As GetTicketLine = Function(line As Integer, ByRef idArt As Long, ByRef catStr As String, ByRef sCatStr As String, ByRef modStr As String, ByRef fournStr As String, ByRef coulStr As String, ByRef tailStr As String, ByRef qte As Double, ByRef pv As Double, ByRef pvUnit As Double, ByRef remise As Double, ByRef motifRemise As String, ByRef txTVA As Double) As Boolean
                                           If line >= lignes.Rows.Count Then Return False
                                           Dim r As DataRow = lignes.Rows(line)
                                           idArt = CLng(r("idArticle")) : modStr = CStr(r("designation")) : qte = CDbl(r("quantite"))
                                           ' pVente is read as the line amount after discount, so
                                           ' the unit price is rebuilt. For example, pVente 45,
                                           ' remise 5 and qte 2 give pv 25, printed as 2 × 25.00 =
                                           ' 50.00, then -5.00. A quantity of 0 gives pv 0.
                                           pv = If(qte = 0, 0, (CDbl(r("pVente")) + CDbl(r("remise"))) / qte) : pvUnit = pv : remise = CDbl(r("remise")) : txTVA = CDbl(r("TVA"))
                                           Return True
                                       End Function
        ' Returns 0 to go on and -1 past the last payment. The label is the type's label and the
        ' payment's libelle, trimmed when the libelle is empty.
        Dim getRegl As GetTicketRegl = Function(tp As cTicketPrinter, line As Integer, ByRef mode As String, ByRef montant As Double) As Integer
                                           If line >= regls.Rows.Count Then Return -1
                                           mode = (cBaseCaisseRecap.TypeReglLabel(CType(CInt(regls.Rows(line)("idTypeRegl")), TypeRegl)) & " " & CStr(regls.Rows(line)("libelle"))).Trim
                                           montant = CDbl(regls.Rows(line)("montant"))
                                           Return 0
                                       End Function
        Using vp As New cVentePrint(getLine, getRegl)
            Dim h As DataRow = head.Rows(0)
            ' Only these fields are set. The reprint has no invoice block, global discount, gift
            ' mode or change line.
            vp.dateStr = CDate(h("heure")).ToShortDateString
            vp.timeStr = CDate(h("heure")).ToShortTimeString
            vp.numTicket = idTicket
            vp.total = CDbl(h("montant"))
            vp.vendeur = If(IsDBNull(h("nom")), "", CStr(h("nom")))
            vp.client = If(IsDBNull(h("nomClient")), "", CStr(h("nomClient")))
            vp.Print()
        End Using
    End Sub

    Protected Overrides Sub OnValider()
        Dim r As DataRow = SelectedRow
        If r IsNot Nothing Then PrintTicket(CInt(r("Ticket")))
    End Sub

End Class

''' <summary>The sellers of the shop: name, first name, password (time clock), active. Valider saves them.</summary>
Public Class frmVendeurs
    Inherits frmCaisseListe

    ''' <summary>
    ''' Kept from LoadData to OnValider, because Update needs the commands built for this adapter.
    ''' </summary>
    Private adapter As SqlClient.SqlDataAdapter

    Public Sub New()
        MyBase.New("Vendeurs", False)
        grid.ReadOnly = False
        btValider.Visible = True
    End Sub

    Protected Overrides Function LoadData() As DataTable
        Dim t As New DataTable("Vendeur")
        ' Unlike the sellers list of cVendeurMgr, inactive sellers are listed too, so they can be
        ' switched back on.
        adapter = New SqlClient.SqlDataAdapter("SELECT id, nom, prenom, [password], actif, idMag FROM dbo.Vendeur WHERE idMag = @idMag OR idMag = 0 ORDER BY nom",
                                               New SqlClient.SqlConnection(slConnect.defs.gDBConfigMgr.cxString))
        adapter.SelectCommand.Parameters.AddWithValue("@idMag", slBase.defs.MyPoste.IdMag)
        ' The command builder gives the adapter the insert, update and delete commands generated
        ' from the SELECT.
        Dim cb As New SqlClient.SqlCommandBuilder(adapter)
        adapter.Fill(t)
        t.Columns("id").ReadOnly = True
        ' A new row gets the shop of this workstation and starts active.
        t.Columns("idMag").DefaultValue = slBase.defs.MyPoste.IdMag
        t.Columns("actif").DefaultValue = True
        ' A new seller is typed into a blank row of the table, and another follows once it is named: Mono's grid
        ' loses the row that it adds itself (AllowUserToAddRows) when its cell is left.
        t.Rows.Add(t.NewRow())
        AddHandler t.ColumnChanged, Sub(sender As Object, e As DataColumnChangeEventArgs)
                                        ' Only giving a name to the last row adds a new blank row;
                                        ' clearing a name (DBNull) does not.
                                        If e.Column.ColumnName = "nom" AndAlso e.Row Is t.Rows(t.Rows.Count - 1) AndAlso Not IsDBNull(e.ProposedValue) Then t.Rows.Add(t.NewRow())
                                    End Sub
        Return t
    End Function

    Protected Overrides Sub OnValider()
        grid.EndEdit()
        ' The grid ends the cell; the row being typed is ended through its binding, or Update would see it unchanged.
        grid.BindingContext(Rows).EndCurrentEdit()
        ' The blank row left for a new seller is no seller.
        For Each r As DataRow In Rows.Select("nom IS NULL", "", DataViewRowState.Added)
            r.Delete()
        Next
        ' The adapter opens its own connection to send the inserts, updates and deletes.
        adapter.Update(Rows)
        ' The shared sellers list is read again, so other screens see the changes.
        If gVendeurMgr IsNot Nothing Then gVendeurMgr.RefreshData()
        DialogResult = DialogResult.OK
    End Sub

End Class

''' <summary>Time clock of a period: the clockings of the sellers with their observation, which may be written.</summary>
Public Class frmObsPointeuse
    Inherits frmCaisseListe

    Public Sub New()
        MyBase.New("Observations de la pointeuse", True)
        ' Covers the last 7 days by default.
        DateDebut = Now.Date.AddDays(-7)
        btValider.Text = "Observation"
        btValider.Visible = True
    End Sub

    Protected Overrides Function LoadData() As DataTable
        ' The CASE gives the labels of typePointage 1 (Arrivee) and 2 (Depart); any other value
        ' shows empty.
        Return Query("SELECT p.id AS [N°], p.evtDate AS [Date], v.nom AS Vendeur, CASE p.evtType WHEN 1 THEN 'Arrivée' WHEN 2 THEN 'Départ' ELSE '' END AS [Pointage], p.evt AS Observation FROM dbo.Pointeuse p LEFT JOIN dbo.Vendeur v ON v.id = p.idVendeur WHERE p.evtMag = @idMag AND p.evtDate >= @debut AND p.evtDate < @fin ORDER BY p.evtDate DESC",
                     "@idMag", slBase.defs.MyPoste.IdMag, "@debut", DateDebut, "@fin", DateFin.AddDays(1))
    End Function

    Protected Overrides Sub OnValider()
        Dim r As DataRow = SelectedRow
        If r Is Nothing Then Exit Sub
        Dim s As String = cTools.GetInput("Observation", 255)
        ' Cancelling the input (Nothing) leaves the observation unchanged.
        If s Is Nothing Then Exit Sub
        Exec("UPDATE dbo.Pointeuse SET evt = @evt WHERE id = @id", "@evt", s, "@id", CInt(r("N°")))
        RefreshData()
    End Sub

End Class
