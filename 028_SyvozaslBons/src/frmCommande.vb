Imports Syvoza.slConnect.defs

''' <summary>
''' Entry of a document by its lines (code, quantity, price) for every TypeBon the ribbons pass:
''' supplier/internal/client orders, deliveries, returns, transfers, stock creation and exit,
''' invoices. Validation writes the document (cBonEntry), applies its stock, lets the subclass
''' save its invoice (ProcessSaveFacture/ProcessSaveFactureClient), logs and prints it.
''' </summary>
Public Class frmCommande

    ''' <summary>
    ''' Set by ShowDialog before InitDialog runs; the title, the party list, the numbering, the log
    ''' type and the print form all read it.
    ''' </summary>
    Protected typeDeBon As TypeBon
    ''' <summary>The saved documents (rows of DSSaisieBon, view BonLivr or BonCom).</summary>
    Protected rowsBon As New List(Of C1.Data.C1DataRow)
    ''' <summary>
    ''' Only set once cBonEntry.Save has returned inside a committed transaction; LoadRowsBon,
    ''' DeleteBon, WriteLog and PrintBon all use it afterwards.
    ''' </summary>
    Protected IdBon As Integer
    ''' <summary>
    ''' Kept in step with fgRecap: entry i of the list is grid row i + 1, row 0 being the header,
    ''' which is what the line removal relies on.
    ''' </summary>
    Protected lignes As New List(Of cBonEntry.Ligne)
    ''' <summary>
    ''' Nothing until LoadRowsBon runs after a save, hence the null check before its Update in
    ''' ProcessSave.
    ''' </summary>
    Protected DSSaisieBon As C1.Data.C1DataSet

    ''' <summary>
    ''' Column indexes of fgRecap; InitDialog sets the grid to exactly six columns to match these
    ''' members.
    ''' </summary>
    Public Enum colDefRecap
        code = 0
        designation
        quantite
        prixAchat
        total
        prixVente
    End Enum

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' typeDeBon has to be set before InitDialog, which picks the party list and its label from it.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal typeBon As TypeBon) As DialogResult
        typeDeBon = typeBon
        Me.Text = TitreBon(typeBon)
        InitDialog()
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Shared so other screens can title a document without opening this form; any type not listed
    ''' falls back to the generic title, which WriteLog then puts in the log text.
    ''' </summary>
    Public Shared Function TitreBon(ByVal typeBon As TypeBon) As String
        Select Case typeBon
            Case TypeBon.Commande : Return "Saisie de commande fournisseur"
            Case TypeBon.CommandeRetro : Return "Saisie de commande interne"
            Case TypeBon.CommandeClient : Return "Saisie de commande client"
            Case TypeBon.Livraison : Return "Saisie de livraison fournisseur"
            Case TypeBon.Retour : Return "Saisie de retour fournisseur"
            Case TypeBon.Retro : Return "Saisie de rétrocession"
            Case TypeBon.CreationStock : Return "Création de stock"
            Case TypeBon.SortieStock : Return "Sortie de stock"
            Case TypeBon.LivraisonClient : Return "Saisie de livraison client"
            Case TypeBon.RetourClient : Return "Saisie de retour client"
            Case TypeBon.Facture : Return "Saisie de facture fournisseur"
            Case TypeBon.FactureClient : Return "Saisie de facture client"
            Case Else : Return "Saisie de bon"
        End Select
    End Function

    ''' <summary>FournMag type (DestType) of the document's other party: supplier, client or store; -1 none.</summary>
    Public Shared Function TypeDest(ByVal typeBon As TypeBon) As Integer
        ' Example: Facture and Avoir are not listed and fall to the supplier case; -1 disables the
        ' party combo and lets ProcessSave skip the party check.
        Select Case typeBon
            Case TypeBon.CommandeClient, TypeBon.LivraisonClient, TypeBon.RetourClient, TypeBon.FactureClient, TypeBon.AvoirClient
                Return DestType.Client
            Case TypeBon.Retro, TypeBon.CommandeRetro
                Return DestType.Mag
            Case TypeBon.CreationStock, TypeBon.SortieStock
                Return -1
            Case Else
                Return DestType.Fourn
        End Select
    End Function

    Protected Overridable Sub InitDialog()
        dtpDate.Value = Today
        tbRemise.Value = 0D
        ' ToList runs both queries before the context is disposed at End Using, so the combos hold
        ' plain FournMag lists and no open connection.
        Using dc As New dcBonsDataContext(gDBConfigMgr.cxString)
            cbMag.DisplayMember = "raison_sociale" : cbMag.ValueMember = "id"
            cbMag.DataSource = (From f In dc.FournMags Where f.type = DestType.Mag Order By f.raison_sociale Select f).ToList()
            Dim td = TypeDest(typeDeBon)
            cbFourn.DisplayMember = "raison_sociale" : cbFourn.ValueMember = "id"
            cbFourn.DataSource = (From f In dc.FournMags Where f.type = td Order By f.raison_sociale Select f).ToList()
            ' With td = -1 the party combo is disabled, and ProcessSave then saves 0 as the party.
            cbFourn.Enabled = td <> -1
        End Using
        ' The same label is lower-cased into ProcessSave's message when no party is chosen.
        lblFournT.Text = If(TypeDest(typeDeBon) = DestType.Client, "Client", If(TypeDest(typeDeBon) = DestType.Mag, "Destinataire", "Fournisseur"))
        fgRecap.Cols.Count = 6
        ' Keeping only the header row restores the row-to-list alignment that lignes needs.
        fgRecap.Rows.Count = 1
        fgRecap(0, colDefRecap.code) = "Code" : fgRecap(0, colDefRecap.designation) = "Désignation" : fgRecap(0, colDefRecap.quantite) = "Quantité"
        fgRecap(0, colDefRecap.prixAchat) = "Prix achat" : fgRecap(0, colDefRecap.total) = "Total" : fgRecap(0, colDefRecap.prixVente) = "Prix vente"
        RefreshTotaux()
    End Sub

    ''' <summary>Adds a line; False when the code is unknown.</summary>
    Public Function AddLigne(ByVal code As String, ByVal qte As Decimal, ByVal pa As Decimal?) As Boolean
        ' FindArticle looks the code up for the selected store; Nothing means the code is unknown.
        Dim l = cBonEntry.FindArticle(code, CInt(cbMag.SelectedValue))
        ' A second lookup is made only when the workstation allows model assistance and the user
        ' created the model; a refused or cancelled creation leaves the line unknown.
        If l Is Nothing AndAlso MyPoste.AssistanceSaisieModeles AndAlso NewModele(code) Then l = cBonEntry.FindArticle(code, CInt(cbMag.SelectedValue))
        If l Is Nothing Then
            lblMissingArt.Text = "Article inconnu: " & code
            Return False
        End If
        lblMissingArt.Text = ""
        l.quantite = qte
        ' Without a typed price the line keeps the purchase price FindArticle gave it.
        If pa.HasValue Then l.prixAchat = pa.Value
        ' The list and the grid get the line together so that their indexes stay aligned.
        lignes.Add(l)
        Dim r = fgRecap.Rows.Add()
        r(colDefRecap.code) = l.code : r(colDefRecap.designation) = l.designation : r(colDefRecap.quantite) = l.quantite
        ' The grid's total is before discount; the discount is applied only to the sum in
        ' RefreshTotaux.
        r(colDefRecap.prixAchat) = l.prixAchat : r(colDefRecap.total) = l.prixAchat * l.quantite : r(colDefRecap.prixVente) = l.prixVente
        RefreshTotaux()
        Return True
    End Function

    ''' <summary>Assistance of the workstation option AssistanceSaisieModeles: an unknown code offers the creation of its model.</summary>
    Private Function NewModele(ByVal code As String) As Boolean
        ' Any answer other than Yes returns False without opening the model form.
        If SyvozaMessage.Show("Article inconnu: " & code & ". Créer le modèle ?", Me.Text, SyvozaMessageBoxButtons.YesNo) <> DialogResult.Yes Then Return False
        Using frm As New frmFicheModele
            Return frm.ShowDialog(code) = DialogResult.OK
        End Using
    End Function

    Protected Sub RefreshTotaux()
        Dim qte, tot, totPV As Decimal
        For Each l In lignes
            qte += l.quantite : tot += l.quantite * l.prixAchat : totPV += l.quantite * l.prixVente
        Next
        ' An empty or DBNull discount counts as 0; the screen value is a fraction, not a percent.
        Dim remise = CDec(If(tbRemise.Value Is Nothing OrElse IsDBNull(tbRemise.Value), 0D, tbRemise.Value))
        tot = tot * (1 - remise)
        lblQtt.Value = qte
        lblTotal.Value = tot
        lblTotalPAExp.Value = tot
        lblMarge.Value = If(tot <> 0, totPV / tot, 0D)
    End Sub

    Private Sub UcSaisieArt2_ArticleEntered(ByVal sender As Object, ByVal code As String, ByVal qte As Decimal, ByVal pa As Decimal?) Handles UcSaisieArt2.ArticleEntered
        AddLigne(code, qte, pa)
    End Sub

    Private Sub btSupprLigne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSupprLigne.Click
        ' Row is -1 with no selection and 0 on the header; both are rejected, and r - 1 is the
        ' matching index in lignes.
        Dim r = fgRecap.Row
        If r < 1 OrElse r > lignes.Count Then Exit Sub
        lignes.RemoveAt(r - 1)
        fgRecap.Rows.Remove(r)
        RefreshTotaux()
    End Sub

    ''' <summary>
    ''' Writes the document and everything that follows it; False when nothing was saved.
    ''' </summary>
    Public Function ProcessSave() As Boolean
        ' An empty note is refused before any transaction is opened.
        If lignes.Count = 0 Then
            SyvozaMessage.Show("Le bon ne contient aucune ligne.", Me.Text)
            Return False
        End If
        Dim idMag = CInt(cbMag.SelectedValue)
        ' A disabled combo (stock creation or exit) or no selection gives 0.
        Dim idFourn = If(cbFourn.Enabled AndAlso cbFourn.SelectedValue IsNot Nothing, CInt(cbFourn.SelectedValue), 0)
        If TypeDest(typeDeBon) <> -1 AndAlso idFourn = 0 Then
            SyvozaMessage.Show("Choisissez le " & lblFournT.Text.ToLower & ".", Me.Text)
            Return False
        End If
        Dim numero = tbNum.Text.Trim
        ' NumBon returns "" for types numbered elsewhere, so the number can still be empty here.
        If numero.Length = 0 Then numero = GetNumBon(idMag)
        ' The note stores its discount in percent.
        Dim remise = CDec(If(tbRemise.Value Is Nothing OrElse IsDBNull(tbRemise.Value), 0D, tbRemise.Value)) * 100
        ' Only cBonEntry.Save runs inside the transaction; an exception rolls it back and is
        ' rethrown to btValidTout_Click, which shows it and keeps the form open. The invoice, log
        ' and print steps run after the commit.
        gTxMgr.StartTransaction()
        Try
            IdBon = cBonEntry.Save(typeDeBon, idMag, idFourn, numero, CDate(dtpDate.Value), remise, tbObs.Text, lignes, False)
            gTxMgr.CommitTransaction()
        Catch
            gTxMgr.RollbackTransaction()
            Throw
        End Try
        ' The drawn number is shown so WriteLog's text carries it.
        tbNum.Value = numero
        ' rowsBon is reloaded from the committed document before the invoice steps, so they work
        ' on the saved rows.
        LoadRowsBon()
        Select Case typeDeBon
            Case TypeBon.Facture, TypeBon.Avoir
                ' When the invoice is not saved, DeleteBon removes the committed note with its
                ' stock and returns False, so the entry stays open with its lines.
                If Not ProcessSaveFacture() Then Return DeleteBon()
            Case TypeBon.FactureClient, TypeBon.AvoirClient
                If Not ProcessSaveFactureClient() Then Return DeleteBon()
        End Select
        ' Writes the changes made to DSSaisieBon rows after the save; with no changes nothing is
        ' sent.
        If DSSaisieBon IsNot Nothing AndAlso DSSaisieBon.HasChanges Then DSSaisieBon.Update()
        WriteLog()
        If chkPrintBon.Checked Then PrintBon()
        Return True
    End Function

    ''' <summary>The invoice was cancelled at its closing dialog: the note is deleted with the stock it moved; False, the entry keeps its lines.</summary>
    Private Function DeleteBon() As Boolean
        ' Runs outside the transaction of ProcessSave, which was already committed.
        Using cpe As New cProcExec("DeleteBL")
            cpe.AddParam("idBon", IdBon)
            cpe.AddParam("deleteStock", True)
            cpe.Exec()
        End Using
        ' Always False, so ProcessSave's Return DeleteBon() reports that nothing was kept.
        Return False
    End Function

    ''' <summary>rowsBon: the saved document, with its lines as child rows.</summary>
    Protected Sub LoadRowsBon()
        ' Orders are read through the BonCom view and every other type through BonLivr; IsCommande
        ' also selects the log type and the print form.
        Dim view = If(cBonEntry.IsCommande(typeDeBon), "BonCom", "BonLivr")
        ' A new dataset is built on every call, dropping the rows of a previous load.
        DSSaisieBon = New C1.Data.C1DataSet With {.DataLibrary = "slDataLibrary", .SchemaClassName = "Syvoza.slDataLibrary.DataClass", .DataSetDef = "DSSaisieBon", .Name = "DSSaisieBon"}
        Dim fc As New C1.Data.FilterConditions From {New C1.Data.FilterCondition(DSSaisieBon, view, "id = " & CStr(IdBon))}
        DSSaisieBon.Fill(fc, False)
        Dim dv As New C1.Data.C1DataView With {.DataSet = DSSaisieBon, .TableViewName = view}
        ' Cleared first so rowsBon holds only the rows of this fill.
        rowsBon.Clear()
        For i = 0 To dv.Count - 1
            rowsBon.Add(dv(i))
        Next
    End Sub

    ''' <summary>Number of a new document when none is typed.</summary>
    Protected Overridable Function GetNumBon(ByVal idMag As Integer) As String
        Return NumBon(typeDeBon, idMag)
    End Function

    ''' <summary>Next number of a new document of this TypeBon in the store idMag ("" for those numbered elsewhere).</summary>
    Public Shared Function NumBon(ByVal typeDeBon As TypeBon, ByVal idMag As Integer) As String
        ' Retour and RetourClient share the Retour sequence, CreationStock and SortieStock the
        ' CreationStock sequence; Livraison, the invoices and any other type get "", so their
        ' number has to be typed.
        Select Case typeDeBon
            Case TypeBon.Commande : Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Commande, idMag))
            Case TypeBon.CommandeRetro : Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.CommandeInterne, idMag))
            Case TypeBon.CommandeClient : Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.CommandeClient, idMag))
            Case TypeBon.Retour, TypeBon.RetourClient : Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Retour, idMag))
            Case TypeBon.Retro : Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Retrocession, idMag))
            Case TypeBon.CreationStock, TypeBon.SortieStock : Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.CreationStock, idMag))
            Case TypeBon.LivraisonClient : Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.LivraisonClient, idMag))
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>Supplier invoice of the saved lines (frmSaisieFact).</summary>
    Protected Overridable Function ProcessSaveFacture() As Boolean
        ' With no invoice to save, the note is kept.
        Return True
    End Function

    ''' <summary>Client invoice of the saved note (frmSaisieBonClient).</summary>
    Protected Overridable Function ProcessSaveFactureClient() As Boolean
        Return True
    End Function

    Protected Overridable Sub WriteLog()
        ' The log takes the discounted total and the quantity shown on screen; orders are logged
        ' as BC and every other type as BL, with the flag after IdBon True only for non-orders.
        Syvoza.slCommun.Utils.LogOperation(CInt(cbMag.SelectedValue), String.Format("Création {0} N°{1}", TitreBon(typeDeBon), tbNum.Text), CDbl(lblTotal.Value), CDec(lblQtt.Value),
                                           If(cBonEntry.IsCommande(typeDeBon), TypeOperation.BC, TypeOperation.BL), IdBon, Not cBonEntry.IsCommande(typeDeBon), False)
    End Sub

    ''' <summary>Opens the saved document for printing.</summary>
    Protected Overridable Sub PrintBon()
        ' Orders print through frmDetailBC, Retro through frmDetailBLInterne, every other type
        ' through frmDetailBL; with AutoPrintMode.Printer the detail form loads the document IdBon
        ' itself.
        Using frm As frmDetailBon = If(cBonEntry.IsCommande(typeDeBon), CType(New frmDetailBC, frmDetailBon), If(typeDeBon = TypeBon.Retro, CType(New frmDetailBLInterne, frmDetailBon), New frmDetailBL))
            frm.ShowDialog(IdBon, Syvoza.slBaseGrid.defs.AutoPrintMode.Printer)
        End Using
    End Sub

    Private Sub btValidTout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btValidTout.Click
        Try
            ' The form closes with OK only when ProcessSave reports a save; a False keeps it open
            ' for correction.
            If ProcessSave() Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            SyvozaMessage.Show(ex.Message, Me.Text)
        End Try
    End Sub

    Private Sub tbRemise_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbRemise.ValueChanged
        RefreshTotaux()
    End Sub

End Class
