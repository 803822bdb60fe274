' Lists town-hall vouchers in a grid and turns the checked billable ones into customer credit
' invoices. ShowDialog sets write access and loads the town-hall combo before the base search form
' opens. FillGrid, an override of that base form, reads the vouchers with SQL and then filters
' them on dates in memory. CreateFactures walks the checked rows and calls
' CreateFactureFromBonMairie once per billable voucher, each call in its own data context, then
' reruns the search.
Imports System.Windows.Forms
Imports System.Linq
Imports System.Linq.Expressions
Imports System.Collections.Generic
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.Detail.ECaisse

Public Class frmBonMairie
    Inherits slBaseGrid.frmBaseRech

	''' <summary>
	''' Column indexes of the result grid. Each member's position must match the entry at the same
	''' index in myColList, and lastcol comes after the last real column.
	''' </summary>
	Private Enum coldef
		sel
		nomMag
		nomMairie
		numBon
		dateSaisie
		dateDernUtil
		montantInit
		montantRestant
		montantFacture
		isFacturable
		isCloture
		idBonMairie
		lastcol
	End Enum
	''' <summary>
	''' Column descriptions handed to the base grid form through ColList. The idBonMairie column, of
	''' type none, carries the voucher key that CreateFactures reads back.
	''' </summary>
	Private myColList As New List(Of cGridColDesc) From {
		New cGridColDesc("Sel", cGridColDesc.gridColType.chkbool, 4),
		New cGridColDesc("Magasin", cGridColDesc.gridColType.str),
		New cGridColDesc("Établissement", cGridColDesc.gridColType.str),
		New cGridColDesc("Numéro", cGridColDesc.gridColType.str),
		New cGridColDesc("Date saisie", cGridColDesc.gridColType.dt),
		New cGridColDesc("Date util.", cGridColDesc.gridColType.dt),
		New cGridColDesc("Initial", cGridColDesc.gridColType.money, 2),
		New cGridColDesc("Restant", cGridColDesc.gridColType.money, 2),
		New cGridColDesc("Facturé", cGridColDesc.gridColType.money, 2),
		New cGridColDesc("Facturable", cGridColDesc.gridColType.bool),
		New cGridColDesc("Clôturé", cGridColDesc.gridColType.bool),
		New cGridColDesc("idBonMairie", cGridColDesc.gridColType.none, 1)
		}

	Public Sub New()

		' Cet appel est requis par le concepteur.
		InitializeComponent()

		' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
		szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
		Me.hasTotalRow = True
		Me.fgAllowEdit = True
		Me.ColList = myColList

	End Sub

	''' <summary>
	''' Shadows the base ShowDialog so that the icon, the write access requirement and the town-hall
	''' list are all set before the dialog opens.
	''' </summary>
	Public Overloads Function ShowDialog() As DialogResult
		SetIcon(My.Resources.Caisse_Mairie_16)

		RequiredAccess = UserAccess.writ
		RefreshMairies()
		Return MyBase.ShowDialog()
	End Function

	Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
		MyBase.EnableActionButtons(enable)
	End Sub
	''' <summary>
	''' Fills cbMairie with the FournMag rows of type 3, showing raison_sociale and returning id as
	''' SelectedValue, which FillGrid uses as the town-hall filter.
	''' </summary>
	Private Sub RefreshMairies()
		Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
			Dim m = From c In dc.FournMags Where c.type = 3
			cbMairie.DisplayMember = "raison_sociale"
			cbMairie.ValueMember = "id"
			cbMairie.DataSource = From c In m Select c.id, c.raison_sociale
			cbMairie.RefreshCols()
		End Using
	End Sub
	''' <summary>
	''' The town-hall vouchers of the chosen stores (of the chosen town hall when one is chosen),
	''' entered, or last used, in the period unless chkAllDates is ticked; closed vouchers
	''' (nothing left) only with chkDisplayClotures. A voucher is billable while some of its use
	''' is not billed yet.
	''' </summary>
	Protected Overrides Function FillGrid() As Integer
		Dim sql As String = "SELECT m.raison_sociale, ISNULL(h.raison_sociale, ''), b.numero, b.dateSaisie, " &
			"(SELECT MAX(t.heure) FROM AvAc a INNER JOIN Ticket t ON t.id = a.idTicketUtil WHERE CHARINDEX('_' + CAST(a.id AS VarChar(10)) + '_', b.avoirs) > 0) AS dateUtil, " &
			"b.montantInitial, b.montantRestant, b.montantFacture, b.Id " &
			"FROM BonMairie b INNER JOIN FournMag m ON b.idMag = m.id LEFT JOIN FournMag h ON b.IdClientMairie = h.id " &
			"WHERE b.idMag IN (@mags)"
		If cbMairie.SelectedValue IsNot Nothing Then sql &= " AND b.IdClientMairie = @mairie"
		If Not chkDisplayClotures.Checked Then sql &= " AND b.montantRestant <> 0"
		' When no town hall is chosen, @mairie is still passed, as 0, but the SQL text does not
		' reference it.
		Dim dt = QueryTable(sql & " ORDER BY b.dateSaisie", "@mags", SelectedMagList(), "@mairie", CInt(If(cbMairie.SelectedValue, 0)))
		Dim n As Integer = 0
		For Each r As DataRow In dt.Rows
			' Column 4 is the latest ticket time among the AvAc records whose id appears as _id_
			' in b.avoirs, or null when none was used. A null date drops the row whenever a period
			' applies. For example, with a period of March, a voucher entered in February shows
			' only when rbPeriodeUtil is checked and the voucher was last used in March.
			If Not chkAllDates.Checked Then
				Dim d = If(rbPeriodeUtil.Checked, r(4), r(3))
				If IsDBNull(d) OrElse CDate(d).Date < ucDateSel.StartDate.Date OrElse CDate(d).Date > ucDateSel.EndDate.Date Then Continue For
			End If
			With fgResult.Rows.Add
				.Item(coldef.sel) = False
				.Item(coldef.nomMag) = r(0)
				.Item(coldef.nomMairie) = r(1)
				.Item(coldef.numBon) = r(2)
				.Item(coldef.dateSaisie) = r(3)
				.Item(coldef.dateDernUtil) = If(IsDBNull(r(4)), Nothing, r(4))
				.Item(coldef.montantInit) = r(5)
				.Item(coldef.montantRestant) = r(6)
				.Item(coldef.montantFacture) = r(7)
				' Billable while initial minus remaining minus billed stays positive. With initial
				' 100, remaining 30 and billed 50, 20 is left to bill, so the flag is true; with
				' billed 70 the result is 0, so it is false.
				.Item(coldef.isFacturable) = CDec(r(5)) - CDec(r(6)) - CDec(r(7)) > 0
				.Item(coldef.isCloture) = CDec(r(6)) = 0
				.Item(coldef.idBonMairie) = r(8)
			End With
			n += 1
		Next
		Return n
	End Function

	Protected Overrides Sub PostFillGrid()
	End Sub

	''' <summary>
	''' Each checked row adds one message line: the new invoice number, the error returned by
	''' CreateFactureFromBonMairie, or a note that the voucher is not billable. The dialog appears
	''' only if a line was added, and the search then reruns so that the amounts and flags are
	''' refreshed.
	''' </summary>
	Private Sub CreateFactures()
		Dim showMsg As New frmExtendedMessage
		Dim msg As String
		Dim newFactNum As String

		Dim status As New frmStatus
		status.Show("Création des factures")
		For Each r As Row In CheckedRows()
			If r(coldef.isFacturable) Then
				msg = Nothing
				newFactNum = CreateFactureFromBonMairie(r(coldef.idBonMairie), msg)
				' msg is non-empty only after a failure, because a successful creation sets it to
				' "".
				If Len(msg) Then
					showMsg.AddLine(msg, frmExtendedMessage.MessageLevel.warn)
				Else
					showMsg.AddLine(String.Format("La facture numéro {0} a été créée", newFactNum), frmExtendedMessage.MessageLevel.good)
				End If
			Else
				showMsg.AddLine(String.Format("Le bon {0} n'est pas facturable", r(coldef.numBon)), frmExtendedMessage.MessageLevel.good)
			End If

		Next
		status.Hide()
		If showMsg.HasMessage Then
			showMsg.ShowDialog("Creation des factures", "Résultat de la creation des factures")
		End If
		ProcessStartSearch()
	End Sub
	''' <summary>
	''' Builds one customer credit invoice (type 5) with one return (type 9) that holds a single
	''' free line for the amount used since the last billing, and marks the used AvAc entries in
	''' bon.avoirs as billed. Returns the invoice number with an empty error_str. On an exception it
	''' returns "" with a message, and the context is disposed without saving.
	''' </summary>
	Private Function CreateFactureFromBonMairie(ByVal idBon As Integer, ByRef error_str As String) As String
		Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
			Dim bon As BonMairie = (From c In dc.BonMairies Where c.Id = idBon).First
			Dim factureStr As String
			Dim articles As String()
			Dim numFact As String

			Try
				' bon.avoirs holds AvAc ids written as "_id_" and separated by ";", with "F"
				' appended once the entry is billed. FillGrid matches the same "_id_" form.
				articles = bon.avoirs.Split(";")
				factureStr = ""
				Dim f As New FactureAvoir
				f.dateFact = Now.Date
				f.type = 5 'avoir client
				f.etat = 0
				f.montantTVA2 = 0
				f.montantTVA3 = 0
				f.montantTVA4 = 0
				f.montantTVA5 = 0
				f.remise = 0
				f.escompte = 0
				f.taxePara = 0
				f.transportHT = 0
				f.transportTVA = 0
				f.tvaFixe = False

				Dim avoir As New LivraisonRetour
				avoir.FactureAvoir = f
				avoir.type = 9
				avoir.idMag = slCommun.defs.gIdDepot
				avoir.idFourn = bon.IdClientMairie
				avoir.pointe = 1
				avoir.comRetro = 1
				avoir.remise = 0
				avoir.totAtypique = 0

				avoir.obs = "Bon mairie: " & bon.numero & vbCrLf
				avoir.obs &= String.Format("Montant initial: {0:c}" & vbCrLf, bon.montantInitial)
				If bon.montantFacture <> 0 Then
					avoir.obs &= String.Format("Montant déjà facturé: {0}" & vbCrLf, bon.montantFacture)
				End If
				avoir.obs &= String.Format("Client: {0}. Tel: {1}" & vbCrLf, bon.nomClient, bon.telClient)
				factureStr = ""
				For Each a As String In articles
					' Entries that already carry F are skipped, so each use is detailed in only
					' one invoice. Used entries gain the suffix below, and that change to bon is
					' saved together with the invoice.
					If Not a.Contains("F") Then
						Dim idObj = CInt(a.Replace("_", ""))
						Dim avac = (From c In dc.AvAc Where c.id = idObj).First
						If avac.idTicketUtil.HasValue Then
							Dim t = (From c In dc.Tickets Where c.id = avac.idTicketUtil).First
							Dim ligne = From c In dc.TicketLignes Where c.idTicket = avac.idTicketUtil
							Dim descr As String, code As String, ref As String, dep As String, ray As String, fournName As String
							Dim fournRef As String, fournCode As String

							' After the loop, dateLivr holds the ticket time of the last used
							' entry processed.
							avoir.dateLivr = t.heure
							avoir.obs &= vbCrLf & String.Format("Détail des achats du {0}", t.heure) & vbCrLf
							For Each l In ligne
								dc.GetArtGeneralInfo(l.idArticle, descr, code, ref, dep, ray, fournName, fournRef, fournCode)
								avoir.obs &= String.Format("   {0} - {1} / {2} - {3} - {4:c} - {5:c}", l.idArticle, ref, descr, l.quantite, l.pVente / l.quantite, l.pVente) & vbCrLf
							Next
							bon.avoirs = bon.avoirs.Replace(String.Format("_{0}_", avac.id), String.Format("_{0}_F", avac.id))
						End If
					End If
				Next
				If factureStr.Length Then
					factureStr = "Détails:" & vbCrLf & "   Code  - Description    - Qtt. - P.V.U - P.V.T" & vbCrLf & factureStr
					avoir.obs &= vbCrLf & factureStr
				End If
				' Worked example: initial 100, remaining 30 and billed 50 give 20 on the line and
				' in f.montant. montantFacture then becomes 70, so the voucher stops being
				' billable until more of it is used.
				Dim montant As Decimal = CMoney(bon.montantInitial - bon.montantRestant - bon.montantFacture)
				Dim ligneLibre As New LigneLivrLibre
				ligneLibre.LivraisonRetour = avoir
				ligneLibre.libelle = "Utilisation bon mairie"
				ligneLibre.prix = montant
				ligneLibre.pa = montant
				ligneLibre.quantite = 1
				f.montant += montant
				f.qtt = 1
				bon.montantFacture = CMoney(bon.montantInitial - bon.montantRestant)
				If bon.montantRestant = 0 Then
					avoir.obs &= String.Format(vbCrLf & "Bon clôturé.", bon.montantRestant)
				Else
					avoir.obs &= String.Format(vbCrLf & "Montant restant: {0:c}", bon.montantRestant)
				End If
				' Treats the amount as tax-included at the base VAT rate. With a base of 0.2, an
				' amount of 120 gives 100 excluding tax and 20 in montantTVA1.
				f.montantHT = CMoney(f.montant / (1 + slCommun.defs.gTVAMgr.GetBaseTVA))
				f.montantTVA1 = f.montant - f.montantHT

				' The same number serves the invoice and, with the F_ prefix, the return.
				numFact = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.facture, slCommun.defs.gIdDepot)
				f.numero = numFact
				avoir.numero = "F_" & numFact
				' Only the invoice is inserted explicitly. The return and its line reach the
				' context through avoir.FactureAvoir and ligneLibre.LivraisonRetour. The changes to bon
				' are saved by the same SubmitChanges.
				dc.FactureAvoirs.InsertOnSubmit(f)
				dc.SubmitChanges()
				error_str = ""
				Return numFact
			Catch ex As Exception
				error_str = String.Format("Erreur de traitement du bon mairie {0}: {1}", bon.numero, ex.Message)
				Return ""
			End Try
		End Using
	End Function

	''' <summary>
	''' Ticks exactly the billable data rows and unticks all the others.
	''' </summary>
	Private Sub btSelectFacturable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSelectFacturable.Click
		For i As Integer = Me.firstDataRow To Me.lastDataRow
			fgResult(i, coldef.sel) = CBool(fgResult(i, coldef.isFacturable))
		Next
	End Sub

	Private Sub btCreationFacture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCreationFacture.Click
		If Not HasRowChecked() Then
			SyvozaMessage.Show("Vous devez cocher les lignes pour lesquelles créer une facture", "Bons de mairie")
		Else
			CreateFactures()

		End If
	End Sub

	''' <summary>
	''' FillGrid ignores the period while chkAllDates is ticked, so the date selector is disabled to
	''' match.
	''' </summary>
	Private Sub chkAllDates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllDates.CheckedChanged
		ucDateSel.Enabled = Not chkAllDates.Checked
	End Sub
End Class
