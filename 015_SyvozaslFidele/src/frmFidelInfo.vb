' Shows one loyalty card's details and purchase history in a dialog, and prints a proof of
' purchase for a selected purchase line. The caller must call PrepareData before the form loads,
' because the Load handler, the GetClient properties, RefreshInfo and the printing routines all
' read _currentClient and cFidel. PrepareData goes through CheckFidel to find the card, then fills
' the grid and runs the loyalty computation. The text boxes are bound to the card record held by
' the shared data context db, so editing the client reloads that record and rebinds. Each grid row
' is one purchase laid out by colDef, with the record id and complement text kept in hidden
' columns.
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun.defs
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports System.Math
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun.cFournMagInfo
Imports Syvoza.slCommun.CGridPrinter

Public Class frmFidelInfo
    Inherits Syvoza.slBase.frmBaseDlg
    ''' <summary>
    ''' Loyalty scheme handed in by PrepareData; RefreshInfo reads its discount and formula, so it
    ''' must be set before the form loads.
    ''' </summary>
    Private cFidel As ucBaseFidel
    ''' <summary>
    ''' Card record set by CheckFidel; it stays Nothing until then, so the GetClient properties need
    ''' a successful CheckFidel first.
    ''' </summary>
    Private _currentClient As CarteFidel
    ''' <summary>
    ''' A single data context for the form's life, so CheckFidel, PrepareData, the refresh after
    ''' editing and DeleteFidel all work on the same tracked record.
    ''' </summary>
    Private db As New dcFidelDataContext(gDBConfigMgr.cxString)
    Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Each member's value is used directly as a fgDetail column index, so reordering the members
    ''' changes which column every field is written to.
    ''' </summary>
    Private Enum colDef
        dateAchat
        idArt
        desc
        hasComplement
        qte
        prixVente
        prixVendu
        utilise
        depasse
        remise
        critereBloque
        vendeur
        magasin
        id
        complement
        lastcol
    End Enum

    ReadOnly Property GetClientId As Integer
        Get
            Return _currentClient.id
        End Get
    End Property
    ReadOnly Property GetClientName As String
        Get
            ' Title from the intitule code, then the first and last names as shown in the bound
            ' boxes, joined by single spaces; an empty name still leaves its space.
            Return Syvoza.slCommun.Utils.GetIntitule(_currentClient.intitule) & " " & tbPrenom.Text & " " & tbNom.Text
        End Get
    End Property
    ReadOnly Property GetClientPhone As String
        Get
            ' The mobile number wins over the landline; an empty string is returned when neither
            ' is set.
            If Not String.IsNullOrEmpty(_currentClient.mobile) Then
                Return _currentClient.mobile
            ElseIf Not String.IsNullOrEmpty(_currentClient.tel) Then
                Return _currentClient.tel
            Else
                Return ""
            End If
        End Get
    End Property
    ReadOnly Property GetClientMail As String
        Get
            Return tbMail.Text
        End Get
    End Property
    Private Sub frmFidelInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These columns hold values for lookups only; the double-click handler reads the
        ' complement from its hidden column.
        fgDetail.Cols(colDef.id).Visible = False
        fgDetail.Cols(colDef.complement).Visible = False
        If MyPoste.IsCaisse Then
            ' Deleting a card is not offered at till stations.
            btDelete.Visible = False
        End If
        ' Image map for the complement column: a True cell shows the info icon and a False cell
        ' shows nothing.
        Dim dic As New Hashtable
        dic.Add(False, Nothing)
        dic.Add(True, My.Resources.info_16)

        Dim colComplement As Column = fgDetail.Cols(colDef.hasComplement)
        ' The complement column is only shown under the IsTelbeRo configuration.
        If gDBConfigMgr.IsTelbeRo = False Then
            colComplement.Visible = False
        Else
            colComplement.ImageMap = dic
            colComplement.ImageAndText = False
            colComplement.ImageAlign = ImageAlignEnum.CenterCenter
        End If

        ' Binding needs _currentClient, which PrepareData has already loaded.
        BindControls()

        RefreshInfo()
        ' The purchase-voucher button appears only when the card has vouchers.
        btBonsAchat.Visible = cBonAchatMgr.FidelHasBons(GetClientId)

        Me.SetIcon(My.Resources.Fidel_16)
    End Sub
    Private Sub BindControls()
        ' bindings
        tbNom.DataBindings.Clear()
        ' Each control's bindings are cleared before adding, since BindControls runs again after
        ' editing and a second binding on the same property would raise an error.
        tbNom.DataBindings.Add(New Binding("Text", _currentClient, "nom"))
        tbPrenom.DataBindings.Clear()
        tbPrenom.DataBindings.Add(New Binding("Text", _currentClient, "prenom"))
        tbAdresse.DataBindings.Clear()
        tbAdresse.DataBindings.Add(New Binding("Text", _currentClient, "adr"))
        tbCodePostal.DataBindings.Clear()
        tbCodePostal.DataBindings.Add(New Binding("Text", _currentClient, "cp"))
        tbVille.DataBindings.Clear()
        tbVille.DataBindings.Add(New Binding("Text", _currentClient, "ville"))
        tbMail.DataBindings.Clear()
        tbMail.DataBindings.Add(New Binding("Text", _currentClient, "email"))
        tbObs.DataBindings.Clear()
        tbObs.DataBindings.Add(New Binding("Text", _currentClient, "observations"))
        tbDateCrea.DataBindings.Clear()
        tbDateCrea.DataBindings.Add(New Binding("Value", _currentClient, "dateCreation"))
        lblCATotal.DataBindings.Clear()
        lblCATotal.DataBindings.Add(New Binding("Value", _currentClient, "totMontant"))
        lblTotArticles.DataBindings.Clear()
        lblTotArticles.DataBindings.Add(New Binding("Value", _currentClient, "nbrArticles"))
        lblPassageTot.DataBindings.Clear()
        lblPassageTot.DataBindings.Add(New Binding("Value", _currentClient, "nbrPassages"))
    End Sub
    Private Sub RefreshInfo()
        ' Window title is the card id, followed by the internal number in brackets when one is
        ' set, e.g. card 125 with internal number A7 ends in "125 (A7)".
        Me.Text = My.Resources.TxtCarteDeFideliteN & GetClientId
        If Not String.IsNullOrEmpty(_currentClient.numInterne) Then
            Me.Text &= String.Format(" ({0})", _currentClient.numInterne)
        End If

        ' Reads the discount from the scheme as computed in PrepareData.
        lblRemiseCourante.Text = cFidel.GetRemiseVente(False)
        ' In fixed-rate mode the card's own rate is shown, or a warning when that rate is zero;
        ' other modes show the scheme's readable formula.
        If utils.GetCurrentModeFidel() = modeFidelEnum.remiseFixe Then
            If _currentClient.txFixe = 0 Then
                lblInfoFormule.Text = My.Resources.TauxDeRemiseFixeNonParamétréDansLaFicheDuClient
            Else
                lblInfoFormule.Text = String.Format(My.Resources.RemiseFixeDe0PSurTousLesAchats, _currentClient.txFixe)
            End If
        Else
            lblInfoFormule.Text = cFidel.GetReadableFormule(False)
        End If
    End Sub
    Public Function CheckFidel(ByVal numClient As Long) As Boolean

        ' Looks up first by card id, then by the internal number as text; e.g. 4512 finds card id
        ' 4512 if it exists, otherwise the card whose numInterne is "4512".
        _currentClient = db.CarteFidel.FirstOrDefault(Function(f) f.id = numClient)
        If _currentClient Is Nothing Then
            _currentClient = db.CarteFidel.FirstOrDefault(Function(f) f.numInterne = CStr(numClient))
            If _currentClient Is Nothing Then
                SyvozaMessage.Show(My.Resources.ErrorAucuneCarteDeFideliteNeCorrespondACeNumero, My.Resources.TxtEchecDeLaRecherche, _
                                   SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End If

        ' At a till, unless the shop uses global loyalty, a card from another shop is refused;
        ' other stations accept any card found.
        If MyPoste.IsCaisse Then
            If Not gGlobalOptions.UseGlobalFidel(MyPoste.IdMag) Then
                If _currentClient.idMag <> MyPoste.IdMag Then
                    SyvozaMessage.Show(My.Resources.ErrorCetteCarteDeFideliteNEstPasUtilisableDansCeMagasin, My.Resources.TxtEchecDeLaRecherche, _
                                       SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Loads the card (CheckFidel) and its purchase history before the form is shown, with the
    ''' loyalty scheme fidel. Purchases neither used nor already out of date count for the current
    ''' period (their ids go to lstUtilisables) unless the sale-line rule skips them; those whose
    ''' period has run out go to lstDepasses. The scheme is then computed on the sale lines artList
    ''' (an empty list when the card is only consulted). Returns False when the card can't be used.
    ''' </summary>
    Public Function PrepareData(ByVal idFidel As Long, ByVal fidel As ucBaseFidel, ByVal artList As SortedList, ByVal lstDepasses As ArrayList, ByVal lstUtilisables As ArrayList) As Boolean
        cFidel = fidel
        If Not CheckFidel(idFidel) Then Return False

        ' Seller and shop names are loaded once into id lookups, so the loop below needs no query
        ' per row.
        Dim vendeurs = db.Vendeurs.ToDictionary(Function(v) v.id, Function(v) v.nom)
        Dim mags = db.FournMags.ToDictionary(Function(m) m.id, Function(m) m.raison_sociale)
        ' Ordered by purchase date, then by id, so the grid is chronological and same-date rows
        ' keep a stable order.
        Dim lignes = (From d In db.CarteFidelDetails Where d.idCarteFidel = _currentClient.id Order By d.dateAchat, d.id).ToList

        Dim qte As Double = 0
        Dim tot As Double = 0
        ' Starts at Now and only moves earlier for counted purchases, so with none counted the
        ' scheme gets Now as the first-purchase date.
        Dim datePremierAchat As Date = Now
        ' Drops the previous data rows while keeping the header rows.
        fgDetail.Rows.Count = fgDetail.Rows.Fixed
        For Each d In lignes
            Dim r As Row = fgDetail.Rows.Add
            r(colDef.dateAchat) = d.dateAchat
            r(colDef.idArt) = d.idArt
            r(colDef.desc) = d.description
            r(colDef.hasComplement) = Not String.IsNullOrEmpty(d.complement)
            r(colDef.qte) = d.quantite
            r(colDef.prixVente) = d.pVente
            r(colDef.prixVendu) = d.pVendu
            r(colDef.utilise) = d.utilise
            r(colDef.depasse) = d.depasse
            r(colDef.remise) = d.isRemiseBon
            r(colDef.critereBloque) = d.skipCritere
            ' Seller and shop cells stay empty when the id is missing or not in the lookup.
            If d.idVendeur.HasValue AndAlso vendeurs.ContainsKey(d.idVendeur.Value) Then r(colDef.vendeur) = vendeurs(d.idVendeur.Value)
            If d.idMag.HasValue AndAlso mags.ContainsKey(d.idMag.Value) Then r(colDef.magasin) = mags(d.idMag.Value)
            r(colDef.id) = d.id
            r(colDef.complement) = d.complement

            ' Only purchases neither used nor already marked out of date are sorted. One past the
            ' scheme's date limit goes to lstDepasses and adds nothing to the totals. One within
            ' it, say 2 items sold for 30, adds its id to lstUtilisables, 2 to qte and 30 to tot.
            If Not d.utilise AndAlso Not d.depasse Then
                If cFidel.DateDepassee(d.dateAchat) Then
                    lstDepasses.Add(d.id)
                Else
                    ' Same rule as a sale line: discounted lines (option) and blocked criteria don't count.
                    Dim l As New ligneVente(If(d.idArt, 0), d.description, d.quantite, If(d.pVente, 0D), If(d.pVendu, 0D), 0, "") With {.isRemiseBon = d.isRemiseBon, .skipCritere = d.skipCritere}
                    ' Null article id and prices are passed as 0 only to build the line for this
                    ' test; the totals use the record's own values.
                    If Not l.SkipRemiseFidelCompute Then
                        lstUtilisables.Add(d.id)
                        qte += d.quantite
                        tot += If(d.pVendu, 0D)
                        If d.dateAchat < datePremierAchat Then datePremierAchat = d.dateAchat
                    End If
                End If
            End If
        Next

        ' With no sale lines passed in, the computation runs on an empty list.
        Dim lignesVente As SortedList = If(artList, New SortedList)
        ' A fixed-rate scheme receives zero quantity, the card's rate in place of the amount and
        ' Now as date; every other scheme receives the counted totals and first-purchase date.
        If TypeOf cFidel Is ucFidelTauxFixe Then
            ' The fixed rate is the card's own.
            cFidel.ComputeFidelite(lignesVente, 0, CDbl(If(_currentClient.txFixe, 0D)), Now)
        Else
            cFidel.ComputeFidelite(lignesVente, qte, tot, datePremierAchat)
        End If

        ' These labels show only the counted purchases, while the bound total labels show the
        ' card's stored totals.
        lblCA.Value = CDec(tot)
        lblArticles.Value = CDec(qte)
        ' Date.MinValue means the scheme set no limit date, and the label is left untouched.
        If cFidel.DateMaxRemiseFidelite <> Date.MinValue Then lblFidDate.Value = cFidel.DateMaxRemiseFidelite
        Return True
    End Function
    Private Sub ChangeInfoClient()
        Try
            Using cFidel As New frmClient
                ' After OK the record is reloaded from the database, overwriting in-memory values,
                ' and the controls are rebound to show the edits.
                If cFidel.ShowDialog(GetClientId) = DialogResult.OK Then
                    db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, _currentClient)
                    BindControls()
                End If
            End Using
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DeleteFidel()
        If SyvozaMessage.Show(My.Resources.TxtVousAvezDemandeLEffacementDeCeClient, My.Resources.TxtConfirmezVousLOperation, _
                              My.Resources.TxtFidelite, _
                              SyvozaMessageBoxButtons.YesNo, _
                              MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Setting the result closes the modal dialog with Retry, distinct from OK and Cancel,
            ' so the caller can tell the card was deleted.
            db.DeleteFidel(GetClientId)
            Me.DialogResult = Windows.Forms.DialogResult.Retry
        End If
    End Sub
    Private Sub ShowComplement(ByVal str As String)
        Using frm As New frmFidelDetailComplement
            frm.Complement = str
            frm.ShowDialog(True)
        End Using
    End Sub
    Private Sub PrintFacture(ByVal currentRow As Integer)
        ' At a till the user picks the ticket printer (Yes) or A4 (No), and Cancel prints nothing;
        ' other stations always print A4.
        If MyPoste.IsCaisse Then
            Using cm As New frmMessageBox
                cm.YesText = My.Resources.ImprimanteTicket
                cm.NoText = My.Resources.ImprimanteA4
                Select Case cm.ShowDialog(My.Resources.SélectionnezLImprimante, My.Resources.ImpressionFacture, _
                                          SyvozaMessageBoxButtons.YesNoCancel, _
                                          MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Yes
                        PrintFactureTicket(currentRow)
                    Case Windows.Forms.DialogResult.No
                        PrintFactureA4(currentRow)
                End Select
            End Using
        Else
            PrintFactureA4(currentRow)
        End If
    End Sub
    Private Sub PrintFactureTicket(ByVal currentRow As Integer)
        Dim r As Row
        r = fgDetail.Rows(currentRow)
        ' A row with no article id prints nothing.
        If r(colDef.idArt) Is Nothing Then Exit Sub
        ' Invoices are refused when a fiscal printer is in use.
        If slCommun.Utils.UseFiscalPrinter Then
            SyvozaMessage.Show(My.Resources.ImpressionDeFactureNonDisponibleAvecUneImprimanteFiscale, My.Resources.ImpressionFacture)
            Exit Sub
        End If
        Using tp As New cTicketPrinter
            If tp.IsOpen = False Then
                cTicketPrinter.DisplayPrinterError()
                Exit Sub
            End If
            Try
                tp.PrintHeader("", "", True)
                tp.PrintLn(String.Format(My.Resources.JustificatifDAchatDu0DdMMYyyy, r(colDef.dateAchat)), TicketLineMode.PrintBold)
                tp.LineFeed(1)
                ' The names, and below the postcode and town, are tested joined, so the line
                ' prints when either part is filled.
                If tbNom.Text & tbPrenom.Text <> "" Then
                    tp.PrintLn(tbPrenom.Text & " " & tbNom.Text)
                End If
                If tbAdresse.Text <> "" Then
                    tp.PrintLn(tbAdresse.Text)
                End If
                If tbCodePostal.Text & tbVille.Text <> "" Then
                    tp.PrintLn(tbCodePostal.Text & " " & tbVille.Text)
                End If

                tp.LineFeed(1)
                tp.LineFeed(1)
                With r
                    ' colonnes qte et prix
                    Dim qte As Double = CDbl(.Item(colDef.qte))

                    ' Unit price is the line's sold total divided by its quantity, e.g. 3 items
                    ' for 45.00 give 15.00; with quantity zero the total itself is used, so
                    ' nothing is divided by zero.
                    Dim mt As Double = If(qte = 0, CDbl(.Item(colDef.prixVendu)), CDbl(.Item(colDef.prixVendu)) / qte)

                    ' description
                    tp.PrintLn(.Item(colDef.desc))
                    tp.PrintLn(String.Format("   {0} x {1:c}", .Item(colDef.qte), mt))
                    tp.LineFeed(1)
                    ' The total printed is the line's sold price as stored, not the quantity times
                    ' the rounded unit price.
                    tp.PrintLn(String.Format(My.Resources.TotalTTC0C, .Item(colDef.prixVendu)), TicketLineMode.PrintBoldNoLineFeed)
                End With

                tp.PrintFooter(True)
                tp.EndTicket()
            Catch ex As Exception
            End Try
        End Using
    End Sub
    Private Sub PrintFactureA4(ByVal currentRow As Integer)
        Using cp As New CGridPrinter(EPrintMode.Document)
            With fgDetail
                Dim r As Row
                r = fgDetail.Rows(currentRow)
                If r(colDef.idArt) Is Nothing Then Exit Sub
                cp.AddTitle(String.Format(My.Resources.JustificatifDAchatDu0DdMMYyyy, r(colDef.dateAchat)))
                cp.NewLine(1)

                ' header
                Dim rt As RenderTable = cp.PrepareAdressHeader
                ' The shop's address fills the left of the header table, and the client's name and
                ' address are added to the same table.
                Dim info As New slCommun.cFournMagInfo(MyPoste.IdMag)
                info.FillAdressTable(rt, slCommun.cFournMagInfo.FillAddressTablePosition.Left)
                Dim clientAdress As String = tbAdresse.Text & vbCrLf & String.Format("{0} {1}", tbCodePostal.Text, tbVille.Text)
                slCommun.cFournMagInfo.FillSimpleAdressTable(rt, String.Format("{0} {1}", tbNom.Text, tbPrenom.Text), clientAdress)

                cp.AddElement(rt)
                cp.NewLine(6)

                ' colonnes qte et prix
                Dim qte As Double = CDbl(r(colDef.qte))
                ' Same unit-price rule as the ticket: sold total divided by quantity, or the total
                ' itself when the quantity is zero.
                Dim prix As Double = If(qte = 0, CDbl(r(colDef.prixVendu)), CDbl(r(colDef.prixVendu)) / qte)

                ' description
                Dim rt02 As RenderTable = cp.PrepareTableCols("", 3)
                cp.AddTableColText(rt02, CGridPrinter.PrintStyleEnum.Header, My.Resources.Description, My.Resources.Quantité, My.Resources.PrixUnitaire)
                cp.AddTableColText(rt02, CStr(r(colDef.desc)), CStr(qte), String.Format("{0:c}", prix))
                cp.AddElement(rt02)
                cp.NewLine(2)

                cp.AddText(String.Format(My.Resources.TotalTTC0C, r(colDef.prixVendu)), CGridPrinter.PrintStyleEnum.sPrixTTC)

                cp.NewLine(2)
                info.AddInfoToFooter(cp)

                ' Whether a preview is shown first follows the station's DispPrintPrev setting.
                cp.LaunchPrintDoc("Facture", MyPoste.DispPrintPrev, 1)
            End With
        End Using
    End Sub
    Private Sub btChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChange.Click
        ChangeInfoClient()
    End Sub

    Private Sub frmRechFidel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles MyBase.KeyDown
        ' F2 does the same as the change button and is marked handled.
        If e.KeyCode = Keys.F2 Then
            ChangeInfoClient()
            e.Handled = True
        End If

    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        DeleteFidel()
    End Sub

    Private Sub frmFidelInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The description column absorbs the grid's width changes.
        slCommun.Utils.AdjustGridOnCol(fgDetail, colDef.desc)
    End Sub

    Private Sub btPrintFact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintFact.Click
        ' RowSel is -1 when no row is selected, and then nothing is printed.
        If fgDetail.RowSel <> -1 Then
            PrintFacture(fgDetail.RowSel)
        End If
    End Sub

    Private Sub btBonsAchat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBonsAchat.Click
        Using dlg As New frmRechBonAchatFidel
            dlg.SelectionMode = frmRechBonAchatFidel.mode.Fidelite
            dlg.ShowDialog(GetClientId)
        End Using
    End Sub

    Private Sub fgDetail_DoubleClick(sender As Object, e As System.EventArgs) Handles fgDetail.DoubleClick
        ' The complement is read from the hidden column of the data row under the mouse, if any.
        If fgDetail.MouseRow < fgDetail.Rows.Fixed Then Exit Sub
        Dim s As String = CStr(fgDetail.Item(fgDetail.MouseRow, colDef.complement))
        If Not String.IsNullOrEmpty(s) Then
            ShowComplement(s)
        End If
    End Sub
End Class
