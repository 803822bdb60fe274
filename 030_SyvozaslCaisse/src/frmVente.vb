Imports System.IO
Imports System.Globalization
Imports Syvoza.slCommun

''' <summary>
''' The sale screen: article codes (scanned or typed) with quantities and discounts, the seller,
''' the client's loyalty card, payments of each type; on validation the ticket, its lines and
''' payments are saved (procedures AddTicket, AddTicketLigne, AddTicketReglement, stock and
''' statistics through VenteStockStat), the deposits/gift cards/credit notes kept in AvAc, and the
''' ticket printed. Offline the sale goes to Data\vtyyMMdd.dat and is replayed by SaveLocaDataToDB.
''' Closing with a saved sale returns Retry, so the till opens the next one.
''' </summary>
Public Class frmVente
    Inherits Form

    ''' <summary>A line of the sale.</summary>
    Public Class VenteLigne
        ''' <summary>
        ''' 0 for a deposit or gift card line (PrepareAvAcSale). Only lines with idArt &gt; 0 get
        ''' stock calls and are kept in a deferred sale or quote.
        ''' </summary>
        Public idArt As Long
        Public code As String = ""
        Public libelle As String = ""
        Public fourn As String = ""
        Public model As String = ""
        Public categ As String = ""
        ''' <summary>
        ''' Can be negative, since nudQte goes down to -999; a negative quantity makes Montant and
        ''' the discount negative.
        ''' </summary>
        Public qte As Double = 1
        Public pu As Double
        ''' <summary>
        ''' Discount as an amount, not a percentage, worked out by SetRemise.
        ''' </summary>
        Public remise As Double
        Public motifRemise As String = ""
        Public tva As Double
        Public pa As Double
        ''' <summary>
        ''' Set to the TypeRegl value of the deposit or gift card sold on this line; it stays 0 for
        ''' an article.
        ''' </summary>
        Public typeSpecial As Integer
        Public ReadOnly Property Montant As Double
            Get
                ' Example: qte 3, pu 9.99, remise 3.00 gives 29.97 - 3.00 = 26.97.
                Return Math.Round(qte * pu - remise, 2)
            End Get
        End Property
    End Class

    ''' <summary>A payment of the sale (code: cheque number, or the code of a credit note / deposit / gift card).</summary>
    Public Class VenteRegl
        Public type As TypeRegl
        Public montant As Double
        Public libelle As String = ""
        ''' <summary>
        ''' Filled (dd/MM/yyyy, today) only for cheque and deferred payments, and sent as the
        ''' payment's date.
        ''' </summary>
        Public dateStr As String = ""
        ''' <summary>
        ''' Above 0 when the payment uses an existing AvAc; BuildProcs then adds a UseAvAc call
        ''' after the payment.
        ''' </summary>
        Public idAvAc As Integer
    End Class

    Private idMag As Integer
    Private idCaisse As Integer
    ''' <summary>
    ''' Id returned by AddTicket. It is 0 after an offline save or a rollback, so the ticket prints
    ''' without a number and CanProcessDetaxe is False.
    ''' </summary>
    Private _idTicket As Integer
    Private _canProcessDetaxe As Boolean
    ''' <summary>
    ''' Deferred sale taken up. Its rows are deleted once this sale is saved (SaveToDB) or kept
    ''' again as a deferred sale (SaveDiffDevis).
    ''' </summary>
    Private venteDiffSource As VenteDiff
    Private deviSource As Devi
    ''' <summary>
    ''' Credit note, deposit or gift card that RunProcs inserts with AddAvAc after the ticket's
    ''' calls, so it carries the new ticket id.
    ''' </summary>
    Private avAcToCreate As AvAc
    ''' <summary>
    ''' Nothing when no global OptMaxRemise is set; SetRemise then accepts any discount from 0 to
    ''' 100.
    ''' </summary>
    Private maxRemise As cMaxRemise

    ''' <summary>
    ''' RefreshDisplay rebuilds the grid in list order, so a grid row index is the list index;
    ''' btRemise and btSupprimer rely on this.
    ''' </summary>
    Public ReadOnly Lignes As New List(Of VenteLigne)
    Public ReadOnly Reglements As New List(Of VenteRegl)
    Public idVendeur As Integer
    Public idFidel As Integer
    Public nomClient As String = ""
    Public obs As String = ""
    ''' <summary>Where the offline sale files go (Data beside the program).</summary>
    Public LocalDataFolder As String = LocalDataPath

    ' --- controls
    Private WithEvents lblCode As New Label With {.Text = "Code article :", .Location = New Point(12, 15), .Size = New Size(90, 20)}
    Private WithEvents tbCode As New TextBox With {.Name = "tbCode", .Location = New Point(105, 12), .Size = New Size(170, 22), .TabIndex = 0}
    Private WithEvents lblQte As New Label With {.Text = "Qté :", .Location = New Point(285, 15), .Size = New Size(40, 20)}
    ''' <summary>
    ''' Negative minimum lets a line be entered as a return.
    ''' </summary>
    Private WithEvents nudQte As New NumericUpDown With {.Name = "nudQte", .Location = New Point(325, 12), .Size = New Size(60, 22), .Minimum = -999, .Maximum = 999, .Value = 1, .TabIndex = 1}
    Private WithEvents btAjouter As New Button With {.Name = "btAjouter", .Text = "Ajouter", .Location = New Point(395, 10), .Size = New Size(80, 26), .TabIndex = 2}
    Private WithEvents lblVendeur As New Label With {.Text = "Vendeur :", .Location = New Point(490, 15), .Size = New Size(65, 20)}
    Private WithEvents cbVendeur As New ComboBox With {.Name = "cbVendeur", .Location = New Point(555, 12), .Size = New Size(190, 22), .DropDownStyle = ComboBoxStyle.DropDownList, .TabIndex = 3}
    ''' <summary>
    ''' Display only: lines are changed through the buttons, never by editing cells.
    ''' </summary>
    Private WithEvents gridLignes As New DataGridView With {.Name = "gridLignes", .Location = New Point(12, 45), .Size = New Size(733, 250), .AllowUserToAddRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .TabIndex = 4, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
    Private WithEvents lblRemise As New Label With {.Text = "Remise ligne (%) :", .Location = New Point(12, 305), .Size = New Size(110, 20)}
    Private WithEvents nudRemise As New NumericUpDown With {.Name = "nudRemise", .Location = New Point(125, 302), .Size = New Size(60, 22), .Maximum = 100, .DecimalPlaces = 0, .TabIndex = 5}
    Private WithEvents btRemise As New Button With {.Name = "btRemise", .Text = "Appliquer", .Location = New Point(190, 300), .Size = New Size(80, 26), .TabIndex = 6}
    Private WithEvents btSupprimer As New Button With {.Name = "btSupprimer", .Text = "Supprimer la ligne", .Location = New Point(280, 300), .Size = New Size(130, 26), .TabIndex = 7}
    Private WithEvents lblFidel As New Label With {.Text = "Carte de fidélité :", .Location = New Point(430, 305), .Size = New Size(110, 20)}
    Private WithEvents tbFidel As New TextBox With {.Name = "tbFidel", .Location = New Point(545, 302), .Size = New Size(200, 22), .TabIndex = 8}
    Private WithEvents lblTypeRegl As New Label With {.Text = "Règlement :", .Location = New Point(12, 345), .Size = New Size(80, 20)}
    Private WithEvents cbTypeRegl As New ComboBox With {.Name = "cbTypeRegl", .Location = New Point(95, 342), .Size = New Size(140, 22), .DropDownStyle = ComboBoxStyle.DropDownList, .TabIndex = 9}
    Private WithEvents lblMontant As New Label With {.Text = "Montant :", .Location = New Point(245, 345), .Size = New Size(60, 20)}
    Private WithEvents tbMontant As New TextBox With {.Name = "tbMontant", .Location = New Point(305, 342), .Size = New Size(80, 22), .TabIndex = 10}
    Private WithEvents lblRef As New Label With {.Text = "N° / code :", .Location = New Point(395, 345), .Size = New Size(70, 20)}
    Private WithEvents tbRef As New TextBox With {.Name = "tbRef", .Location = New Point(465, 342), .Size = New Size(130, 22), .TabIndex = 11}
    Private WithEvents btRegl As New Button With {.Name = "btRegl", .Text = "Ajouter le règlement", .Location = New Point(605, 340), .Size = New Size(140, 26), .TabIndex = 12}
    Private WithEvents lstRegl As New ListBox With {.Name = "lstRegl", .Location = New Point(12, 375), .Size = New Size(400, 95), .TabIndex = 13}
    Private WithEvents lblTotal As New Label With {.Name = "lblTotal", .Location = New Point(430, 380), .Size = New Size(315, 24), .Font = New Font(SystemFonts.DefaultFont.FontFamily, 12, FontStyle.Bold)}
    Private WithEvents lblReste As New Label With {.Name = "lblReste", .Location = New Point(430, 410), .Size = New Size(315, 24), .Font = New Font(SystemFonts.DefaultFont.FontFamily, 12, FontStyle.Bold)}
    Private WithEvents btValider As New Button With {.Name = "btValider", .Text = "Valider (F12)", .Location = New Point(530, 480), .Size = New Size(110, 32), .TabIndex = 14}
    Private WithEvents btAnnuler As New Button With {.Name = "btAnnuler", .Text = "Fermer", .Location = New Point(645, 480), .Size = New Size(100, 32), .TabIndex = 15, .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Fills the grid columns, payment types, sellers and discount limit before any line exists.
    ''' </summary>
    Public Sub New(ByVal idMag As Integer, ByVal idCaisse As Integer)
        Me.idMag = idMag
        Me.idCaisse = idCaisse
        Text = "Saisie d'une vente"
        ClientSize = New Size(760, 525)
        StartPosition = FormStartPosition.CenterParent
        KeyPreview = True
        Controls.AddRange(New Control() {lblCode, tbCode, lblQte, nudQte, btAjouter, lblVendeur, cbVendeur, gridLignes, lblRemise, nudRemise, btRemise, btSupprimer,
                                         lblFidel, tbFidel, lblTypeRegl, cbTypeRegl, lblMontant, tbMontant, lblRef, tbRef, btRegl, lstRegl, lblTotal, lblReste, btValider, btAnnuler})
        CancelButton = btAnnuler
        For Each c As String() In {New String() {"code", "Code"}, New String() {"libelle", "Article"}, New String() {"qte", "Qté"}, New String() {"pu", "P.U."}, New String() {"remise", "Remise"}, New String() {"montant", "Montant"}}
            gridLignes.Columns.Add(c(0), c(1))
        Next
        gridLignes.Columns("libelle").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        gridLignes.ReadOnly = True
        ' Each item pairs the TypeRegl with its label; DisplayMember shows the label, and
        ' btRegl_Click reads the Key.
        For Each t As TypeRegl In ReglTypes
            cbTypeRegl.Items.Add(New KeyValuePair(Of TypeRegl, String)(t, cBaseCaisseRecap.TypeReglLabel(t)))
        Next
        cbTypeRegl.DisplayMember = "Value"
        ' The first type of ReglTypes (cash) is preselected.
        cbTypeRegl.SelectedIndex = 0
        If gVendeurMgr Is Nothing Then gVendeurMgr = New cVendeurMgr
        For Each r As DataRow In gVendeurMgr.MesVendeurs
            cbVendeur.Items.Add(New KeyValuePair(Of Integer, String)(CInt(r("idVendeur")), gVendeurMgr.VendeurName(CInt(r("idVendeur")))))
        Next
        cbVendeur.DisplayMember = "Value"
        ' The limit is the workstation's own OptMaxRemise only when cMaxRemise allows a
        ' per-workstation change and one is set; otherwise it is the global option. With no global
        ' option there is no limit.
        If gGlobalOptions IsNot Nothing AndAlso Not String.IsNullOrEmpty(gGlobalOptions.OptMaxRemise) Then
            ' The workstation's own limit (Options avancées) when the global option lets it change it.
            If cMaxRemise.CaisseAllowMagChange() AndAlso slBase.defs.MyPoste IsNot Nothing AndAlso Not String.IsNullOrEmpty(slBase.defs.MyPoste.OptMaxRemise) Then
                maxRemise = New cMaxRemise(slBase.defs.MyPoste.OptMaxRemise)
            Else
                maxRemise = New cMaxRemise(gGlobalOptions.OptMaxRemise)
            End If
        End If
        ' The first seller in the list becomes the seller of the sale.
        If cbVendeur.Items.Count > 0 Then cbVendeur.SelectedIndex = 0 : idVendeur = CType(cbVendeur.SelectedItem, KeyValuePair(Of Integer, String)).Key
        RefreshDisplay()
    End Sub

    ''' <summary>Payment types offered by the sale screen.</summary>
    Public Shared ReadOnly ReglTypes() As TypeRegl = {TypeRegl.Especes, TypeRegl.Cheque, TypeRegl.CarteCredit, TypeRegl.Avoir, TypeRegl.Acompte, TypeRegl.CarteCadeau, TypeRegl.Differe, TypeRegl.Devis, TypeRegl.Devise}

    Public ReadOnly Property IdTicket As Integer
        Get
            Return _idTicket
        End Get
    End Property

    ''' <summary>A saved sale may go through the tax-free process.</summary>
    Public ReadOnly Property CanProcessDetaxe As Boolean
        Get
            Return _canProcessDetaxe
        End Get
    End Property

    ''' <summary>
    ''' Sum of line amounts after discounts, rounded to cents.
    ''' </summary>
    Public ReadOnly Property Total As Double
        Get
            Return Math.Round(Lignes.Sum(Function(l) l.Montant), 2)
        End Get
    End Property

    Public ReadOnly Property Reste As Double
        Get
            ' Positive means money is still owed; negative means change is due. Example: total
            ' 45.50 and 50.00 in cash gives -4.50, shown as "Rendu : 4.50".
            Return Math.Round(Total - Reglements.Sum(Function(r) r.montant), 2)
        End Get
    End Property

#Region " ShowDialog overloads "

    Public Overloads Function ShowDialog() As DialogResult
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>Sells a deferred sale: its lines are loaded; once sold it is deleted.</summary>
    Public Overloads Function ShowDialog(ByVal vd As VenteDiff) As DialogResult
        venteDiffSource = vd
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            For Each d As VenteDiffDetail In dc.VenteDiffDetails.Where(Function(x) x.idVteDiff = vd.id).ToList
                If AddArticle(d.idArt.ToString, CDbl(d.qte), True) Then Lignes.Last.pu = CDbl(d.pv)
            Next
            ' Deposits whose obs names this deferred sale become payments.
            AddDeposits(dc, DiffDevisRef(vd))
        End Using
        nomClient = vd.nomClient
        ShowVendeur(vd.idVendeur)
        RefreshDisplay()
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>Sells a quote: its lines and client are loaded.</summary>
    Public Overloads Function ShowDialog(ByVal devi As Devi) As DialogResult
        deviSource = devi
        For Each d As DevisDetail In devi.DevisDetails
            If AddArticle(d.idArt.ToString, CDbl(d.qte), True) Then Lignes.Last.pu = CDbl(d.pv)
        Next
        nomClient = If(devi.nomClient, "")
        ShowVendeur(devi.idVendeur)
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            AddDeposits(dc, DiffDevisRef(devi))
        End Using
        ' A quote without a card leaves idFidel unchanged.
        If devi.idFidelite.HasValue Then idFidel = devi.idFidelite.Value
        RefreshDisplay()
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>Sells a deposit (isCadeau False) or a gift card (True) of that code and amount.</summary>
    Public Overloads Function ShowDialog(ByVal code As Long, ByVal montant As Double, ByVal obs As String, ByVal isCadeau As Boolean) As DialogResult
        PrepareAvAcSale(code, montant, obs, isCadeau)
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>The seller of a sale taken up, shown in the seller box (empty when the box doesn't list that seller).</summary>
    Private Sub ShowVendeur(ByVal id As Integer)
        ' FindIndex gives -1 for an unlisted seller, which empties the box. idVendeur is assigned
        ' afterwards so the sale keeps that seller anyway, and the change handler ignores a null
        ' selection.
        cbVendeur.SelectedIndex = cbVendeur.Items.Cast(Of KeyValuePair(Of Integer, String)).ToList.FindIndex(Function(v) v.Key = id)
        idVendeur = id
    End Sub

    ''' <summary>The deposits paid beside a deferred sale or a quote when it was kept (their obs is its reference) pay their part of it.</summary>
    Private Sub AddDeposits(ByVal dc As dcCaisseDataContext, ByVal ref As String)
        ' Unused (idTicketUtil null or 0), not a gift card, and obs equal to the reference. Each
        ' becomes a deposit payment labelled with its code (idArt), and idAvAc links it so UseAvAc
        ' marks it used.
        For Each av As AvAc In dc.AvAcs.Where(Function(x) (x.idTicketUtil Is Nothing OrElse x.idTicketUtil = 0) AndAlso (x.isCadeau Is Nothing OrElse x.isCadeau = False) AndAlso x.obs = ref).ToList
            Reglements.Add(New VenteRegl With {.type = TypeRegl.Acompte, .montant = CDbl(av.montant), .libelle = CStr(av.idArt), .idAvAc = av.id})
        Next
        RefreshDisplay()
    End Sub

    Private Shared Function DiffDevisRef(ByVal vd As VenteDiff) As String
        ' For example "Vente différée n° 12"; AddDeposits compares obs to this exact text.
        Return "Vente différée n° " & vd.id
    End Function

    Private Shared Function DiffDevisRef(ByVal devi As Devi) As String
        ' For example "Devis n° 3-45" for shop 3 and quote 45.
        Return String.Format("Devis n° {0}-{1}", devi.idMag, devi.id)
    End Function

    Public Sub PrepareAvAcSale(ByVal code As Long, ByVal montant As Double, ByVal obs As String, ByVal isCadeau As Boolean)
        Me.obs = obs
        ' idArt 0 keeps stock calls off this line, and pu is the sold amount.
        Lignes.Add(New VenteLigne With {.idArt = 0, .code = code.ToString, .libelle = If(isCadeau, "Carte cadeau ", "Acompte ") & code, .qte = 1, .pu = montant,
                                        .typeSpecial = If(isCadeau, CInt(TypeRegl.CarteCadeau), CInt(TypeRegl.Acompte))})
        ' The AvAc is inserted only when the sale is saved online (RunProcs). Its client field
        ' holds the first 25 characters of obs.
        avAcToCreate = New AvAc With {.idMag = idMag, .montant = CDec(montant), .client = Strings.Left(If(obs, ""), 25), .dateAvAc = Now, .idArt = code, .obs = obs, .isCadeau = isCadeau, .isBonMairie = False}
        RefreshDisplay()
    End Sub

#End Region

#Region " Lines and payments "

    Private Shared Function Lookup() As cBaseCaisseBackup
        ' The lookup object is created on first use and shared afterwards.
        If caisseBackup Is Nothing Then caisseBackup = New cBaseCaisseBackup
        Return caisseBackup
    End Function

    ''' <summary>
    ''' Adds an article by barcode (or, failing that, by article number) at its shop price (the sale
    ''' price while the sales period runs). False when no article has this code.
    ''' </summary>
    Public Function AddArticle(ByVal code As String, ByVal qte As Double, Optional ByVal quiet As Boolean = False) As Boolean
        code = If(code, "").Trim
        ' An empty code or a zero quantity adds nothing and returns False without a message.
        If code.Length = 0 OrElse qte = 0 Then Return False
        Dim cb As cBaseCaisseBackup = Lookup()
        ' -1 means not found: the code is tried first as text, then, when numeric, as an article
        ' number.
        Dim id As Long = cb(-1, code)
        Dim n As Long
        If id = -1 AndAlso Long.TryParse(code, n) Then id = cb(n, "")
        If id = -1 Then
            If Not quiet Then SyvozaMessage.Show(String.Format("Article {0} inconnu", code), "Saisie d'une vente", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        ' Read right after the lookup, so they describe the article that lookup found.
        Dim art As artInfo = cb.currentArt
        Dim st As stockInfo = cb.currentStock
        Dim pu As Double = st.pv
        ' The sale price is used only when the workstation is in sales mode and that price is
        ' above 0; otherwise the normal price applies.
        If slBase.defs.MyPoste IsNot Nothing AndAlso slBase.defs.MyPoste.PassageSolde AndAlso st.pvs > 0 Then pu = st.pvs
        ' The code shown is the EAN, or the id when there is none. The label joins supplier and
        ' designation (or model when the designation is empty) and skips empty parts: supplier A
        ' with model B gives "A B".
        Lignes.Add(New VenteLigne With {.idArt = id, .code = If(String.IsNullOrEmpty(art.EAN), id.ToString, art.EAN),
                                        .libelle = String.Join(" ", New String() {art.fourn, If(String.IsNullOrEmpty(art.designation), art.model, art.designation)}.Where(Function(s) Not String.IsNullOrEmpty(s))),
                                        .fourn = art.fourn, .model = art.model, .categ = art.categ, .qte = qte, .pu = pu, .tva = art.tva, .pa = st.pa})
        RefreshDisplay()
        Return True
    End Function

    ''' <summary>
    ''' A discount in percent on a line (0 to 100). Above the shop's maximum discount (cMaxRemise,
    ''' option OptMaxRemise of the workstation, else the global one) it needs the manager's
    ''' password: Ask without it or with a wrong one, No when no password unlocks it; the
    ''' discount is applied only on Yes.
    ''' </summary>
    Public Function SetRemise(ByVal index As Integer, ByVal pourcent As Double, Optional ByVal motif As String = "", Optional ByVal pass As String = Nothing) As cMaxRemise.allowRemise
        ' An index outside the lines or a percentage outside 0-100 is refused outright.
        If index < 0 OrElse index >= Lignes.Count OrElse pourcent < 0 OrElse pourcent > 100 Then Return cMaxRemise.allowRemise.No
        If maxRemise IsNot Nothing AndAlso maxRemise.UseMaxRemise Then
            ' The limit is checked as a fraction: 15 % is passed as 0.15.
            Dim allowed As cMaxRemise.allowRemise = maxRemise.IsAllowed(pourcent / 100, pass)
            If allowed <> cMaxRemise.allowRemise.Yes Then Return allowed
        End If
        Dim l As VenteLigne = Lignes(index)
        ' The amount is computed on the current quantity and price: 2 x 19.90 at 10 % gives 3.98.
        l.remise = Math.Round(l.qte * l.pu * pourcent / 100, 2)
        l.motifRemise = motif
        RefreshDisplay()
        Return cMaxRemise.allowRemise.Yes
    End Function

    ''' <summary>
    ''' Adds a payment. A credit note, deposit or gift card is paid with its code (ref): it must
    ''' exist in this kind, be unused, and cover the amount. A return (negative amount) paid by credit
    ''' note makes a credit note of that amount, saved with the ticket. False when refused.
    ''' </summary>
    Public Function AddReglement(ByVal type As TypeRegl, ByVal montant As Double, Optional ByVal ref As String = "") As Boolean
        ' A zero payment is refused.
        If montant = 0 Then Return False
        Dim r As New VenteRegl With {.type = type, .montant = Math.Round(montant, 2), .libelle = If(ref, "")}
        Select Case type
            Case TypeRegl.Avoir, TypeRegl.Acompte, TypeRegl.CarteCadeau
                If type = TypeRegl.Avoir AndAlso montant < 0 Then
                    ' A refund by credit note: the payment stays negative and an AvAc of the
                    ' opposite amount is prepared (-20 gives 20), with no code check.
                    avAcToCreate = New AvAc With {.idMag = idMag, .montant = CDec(-r.montant), .client = Strings.Left(nomClient, 25), .dateAvAc = Now, .idArt = 0, .obs = obs, .isCadeau = False, .isBonMairie = False}
                    Exit Select
                End If
                ' Offline FindAvAc returns Nothing, so these payment types are refused while
                ' disconnected.
                Dim av As AvAc = FindAvAc(type, ref)
                If av Is Nothing Then
                    SyvozaMessage.Show(String.Format("{0} {1} introuvable ou déjà utilisé", cBaseCaisseRecap.TypeReglLabel(type), ref), "Règlement", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                ' Paying less than the stored value is accepted; only more is refused.
                If montant > CDbl(av.montant) Then
                    SyvozaMessage.Show(String.Format("Le montant dépasse la valeur ({0:N2})", av.montant), "Règlement", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                r.idAvAc = av.id
            Case TypeRegl.Cheque, TypeRegl.Differe
                r.dateStr = Now.ToString("dd/MM/yyyy")
        End Select
        Reglements.Add(r)
        RefreshDisplay()
        Return True
    End Function

    ''' <summary>An unused credit note / deposit / gift card of this code (its id, or for deposits and gift cards its barcode).</summary>
    Private Function FindAvAc(ByVal type As TypeRegl, ByVal ref As String) As AvAc
        Dim code As Long
        ' A non-numeric code or a missing connection finds nothing.
        If Not Long.TryParse(If(ref, "").Trim, code) OrElse Not slConnect.defs.gTxMgr.isConnected Then Return Nothing
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim q As IQueryable(Of AvAc) = dc.AvAcs.Where(Function(x) x.idTicketUtil Is Nothing OrElse x.idTicketUtil = 0)
            Select Case type
                Case TypeRegl.CarteCadeau
                    ' Gift cards and deposits are matched on their code (idArt), and credit notes
                    ' on their id.
                    Return q.Where(Function(x) x.isCadeau = True AndAlso x.idArt = code).FirstOrDefault
                Case TypeRegl.Acompte
                    Return q.Where(Function(x) (x.isCadeau Is Nothing OrElse x.isCadeau = False) AndAlso x.idArt = code).FirstOrDefault
                Case Else
                    ' A credit note, as frmAvAc.KindCondition tells it from deposits and gift cards.
                    Return q.Where(Function(x) x.id = code AndAlso (x.isCadeau Is Nothing OrElse x.isCadeau = False) AndAlso (x.idArt Is Nothing OrElse x.idArt <= 0 OrElse x.isBonMairie = True)).FirstOrDefault
            End Select
        End Using
    End Function

    Private Sub RefreshDisplay()
        gridLignes.Rows.Clear()
        For Each l As VenteLigne In Lignes
            gridLignes.Rows.Add(l.code, l.libelle, l.qte, l.pu.ToString("N2"), l.remise.ToString("N2"), l.Montant.ToString("N2"))
        Next
        lstRegl.Items.Clear()
        For Each r As VenteRegl In Reglements
            lstRegl.Items.Add(String.Format("{0} {1} : {2:N2}", cBaseCaisseRecap.TypeReglLabel(r.type), r.libelle, r.montant))
        Next
        lblTotal.Text = String.Format("Total : {0:N2}", Total)
        lblReste.Text = If(Reste >= 0, String.Format("Reste à payer : {0:N2}", Reste), String.Format("Rendu : {0:N2}", -Reste))
        ' Pre-fills the amount with what is still owed, so adding a payment right away settles the
        ' sale.
        If Reste > 0 Then tbMontant.Text = Reste.ToString("0.00")
    End Sub

#End Region

#Region " Validation "

    ''' <summary>
    ''' Saves the sale (database, or the offline file) and prints its ticket. The payments must
    ''' cover the total; only cash may exceed it (the change is given back). Paid "Différé" or
    ''' "Devis", its lines are kept as a deferred sale or a quote instead; what is paid beside it
    ''' is sold as a deposit of the client on that sale (ticket of a deposit, AvAc whose obs names
    ''' the sale), which pays its part when the sale is taken up. False when refused.
    ''' </summary>
    Public Function Valider() As Boolean
        If Lignes.Count = 0 Then Return False
        ' Underpayment is refused. Overpayment passes only when one cash payment alone covers the
        ' change: total 45.50, card 30 and cash 20 gives change 4.50, which the cash covers; a
        ' card of 50 alone is refused.
        If Reste > 0 OrElse (Reste < 0 AndAlso Not Reglements.Any(Function(r) r.type = TypeRegl.Especes AndAlso r.montant >= -Reste)) Then
            SyvozaMessage.Show("Le règlement ne correspond pas au total de la vente", "Saisie d'une vente", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Dim rendu As Double = If(Reste < 0, -Reste, 0)
        If rendu > 0 Then
            Dim cash As VenteRegl = Reglements.First(Function(r) r.type = TypeRegl.Especes AndAlso r.montant >= rendu)
            ' The change is taken off that cash payment (20 becomes 15.50), so the ticket records
            ' what stays in the till and Reste becomes 0.
            cash.montant = Math.Round(cash.montant - rendu, 2)
        End If
        Dim diffDevis As VenteRegl = Reglements.FirstOrDefault(Function(r) r.type = TypeRegl.Differe OrElse r.type = TypeRegl.Devis)
        If diffDevis IsNot Nothing Then
            ' The lines are kept as a deferred sale or quote before anything else is saved.
            Dim ref As String = SaveDiffDevis(diffDevis.type = TypeRegl.Devis)
            ' Payments reduced to 0 by the change go too, so only real money paid beside it
            ' remains.
            Reglements.RemoveAll(Function(r) r.type = TypeRegl.Differe OrElse r.type = TypeRegl.Devis OrElse r.montant = 0)
            ' Nothing else paid: the sale is only kept, with no ticket and no printing.
            If Reglements.Count = 0 Then Return True
            ' The deposit is on the sale's first article, as a deposit taken at the till is on its article.
            Dim idArt As Long = Lignes.Select(Function(l) l.idArt).FirstOrDefault(Function(id) id > 0)
            ' The sale becomes a single deposit line for what was paid. Clearing venteDiffSource
            ' stops SaveToDB from deleting anything afterwards.
            Lignes.Clear()
            venteDiffSource = Nothing
            ' Example: 200.00 kept as deferred sale 12 with 50.00 in cash gives a deposit of 50.00
            ' whose obs is "Vente différée n° 12", found by AddDeposits when the sale is taken up.
            PrepareAvAcSale(idArt, Reglements.Sum(Function(r) r.montant), ref, False)
            ' Replaces the obs text that PrepareAvAcSale put in the client field.
            If nomClient <> "" Then avAcToCreate.client = Strings.Left(nomClient, 25)
        End If
        ' One timestamp is shared by the ticket, stock calls, file name and printed ticket.
        Dim heure As Date = Now
        If slConnect.defs.gTxMgr.isConnected Then
            SaveToDB(heure)
        Else
            SaveLocally(heure)
        End If
        ' True only when a ticket id was obtained, that is, after an online save.
        _canProcessDetaxe = _idTicket > 0
        ' A printing failure is only reported; the sale stays saved.
        PrintTicket(heure, rendu)
        Return True
    End Function

    Private Shared Function ProcTicket(ByVal idCaisse As Integer, ByVal idVendeur As Integer, ByVal montant As Decimal, ByVal nomClient As String, ByVal optionTicket As Integer, ByVal heure As Date, ByVal idFidel As Integer) As slConnect.cProcExec
        Dim pe As New slConnect.cProcExec("AddTicket")
        pe.AddParam("idCaisse", idCaisse)
        pe.AddParam("idVendeur", idVendeur)
        pe.AddParam("montant", montant)
        ' Client name cut to 30 characters.
        pe.AddParam("nomClient", Strings.Left(nomClient, 30))
        pe.AddParam("optionTicket", optionTicket)
        pe.AddParam("heure", heure)
        pe.AddParam("idFidel", idFidel)
        ' AddTicket returns the new ticket id here; RunProcs reads it.
        pe.AddParam("id", 0, ParameterDirection.Output)
        Return pe
    End Function

    Private Shared Function ProcLigne(ByVal l As VenteLigne) As slConnect.cProcExec
        Dim pe As New slConnect.cProcExec("AddTicketLigne")
        ' Placeholder that RunProcs replaces with the ticket id.
        pe.AddParam("idTicket", 0)
        pe.AddParam("idArticle", l.idArt)
        ' The line amount after the discount is sent as the sale price.
        pe.AddParam("pVente", CDec(l.Montant))
        pe.AddParam("remise", CDec(l.remise))
        pe.AddParam("idTypeRemise", 0)
        pe.AddParam("TVA", CDec(l.tva))
        pe.AddParam("pAchat", CDec(l.pa))
        pe.AddParam("idAncienArticle", 0)
        pe.AddParam("quantite", CDec(l.qte))
        pe.AddParam("id", 0L, ParameterDirection.Output)
        Return pe
    End Function

    Private Shared Function ProcStock(ByVal l As VenteLigne, ByVal idMag As Integer, ByVal idVendeur As Integer, ByVal heure As Date) As slConnect.cProcExec
        ' Has no idTicket parameter, so RunProcs runs it as built.
        Dim pe As New slConnect.cProcExec("VenteStockStat")
        pe.AddParam("idArt", l.idArt)
        pe.AddParam("idMag", idMag)
        pe.AddParam("qte", CDec(l.qte))
        pe.AddParam("montant", CDec(l.Montant))
        pe.AddParam("idVendeur", idVendeur)
        pe.AddParam("date", heure)
        Return pe
    End Function

    Private Shared Function ProcRegl(ByVal r As VenteRegl) As slConnect.cProcExec
        Dim pe As New slConnect.cProcExec("AddTicketReglement")
        pe.AddParam("idTicket", 0)
        pe.AddParam("libelle", Strings.Left(r.libelle, 30))
        pe.AddParam("idTypeReglement", CInt(r.type))
        pe.AddParam("montant", CDec(r.montant))
        pe.AddParam("montantDevise", 0D)
        pe.AddParam("date", r.dateStr)
        pe.AddParam("id", 0, ParameterDirection.Output)
        Return pe
    End Function

    Private Shared Function ProcUseAvAc(ByVal idAvAc As Integer) As slConnect.cProcExec
        Dim pe As New slConnect.cProcExec("UseAvAc")
        pe.AddParam("idAvAc", idAvAc)
        pe.AddParam("idTicket", 0)
        Return pe
    End Function

    ''' <summary>A call with the parameters (names, types, order) the sale gives this procedure, to read a saved line into.</summary>
    Private Shared Function ProcTemplate(ByVal procName As String) As slConnect.cProcExec
        Select Case procName
            Case "AddTicket" : Return ProcTicket(0, 0, 0D, "", 0, Now, 0)
            Case "AddTicketLigne" : Return ProcLigne(New VenteLigne)
            Case "VenteStockStat" : Return ProcStock(New VenteLigne, 0, 0, Now)
            Case "AddTicketReglement" : Return ProcRegl(New VenteRegl)
            Case "UseAvAc" : Return ProcUseAvAc(0)
            ' An unknown name throws, which stops the replay of the file.
            Case Else : Throw New cTools.SyvozaException("Procédure inconnue dans la sauvegarde de vente : " & procName)
        End Select
    End Function

    ''' <summary>The procedure calls of the sale in order: the ticket, then its lines, stock and statistics, then its payments.</summary>
    Private Function BuildProcs(ByVal heure As Date) As List(Of KeyValuePair(Of String, slConnect.cProcExec))
        Dim procs As New List(Of KeyValuePair(Of String, slConnect.cProcExec))
        ' The option is 4 only when selling a deposit (not a gift card) on an article (idArt > 0),
        ' and 0 otherwise.
        procs.Add(New KeyValuePair(Of String, slConnect.cProcExec)("AddTicket", ProcTicket(idCaisse, idVendeur, CDec(Total), nomClient, If(avAcToCreate IsNot Nothing AndAlso Not CBool(avAcToCreate.isCadeau) AndAlso If(avAcToCreate.idArt, 0) > 0, 4, 0), heure, idFidel)))
        For Each l As VenteLigne In Lignes
            procs.Add(New KeyValuePair(Of String, slConnect.cProcExec)("AddTicketLigne", ProcLigne(l)))
            ' Stock and statistics are updated only for real articles.
            If l.idArt > 0 Then procs.Add(New KeyValuePair(Of String, slConnect.cProcExec)("VenteStockStat", ProcStock(l, idMag, idVendeur, heure)))
        Next
        For Each r As VenteRegl In Reglements
            procs.Add(New KeyValuePair(Of String, slConnect.cProcExec)("AddTicketReglement", ProcRegl(r)))
            ' UseAvAc follows its payment so both carry the same ticket id.
            If r.idAvAc > 0 Then procs.Add(New KeyValuePair(Of String, slConnect.cProcExec)("UseAvAc", ProcUseAvAc(r.idAvAc)))
        Next
        Return procs
    End Function

    ''' <summary>Runs the calls in one transaction; the ticket's id goes to the calls after it.</summary>
    Private Sub RunProcs(ByVal buildProcs As Func(Of List(Of KeyValuePair(Of String, slConnect.cProcExec))))
        ' The calls join the transaction when they are made, so they are made once it is started.
        slConnect.defs.gTxMgr.StartTransaction()
        ' Starts empty so the Finally block has nothing to dispose if building the calls throws.
        Dim procs As New List(Of KeyValuePair(Of String, slConnect.cProcExec))
        Try
            procs = buildProcs()
            For Each p As KeyValuePair(Of String, slConnect.cProcExec) In procs
                Select Case p.Key
                    Case "AddTicket"
                        p.Value.Exec()
                        ' AddTicket must come first: every later call except VenteStockStat
                        ' receives this id. BuildProcs and the saved files keep that order.
                        _idTicket = p.Value.IntParamValue("id")
                    Case "VenteStockStat"
                        p.Value.Exec()
                    Case Else
                        p.Value.ChangeParamValue("idTicket", _idTicket)
                        p.Value.Exec()
                End Select
            Next
            ' The new AvAc is inserted inside the same transaction, linked to the ticket.
            If avAcToCreate IsNot Nothing Then
                Using pe As New slConnect.cProcExec("AddAvAc")
                    pe.AddParam("idMag", avAcToCreate.idMag)
                    pe.AddParam("montant", avAcToCreate.montant)
                    pe.AddParam("client", If(avAcToCreate.client, ""))
                    pe.AddParam("idTicket", _idTicket)
                    pe.AddParam("idArt", avAcToCreate.idArt)
                    pe.AddParam("obs", If(avAcToCreate.obs, ""))
                    pe.AddParam("isCadeau", CBool(avAcToCreate.isCadeau))
                    pe.Exec()
                End Using
            End If
            slConnect.defs.gTxMgr.CommitTransaction()
        Catch
            ' Nothing of the sale stays saved, and the id is reset so no number is printed. The
            ' rethrow reaches btValider_Click or SaveLocaDataToDB.
            slConnect.defs.gTxMgr.RollbackTransaction()
            _idTicket = 0
            Throw
        Finally
            For Each p As KeyValuePair(Of String, slConnect.cProcExec) In procs
                ' Each call is disposed whether the transaction succeeded or not.
                p.Value.Dispose()
            Next
        End Try
    End Sub

    Private Sub SaveToDB(ByVal heure As Date)
        RunProcs(Function() BuildProcs(heure))
        ' Runs only after the commit, in its own context, outside the ticket's transaction.
        If venteDiffSource IsNot Nothing Then
            Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
                DeleteVenteDiffSource(dc)
                dc.SubmitChanges()
            End Using
        End If
    End Sub

    ''' <summary>The deferred sale this sale was taken up from is done with.</summary>
    Private Sub DeleteVenteDiffSource(ByVal dc As dcCaisseDataContext)
        If venteDiffSource Is Nothing Then Exit Sub
        ' The details and the deferred sale are removed in the same SubmitChanges.
        dc.VenteDiffDetails.DeleteAllOnSubmit(dc.VenteDiffDetails.Where(Function(x) x.idVteDiff = venteDiffSource.id))
        dc.VenteDiffs.DeleteAllOnSubmit(dc.VenteDiffs.Where(Function(x) x.id = venteDiffSource.id))
    End Sub

    ''' <summary>
    ''' Keeps the lines, client and seller as a deferred sale (VenteDiff, taken up from "Vente
    ''' différée") or as a quote (Devis, taken up from "Reprise de devis" by its number shop-id).
    ''' Returns its reference (DiffDevisRef).
    ''' </summary>
    Private Function SaveDiffDevis(ByVal isDevis As Boolean) As String
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            If isDevis Then
                ' No loyalty card (0) is stored as null.
                Dim devi As New Devi With {.idMag = idMag, .dateVente = Now, .idVendeur = idVendeur, .idFidelite = If(idFidel > 0, idFidel, New Integer?), .infosDevis = obs, .nomClient = Strings.Left(nomClient, 50)}
                For Each l As VenteLigne In Lignes.Where(Function(x) x.idArt > 0)
                    ' Only articles are kept, at their unit amount after discount: qte 3 with
                    ' Montant 26.97 gives pv 8.99.
                    devi.DevisDetails.Add(New DevisDetail With {.idArt = l.idArt, .qte = CDec(l.qte), .pv = CDec(Math.Round(l.Montant / l.qte, 2))})
                Next
                dc.Devis.InsertOnSubmit(devi)
                ' Submitted first so devi.id exists for the message and the reference.
                dc.SubmitChanges()
                SyvozaMessage.Show(String.Format("Devis n° {0}-{1} enregistré", idMag, devi.id), Text)
                Return DiffDevisRef(devi)
            Else
                Dim vd As New VenteDiff With {.idMag = idMag, .dateVente = Now, .idVendeur = idVendeur, .nomClient = Strings.Left(nomClient, 50),
                                              .nomVendeur = Strings.Left(If(gVendeurMgr IsNot Nothing, gVendeurMgr.VendeurName(idVendeur), ""), 50)}
                dc.VenteDiffs.InsertOnSubmit(vd)
                DeleteVenteDiffSource(dc)
                ' This first submit creates vd.id, which the detail rows need; it also deletes a
                ' deferred source being kept again.
                dc.SubmitChanges()
                For Each l As VenteLigne In Lignes.Where(Function(x) x.idArt > 0)
                    dc.VenteDiffDetails.InsertOnSubmit(New VenteDiffDetail With {.idVteDiff = vd.id, .idArt = l.idArt, .qte = CDec(l.qte), .pv = CDec(Math.Round(l.Montant / l.qte, 2))})
                Next
                dc.SubmitChanges()
                Return DiffDevisRef(vd)
            End If
        End Using
    End Function

    ''' <summary>Offline: the calls are appended to Data\vtyyMMdd.dat, one sale after an empty line.</summary>
    Private Sub SaveLocally(ByVal heure As Date)
        Directory.CreateDirectory(LocalDataFolder)
        ' One file per day, appended by each offline sale.
        Dim file As String = Path.Combine(LocalDataFolder, "vt" & heure.ToString("yyMMdd", CultureInfo.InvariantCulture) & ".dat")
        Using sw As New StreamWriter(file, True, System.Text.Encoding.UTF8)
            For Each p As KeyValuePair(Of String, slConnect.cProcExec) In BuildProcs(heure)
                ' Each call is written as one line starting with its procedure name, then
                ' disposed.
                p.Value.WriteProcValues(sw)
                p.Value.Dispose()
            Next
            ' The empty line ends the sale's block, and SaveLocaDataToDB splits on it.
            sw.WriteLine()
        End Using
        _idTicket = 0
    End Sub

    ''' <summary>Replays the sales of an offline file into this register. True when all were saved.</summary>
    Public Function SaveLocaDataToDB(ByVal file As String) As Boolean
        Dim block As New List(Of String)
        Try
            ' The extra empty string flushes the last block even when the file does not end with
            ' an empty line.
            For Each line As String In IO.File.ReadAllLines(file, System.Text.Encoding.UTF8).Concat(New String() {""})
                If line.Length > 0 Then
                    block.Add(line)
                ElseIf block.Count > 0 Then
                    ' The lambda reads its own copy, because block is cleared for the next sale.
                    Dim lines As New List(Of String)(block)
                    ' Each block is replayed in its own transaction. Sales before a failing block
                    ' stay committed, and blocks after it are not run.
                    RunProcs(Function()
                                 Dim procs As New List(Of KeyValuePair(Of String, slConnect.cProcExec))
                                 For Each l As String In lines
                                     ' The procedure name is the first field of the saved line and
                                     ' selects the template to read it into.
                                     Dim name As String = l.Split(Chr(&HA6))(0)
                                     Dim pe As slConnect.cProcExec = ProcTemplate(name)
                                     pe.ReadProcValues(l)
                                     procs.Add(New KeyValuePair(Of String, slConnect.cProcExec)(name, pe))
                                 Next
                                 ' The first line of a block is its AddTicket, which is moved to
                                 ' this register's idCaisse.
                                 procs(0).Value.ChangeParamValue("idCaisse", idCaisse)
                                 Return procs
                             End Function)
                    block.Clear()
                End If
            Next
            Return True
        Catch ex As Exception
            SyvozaMessage.Show(ex.Message, "Synchronisation des ventes", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub PrintTicket(ByVal heure As Date, ByVal rendu As Double)
        Try
            ' cVentePrint pulls the lines and payments through the two callbacks, one index at a
            ' time.
            Using vp As New cVentePrint(AddressOf GetTicketLine, AddressOf GetTicketRegl)
                vp.dateStr = heure.ToShortDateString
                vp.timeStr = heure.ToShortTimeString
                vp.vendeur = If(gVendeurMgr IsNot Nothing, gVendeurMgr.VendeurName(idVendeur), "")
                vp.numTicket = _idTicket
                vp.total = Total
                vp.client = nomClient
                vp.rendu = rendu
                vp.Print()
            End Using
        Catch ex As Exception
            SyvozaMessage.Show("Impression du ticket impossible", ex.Message, "Ticket", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Function GetTicketLine(ByVal line As Integer, ByRef idArt As Long, ByRef catStr As String, ByRef sCatStr As String, ByRef modStr As String, ByRef fournStr As String, ByRef coulStr As String, ByRef tailStr As String, ByRef qte As Double, ByRef pv As Double, ByRef pvUnit As Double, ByRef remise As Double, ByRef motifRemise As String, ByRef txTVA As Double) As Boolean
        ' Returning False past the last line ends the printer's loop.
        If line >= Lignes.Count Then Return False
        Dim l As VenteLigne = Lignes(line)
        ' Colour, size and sub-category are not held by the sale and print empty; a line without a
        ' model prints its label.
        idArt = l.idArt : catStr = l.categ : sCatStr = "" : modStr = If(l.model.Length > 0, l.model, l.libelle) : fournStr = l.fourn
        coulStr = "" : tailStr = "" : qte = l.qte : pv = l.pu : pvUnit = l.pu : remise = l.remise : motifRemise = l.motifRemise : txTVA = l.tva
        Return True
    End Function

    Private Function GetTicketRegl(ByVal tp As cTicketPrinter, ByVal line As Integer, ByRef mode As String, ByRef montant As Double) As Integer
        ' -1 past the last payment ends the loop; 0 means a payment was returned.
        If line >= Reglements.Count Then Return -1
        mode = (cBaseCaisseRecap.TypeReglLabel(Reglements(line).type) & " " & Reglements(line).libelle).Trim
        montant = Reglements(line).montant
        Return 0
    End Function

#End Region

#Region " Events "

    Private Sub btAjouter_Click(sender As Object, e As EventArgs) Handles btAjouter.Click
        ' The code and quantity are cleared only after a successful add, so an unknown code stays
        ' for correction.
        If AddArticle(tbCode.Text, CDbl(nudQte.Value)) Then
            tbCode.Clear()
            nudQte.Value = 1
        End If
        tbCode.Focus()
    End Sub

    Private Sub tbCode_KeyDown(sender As Object, e As KeyEventArgs) Handles tbCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter is handled here and not passed on to the text box.
            e.SuppressKeyPress = True
            btAjouter.PerformClick()
        End If
    End Sub

    Private Sub btRemise_Click(sender As Object, e As EventArgs) Handles btRemise.Click
        If gridLignes.CurrentRow Is Nothing Then Exit Sub
        Dim allowed As cMaxRemise.allowRemise = SetRemise(gridLignes.CurrentRow.Index, CDbl(nudRemise.Value))
        ' The password is asked again until a discount is accepted, refused (No) or the input is
        ' cancelled (Nothing). The reason stays empty.
        While allowed = cMaxRemise.allowRemise.Ask
            Dim pass As String = cTools.GetInput("Remise supérieure au maximum autorisé : mot de passe", 20)
            If pass Is Nothing Then Exit Sub
            allowed = SetRemise(gridLignes.CurrentRow.Index, CDbl(nudRemise.Value), "", pass)
        End While
        If allowed = cMaxRemise.allowRemise.No Then SyvozaMessage.Show("Remise refusée : elle dépasse le maximum autorisé", Text)
    End Sub

    Private Sub btSupprimer_Click(sender As Object, e As EventArgs) Handles btSupprimer.Click
        If gridLignes.CurrentRow IsNot Nothing Then
            ' Row index equals list index, since the grid is rebuilt from Lignes.
            Lignes.RemoveAt(gridLignes.CurrentRow.Index)
            RefreshDisplay()
        End If
    End Sub

    Private Sub cbVendeur_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbVendeur.SelectedIndexChanged
        If cbVendeur.SelectedItem IsNot Nothing Then idVendeur = CType(cbVendeur.SelectedItem, KeyValuePair(Of Integer, String)).Key
    End Sub

    Private Sub tbFidel_Validated(sender As Object, e As EventArgs) Handles tbFidel.Validated
        Dim n As Integer
        ' Anything that is not a whole number clears the card (0).
        If Integer.TryParse(tbFidel.Text.Trim, n) Then idFidel = n Else idFidel = 0
    End Sub

    Private Sub btRegl_Click(sender As Object, e As EventArgs) Handles btRegl.Click
        Dim montant As Double
        ' An amount that does not parse is ignored without a message; the dot-to-separator swap
        ' works as in the withdrawal form.
        If Not Double.TryParse(tbMontant.Text.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), montant) Then Exit Sub
        ' The code is cleared only when the payment is accepted.
        If AddReglement(CType(cbTypeRegl.SelectedItem, KeyValuePair(Of TypeRegl, String)).Key, montant, tbRef.Text) Then tbRef.Clear()
    End Sub

    Private Sub btValider_Click(sender As Object, e As EventArgs) Handles btValider.Click
        Try
            ' Retry tells the caller to open the next sale. On an exception the form stays open
            ' with the sale intact.
            If Valider() Then DialogResult = DialogResult.Retry
        Catch ex As Exception
            SyvozaMessage.Show("La vente n'a pas pu être enregistrée", ex.Message, "Saisie d'une vente", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmVente_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Works from any control because KeyPreview is on.
        If e.KeyCode = Keys.F12 Then btValider.PerformClick()
    End Sub

    Private Sub frmVente_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        tbCode.Focus()
    End Sub

#End Region

End Class
