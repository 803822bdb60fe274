' Provides the loyalty-card dialog used to create or edit a customer record and that customer's
' children. One ShowDialog overload prepares a new card for a chosen shop, and the other loads an
' existing card through db. The form's Load handler binds controls to currentFidel and fills the
' unbound ones. On OK, Save, Enter on the last field or F8, ValidateForm checks the entered data
' and then submits through db. Children rows are edited in a grid backed by the separate dbEnfants
' context and are saved as soon as each edit happens. Mail and mobile checks go through optional
' handlers whose mode decides whether a failure blocks saving, asks the user, or is ignored.
Imports Syvoza.slCommun
Imports Syvoza.slBase.detailPédago
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slBase

Public Class frmClient
    ''' <summary>
    ''' Set only while IsValidDateNaiss runs, so that its write to tbNaissInvisible does not
    ''' re-split the encoded value back into the day and month boxes.
    ''' </summary>
    Private validation As Boolean = False
    ''' <summary>
    ''' The card being edited and the data source of every binding. It is either a new detached
    ''' entity or one fetched from db, and it must be set before Load runs BindControls.
    ''' </summary>
    Private currentFidel As CarteFidel
    Private boldFont As Font
    ''' <summary>
    ''' Tracks the card itself. It is submitted only from ValidateForm, so field edits stay pending
    ''' until OK or Save.
    ''' </summary>
    Private ReadOnly db As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)
    Private ReadOnly dbEnfants As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)
    ''' <summary>
    ''' Mobile number as loaded. ValidateForm compares it with the saved value to decide whether the
    ''' SMS opt-out must be reset.
    ''' </summary>
    Private _initialMobile As String
    ''' <summary>
    ''' Opt-out flags as loaded. ValidateForm changes the card's flags and stamps their dates only
    ''' when the checkboxes now disagree with these.
    ''' </summary>
    Private _isMailOptOut, _isSMSOptOut As Boolean
    ''' <summary>
    ''' Cleared only for the duration of btSave_Click, so that a successful validation saves the
    ''' card without closing the dialog.
    ''' </summary>
    Private _closeOnValidate As Boolean = True

    ''' <summary>
    ''' Zero until a new card has been inserted and submitted. Several checks use "idClient &gt; 0"
    ''' to mean the card already exists in the database.
    ''' </summary>
    Public ReadOnly Property idClient As Integer
        Get
            Return currentFidel.id
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        cbIntitule.ValueMember = "ID"
        cbIntitule.DisplayMember = "Value"
        cbIntitule.DataSource = listIntitules

        ' Fixed rates come from a '|'-separated option string, and each part becomes one combo
        ' entry after "<Aucun>". For example, two parts give three items, and index 0 means no
        ' fixed rate.
        If gGlobalOptions.TauxFidelFixes.Length = 0 Then
            pnlTauxFixe.Visible = False
        Else
            cbTauxFixe.Items.Add("<Aucun>")
            cbTauxFixe.Items.AddRange(gGlobalOptions.TauxFidelFixes.Split("|"c))
        End If

        boldFont = New Font(tbObs.Font, FontStyle.Bold)

        ' The manual-validation button is hidden unless at least one of mail or mobile has a
        ' handler and is in Manual mode.
        If defs.MailValidationHandler Is Nothing OrElse defs.mailValidationMode <> defs.MailAndMobileValidation.Manual Then
            If defs.MobileValidationHandler Is Nothing OrElse defs.mobileValidationMode <> defs.MailAndMobileValidation.Manual Then
                btValidateMail.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a new card. The shop is taken from the till, or the user picks it on an admin
    ''' computer. Cancelling the shop choice returns Cancel without showing the form. The new card's
    ''' country defaults to that shop's country.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        Dim idMag As Integer
        currentFidel = New CarteFidel With {.dateCreation = Now, .printOpt = 1}
        lblInvalidMobile.Visible = False

        'Recupération du magasin où la fiche est créée
        If MyPoste.IsCaisse Then ' Cas d'une caisse --> Magasin de la caisse
            idMag = MyPoste.IdMag
        Else ' Cas du back-office / ordinateur admin --> Choix de l'utilisateur
            If Not gMagSelector.SelectOneElem("", idMag) Then
                Return DialogResult.Cancel
            End If
        End If
        currentFidel.idMag = idMag

        'Valeurs par défaut
        Using dcLocal As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)

            ' First throws if no FournMags row has this id, so the shop id must exist there.
            currentFidel.pays = (From x In dcLocal.FournMags Where x.id = idMag).First.pays

        End Using

        Me.Text = My.Resources.TitleCreationCarteFidelite
        lblNumFidel.Text = ""
        lblDateCrea.Value = Now.ToShortDateString
        btPrint.Visible = False
        btDetails.Visible = False
        ' Puts the rate combo on "<Aucun>" for a new card. Existing cards get their index set in
        ' Load instead.
        If pnlTauxFixe.Visible Then
            cbTauxFixe.SelectedIndex = 0
        End If

        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Edits an existing card. Fetching it through db lets db track the bound edits, so the later
    ''' SubmitChanges in ValidateForm updates this row. First throws if the id does not exist.
    ''' </summary>
    Public Overloads Function ShowDialog(idFidelite As Integer) As DialogResult
        Me.Text = My.Resources.TitleModificationCarteFidelite
        currentFidel = (From f In db.CarteFidel Where f.id = idFidelite).First

        Return MyBase.ShowDialog()
    End Function


    ''' <summary>
    ''' Bindings must be set up before the grid query and before the unbound fields are filled,
    ''' because both read currentFidel.
    ''' </summary>
    Private Sub frmClient_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyBase.SetIcon(My.Resources.Fidel_16)
        pnlEnfants.Visible = False
        dtpDateAccouchement.Visible = False

        'Création de la liaison avec les champs
        BindControls()
        InitGridEnfants()

        ' Only existing cards get their unbound controls filled. Title, birth day and month, year,
        ' opt-in boxes and the fixed rate are not data-bound, and ValidateForm writes them back by
        ' hand.
        If Me.idClient > 0 Then
            cbIntitule.SelectedValue = CType(currentFidel.intitule, Integer)
            ' Setting the encoded value fires tbNaissInvisible_ValueChanged, which splits it into
            ' the day and month boxes.
            tbNaissInvisible.Value = currentFidel.moisNaiss
            tbAnneeNaiss.Value = currentFidel.anneeNaiss

            lblInvalidMobile.Visible = currentFidel.isWrongMobile

            _initialMobile = currentFidel.mobile

            _isMailOptOut = currentFidel.isMailOptOut
            _isSMSOptOut = currentFidel.isOptOut

            chkOptinMail.Checked = Not _isMailOptOut
            chkOptInSMS.Checked = Not _isSMSOptOut

            chkEnceinte.Checked = currentFidel.enceinte
            ' With no stored delivery date the picker shows today. Because the picker is only
            ' visible when chkEnceinte is checked, that default stays hidden for non-pregnant
            ' cards.
            dtpDateAccouchement.Value = IIf(currentFidel.dateAccouchement.HasValue, currentFidel.dateAccouchement, Date.Now)

            ' Maps the stored rate back to a combo item by formatting it with the "p" format and
            ' looking for an exact text match. A null rate, a zero rate or a rate not in the
            ' option list all fall back to "<Aucun>" at index 0.
            If pnlTauxFixe.Visible Then
                Dim idx As Integer
                Dim tx As Double = 0.0
                If currentFidel.txFixe Is Nothing Then
                    idx = 0
                Else
                    tx = currentFidel.txFixe ' On ne peut pas faire CDbl directement (bug)
                    If tx = 0.0 Then
                        idx = 0
                    Else
                        idx = cbTauxFixe.FindStringExact(tx.ToString("p"))
                        If idx < 0 Then
                            idx = 0
                        End If
                    End If
                End If
                cbTauxFixe.SelectedIndex = idx
            End If
        End If

        ' Bold labels mark the fields that ValidateForm will require under the same options.
        If gGlobalOptions.FidelForceAdr Then
            lblAdr.Font = boldFont
            lblCP.Font = boldFont
        End If
        If gGlobalOptions.FidelForceMobile Or gGlobalOptions.FidelForceMailOrMobile Then
            lblMobile.Font = boldFont
        End If
        If gGlobalOptions.FidelForceMail Or gGlobalOptions.FidelForceMailOrMobile Then
            lblMail.Font = boldFont
        End If

        ' The details button, and F2 in KeyDown, only work when a callback is registered. The
        ' callback is attached as the button's Click handler.
        If FidelDetailCallback Is Nothing Then
            btDetails.Visible = False
        Else
            AddHandler btDetails.Click, FidelDetailCallback
        End If

    End Sub

    ''' <summary>
    ''' Text bindings use the default update mode, so each field is written to currentFidel when its
    ''' control validates. ValidateForm then reads both the controls and the entity.
    ''' </summary>
    Private Sub BindControls()
        'Côté droit

        tbNom.DataBindings.Add(New Binding("Text", currentFidel, "nom"))
        tbAdresse.DataBindings.Add(New Binding("Text", currentFidel, "adr"))
        tbAdresse2.DataBindings.Add(New Binding("Text", currentFidel, "adr2"))
        tbCodePostal.DataBindings.Add(New Binding("Text", currentFidel, "cp"))
        tbVille.DataBindings.Add(New Binding("Text", currentFidel, "ville"))

        tbPrenom.DataBindings.Add(New Binding("Text", currentFidel, "prenom"))
        tbTel.DataBindings.Add(New Binding("Text", currentFidel, "tel"))
        tbTelMobile.DataBindings.Add(New Binding("Text", currentFidel, "mobile"))
        tbPays.DataBindings.Add(New Binding("Text", currentFidel, "pays"))
        tbObs.DataBindings.Add(New Binding("Text", currentFidel, "observations"))
        tbEmail.DataBindings.Add(New Binding("Text", currentFidel, "email"))
        tbNumInterne.DataBindings.Add(New Binding("Text", currentFidel, "numInterne"))
        lblDateCrea.DataBindings.Add(New Binding("Value", currentFidel, "dateCreation"))
        lblNumFidel.DataBindings.Add(New Binding("Text", currentFidel, "id"))
        chkEnceinte.DataBindings.Add(New Binding("Checked", currentFidel, "enceinte"))
        ' With no date of delivery the picker shows today (a picker can't show DBNull; Mono
        ' refuses it), and the value is pushed on every change.
        dtpDateAccouchement.DataBindings.Add(New Binding("Value", currentFidel, "dateAccouchement", True, DataSourceUpdateMode.OnPropertyChanged, Date.Now))

    End Sub

    ''' <summary>
    ''' Builds the children grid with explicit columns. Hidden id and idFidel columns keep the keys
    ''' on each row. The two combo columns map the stored keys to labels taken from the
    ''' FidelEnfantGenres and FidelEnfantParentes lists.
    ''' </summary>
    Private Sub InitGridEnfants()
        ' Configuration de la colonne "genre"
        Dim genreColumn As New DataGridViewComboBoxColumn With {
            .Name = "genre",
            .HeaderText = "Genre",
            .DataPropertyName = "genre",
            .DataSource = New BindingSource(FidelEnfantGenres, Nothing),
            .ValueMember = "Key",
            .DisplayMember = "Value"
        }

        ' Configuration de la colonne "parente"
        Dim parenteColumn As New DataGridViewComboBoxColumn With {
            .Name = "parente",
            .HeaderText = "Parenté",
            .DataPropertyName = "lienParente",
            .DataSource = New BindingSource(FidelEnfantParentes, Nothing),
            .ValueMember = "Key",
            .DisplayMember = "Value"
        }

        'Ajustement des paramètres du DataGridView afin de correspondre aux données de la table
        dgvEnfants.Columns.Add(New DataGridViewTextBoxColumn With {
            .Name = "id",
            .DataPropertyName = "id",
            .Visible = False
        })
        dgvEnfants.Columns.Add(New DataGridViewTextBoxColumn With {
            .Name = "idFidel",
            .DataPropertyName = "idFidel",
            .Visible = False
        })

        'Ajout des colonnes dans le DataGridView
        dgvEnfants.Columns.Add(New DataGridViewTextBoxColumn With {
            .Name = "prenom",
            .HeaderText = "Prénom",
            .DataPropertyName = "prenom"
        })

        dgvEnfants.Columns.Add(New DataGridViewTextBoxColumn With {
            .Name = "dateNaissance",
            .HeaderText = "Naissance",
            .DataPropertyName = "dateNaissance"
        })

        ' Ajout des colonnes avec types spécifiques
        dgvEnfants.Columns.Add(genreColumn)
        dgvEnfants.Columns.Add(parenteColumn)

        ' Automatic column generation is turned off so that binding the query does not add
        ' duplicate columns next to the ones defined above.
        dgvEnfants.AutoGenerateColumns = False

        ' The grid is bound to a query on dbEnfants, so row edits are tracked apart from the card.
        dgvEnfants.DataSource = From x In dbEnfants.CarteFidelEnfant Where x.idFidel = currentFidel.id
        ' For a new card (id 0) the query finds no rows, so the panel stays hidden until AddEnfant
        ' adds a child.
        pnlEnfants.Visible = (dgvEnfants.RowCount > 0)

    End Sub

    ''' <summary>
    ''' Only the birth date column is checked. It must parse exactly as dd/MM/yyyy: "05/03/2020"
    ''' passes, while "5/3/2020" or an empty cell cancels the edit and keeps the user in the cell
    ''' with a row error.
    ''' </summary>
    Private Sub dgvEnfants_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvEnfants.CellValidating
        If dgvEnfants.Columns(e.ColumnIndex).Name = "dateNaissance" Then
            ' Vérification que la valeur n'est pas nulle et respecte le format jj/mm/aaaa
            Dim strValue As String = e.FormattedValue.ToString().Trim()

            Dim dateValue As DateTime
            If String.IsNullOrEmpty(strValue) OrElse
               Not DateTime.TryParseExact(strValue, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dateValue) Then
                e.Cancel = True
                dgvEnfants.Rows(e.RowIndex).ErrorText = "La date de naissance doit être au format jj/mm/aaaa."
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the row error once the cell edit finishes.
    ''' </summary>
    Private Sub EnfantsDataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEnfants.CellEndEdit
        ' Effacer le message d'erreur une fois la cellule validée
        dgvEnfants.Rows(e.RowIndex).ErrorText = String.Empty
    End Sub

    ''' <summary>
    ''' Saves the children alone: the card's pending field edits stay in db for OK or Cancel.
    ''' </summary>
    Private Sub dgvEnfants_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEnfants.CellValueChanged
        'save Childrens on input 
        dbEnfants.SubmitChanges()
    End Sub

    ''' <summary>
    ''' A child needs an id to link to, so the card must already be saved. At most five rows are
    ''' allowed. The child is inserted with blank fields and today's date, and the grid is rebound
    ''' to a fresh query so the new row appears.
    ''' </summary>
    Private Sub AddEnfant()
        'Vérification que la carte existe déjà
        If idClient <= 0 Then
            SyvozaMessage.Show(My.Resources.VousDevezSauverLaCarteAvantDePouvoirAjouterDesEnfants, My.Resources.CarteFidélité)
            Exit Sub
        End If
        If dgvEnfants.RowCount >= 5 Then
            SyvozaMessage.Show(My.Resources.VousNePouvezPasAjouterPlusDe5Enfants, My.Resources.CarteFidélité)
            Exit Sub
        End If
        ' dateNaissance receives the short-date string of today, giving the same kind of value the
        ' grid column shows for the other rows.
        Dim enfant As New CarteFidelEnfant With {
                .idFidel = idClient,
                .prenom = "",
                .genre = 0,
                .lienParente = 0,
                .dateNaissance = Date.Now.ToShortDateString
            }
        dbEnfants.CarteFidelEnfant.InsertOnSubmit(enfant)
        dbEnfants.SubmitChanges()
        dgvEnfants.DataSource = From x In dbEnfants.CarteFidelEnfant Where x.idFidel = currentFidel.id
        pnlEnfants.Visible = True
    End Sub

    ''' <summary>
    ''' The deletion is submitted before the grid removes the row, so a deleted child is gone from
    ''' the database even if the card is later cancelled.
    ''' </summary>
    Private Sub dgvEnfants_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles dgvEnfants.UserDeletingRow
        Dim toDelete As CarteFidelEnfant = CType(e.Row.DataBoundItem, CarteFidelEnfant)
        dbEnfants.CarteFidelEnfant.DeleteOnSubmit(toDelete)
        dbEnfants.SubmitChanges()
    End Sub

    ''' <summary>
    ''' Completes a mail address from a provider button. An empty field is refused. A field that
    ''' already has text after its "@" is refused too, while a trailing "@" is accepted. Any "@" is
    ''' removed and the button caption is appended, so "jean@" and "jean" both become "jean" plus
    ''' the caption.
    ''' </summary>
    Private Sub AddMailExtension(extension As String)
        Dim mail As String = tbEmail.Text.Trim

        If mail.Length = 0 Then
            err.SetError(tbEmail, "Le mail est vide !")
            Return
        End If

        If mail.Contains("@") And mail.Last <> "@" Then
            err.SetError(tbEmail, "Le mail contient déjà une extension")
            Return
        End If

        tbEmail.Text = mail.Replace("@", "") + extension
        tbEmail.ValidateText()
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure. Each failure sets
    ''' DialogResult to None so the modal dialog stays open. Only after all checks pass are the
    ''' unbound values copied to currentFidel and the card submitted.
    ''' </summary>
    Protected Overridable Sub ValidateForm()
        Dim idClientCree As Boolean = False
        Dim txFixe As Decimal = 0
        Dim tel As String = ""

        If Not ValidateMail() Then
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' An extension module can require the internal card number.
        If gModuleExtFidel IsNot Nothing AndAlso gModuleExtFidel.IsInternalNumMandatory AndAlso tbNumInterne.Text.Length = 0 Then
            SyvozaMessage.Show(My.Resources.LeNuméroDeCarteEstObligatoire, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' Each "force" option needs the name together with its own fields. The mail-or-mobile
        ' option accepts either contact, but any contact that is given must be in a valid format.
        If gGlobalOptions.FidelForceAdr Then
            If String.IsNullOrEmpty(tbNom.Text) OrElse String.IsNullOrEmpty(tbAdresse.Text) OrElse String.IsNullOrEmpty(tbCodePostal.Text) Then
                SyvozaMessage.Show(My.Resources.ErrorLesChampsMarquesEnGrasSontObligatoires, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If
        If gGlobalOptions.FidelForceMobile Then
            If String.IsNullOrEmpty(tbNom.Text) OrElse String.IsNullOrEmpty(tbTelMobile.Text) Then
                SyvozaMessage.Show(My.Resources.ErrorLesChampsMarquesEnGrasSontObligatoires, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            If Not cTools.IsTel(tbTelMobile.Text, tbPays.Text) Then
                SyvozaMessage.Show(My.Resources.LeNuméroDeMobileNEstPasDansLeBonFormat, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

        End If
        If gGlobalOptions.FidelForceMail Then
            If String.IsNullOrEmpty(tbNom.Text) OrElse String.IsNullOrEmpty(tbEmail.Text) Then
                SyvozaMessage.Show(My.Resources.ErrorLesChampsMarquesEnGrasSontObligatoires, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            If Not cTools.IsEmail(tbEmail.Text) Then
                SyvozaMessage.Show(My.Resources.LAdresseEMailNEstPasDansLeBonFormat, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If
        If gGlobalOptions.FidelForceMailOrMobile Then
            If String.IsNullOrEmpty(tbNom.Text) OrElse ((tbEmail.Text.Length = 0) AndAlso (tbTelMobile.Text.Length = 0)) Then
                SyvozaMessage.Show(My.Resources.ErrorLesChampsMarquesEnGrasSontObligatoires, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            If (tbEmail.Text.Length <> 0) And (Not cTools.IsEmail(tbEmail.Text)) Then
                SyvozaMessage.Show(My.Resources.LAdresseEMailNEstPasDansLeBonFormat, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' The mobile format is checked against the country field, so the same digits can pass
            ' or fail depending on tbPays.
            If (tbTelMobile.Text.Length <> 0) And (Not cTools.IsTel(tbTelMobile.Text, tbPays.Text)) Then
                SyvozaMessage.Show(My.Resources.LeNuméroDeMobileNEstPasDansLeBonFormat, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If

        ' Also fills tbNaissInvisible with the encoded day and month that are saved further down.
        If Not IsValidDateNaiss() Then
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        'Vérification que le mail n'est pas déjà utilisé
        If gGlobalOptions.FidelUniqueMail And Not tbEmail.Text.Length = 0 Then
            ' Excludes the card's own id, so an existing card keeps its own address. A new card
            ' has id 0 and is checked against all cards.
            Dim fidelExist As CarteFidel = (From x In db.CarteFidel Where x.email = tbEmail.Text And x.id <> idClient).FirstOrDefault
            If Not fidelExist Is Nothing Then
                SyvozaMessage.Show(My.Resources.LAdresseEMailEstDéjàUtiliséeParLaCarteExistingFidelId, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If

        ' The normalized mobile is stored on the card and used for the uniqueness search, so
        ' numbers written in different ways still match each other.
        tel = cTools.NormalizeTel(tbTelMobile.Text)
        currentFidel.mobileNorm = tel

        'Vérification que le tel n'est pas déjà utilisé
        If (tel.Length <> 0) And (gGlobalOptions.FidelUniqueMobile Or gGlobalOptions.FidelUniqueMobileSiMailVide) Then
            Dim fidels As List(Of Integer)

            ' With the "unique if mail empty" option and a mail on this card, only cards that have
            ' no mail and share the number block the save. Otherwise any other card with the same
            ' number blocks it. The conflicting ids are listed, e.g. "12, 40".
            If gGlobalOptions.FidelUniqueMobileSiMailVide And (Not String.IsNullOrEmpty(tbEmail.Text)) Then
                fidels = (From f In db.CarteFidel Where f.mobileNorm = tel And f.id <> idClient And f.email = "").Select(Function(f) f.id).ToList
            Else
                fidels = (From f In db.CarteFidel Where f.mobileNorm = tel And f.id <> idClient).Select(Function(f) f.id).ToList
            End If

            If fidels.Count > 0 Then
                Dim idcsv As String = String.Join(", ", fidels)
                SyvozaMessage.Show(My.Resources.LeNuméroDeMobileEstDéjàUtiliséeParLesCartesLstCartes, idcsv, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        End If

        ' An empty address is replaced before saving. An existing card gets the formatted "not
        ' filled" text with its id. A new card has no id yet, so it gets a temporary number from
        ' the clock: at 12.345 s it is 345 + 12*1000 = 12345. After the insert, that text is
        ' replaced with the formatted one using the new id.
        If String.IsNullOrEmpty(tbAdresse.Text) Then
            If idClient > 0 Then
                tbAdresse.Text = String.Format(My.Resources.NonRenseigné0, idClient)
            Else
                tbAdresse.Text = (Now.Millisecond + (Now.Second * 1000)).ToString
                idClientCree = True
            End If
            tbAdresse.ValidateText()
        End If

        'taux fixé
        If pnlTauxFixe.Visible AndAlso (cbTauxFixe.SelectedIndex > 0) Then
            ' The combo text is turned back into a fraction by stripping "%" and dividing by 100:
            ' an item showing 5 gives 0.05. Index 0, or a hidden panel, leaves it at 0.
            txFixe = CDec(cbTauxFixe.Text.Replace("%", "").Trim) / 100D
        End If

        ' A new card is queued for insert only here, after all checks have passed, so a failed
        ' check never leaves a pending insert.
        If idClient = 0 Then
            db.CarteFidel.InsertOnSubmit(currentFidel)
        End If

        currentFidel.intitule = cbIntitule.SelectedValue
        currentFidel.txFixe = txFixe
        currentFidel.dateModif = Now

        'Enregistrement de la date de naissance
        If tbNaissInvisible.Value Is DBNull.Value Then
            currentFidel.moisNaiss = Nothing
        Else
            currentFidel.moisNaiss = CType(tbNaissInvisible.Value, Short)
        End If
        If tbAnneeNaiss.Value Is DBNull.Value Then
            currentFidel.anneeNaiss = Nothing
        Else
            currentFidel.anneeNaiss = CType(tbAnneeNaiss.Value, Short)
        End If

        'Gestion de l'OptOut
        If _isMailOptOut <> Not chkOptinMail.Checked Then
            currentFidel.dateModifOptOutMail = Now
            currentFidel.isMailOptOut = Not chkOptinMail.Checked
        End If
        If _isSMSOptOut <> Not chkOptInSMS.Checked Then
            currentFidel.dateModifOptOutSMS = Now
            currentFidel.isOptOut = Not chkOptInSMS.Checked
        End If

        'Si le telephone a changé, on reinitialise l'optout
        If Not String.IsNullOrEmpty(_initialMobile) AndAlso _initialMobile <> currentFidel.mobile Then
            currentFidel.isOptOut = True
            currentFidel.isWrongMobile = False
        End If

        Try
            ' After this submit idClient holds the new id, which the second submit uses to replace
            ' the temporary address.
            db.SubmitChanges()

            If idClientCree Then
                currentFidel.adr = String.Format(My.Resources.NonRenseigné0, idClient)
                db.SubmitChanges()
            End If
        Catch ex As Exception
            ' A failure whose exception mentions the IX_CarteFidel index is shown as a duplicate
            ' customer. Other failures show the exception message. A temporary address is cleared
            ' so the next attempt generates a new one.
            If cTools.ExceptionContains(ex, "IX_CarteFidel") Then
                SyvozaMessage.Show(My.Resources.ErrorCeClientExisteDejaDansLaBaseLaCarteNePeutPasEtreCreee, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
            Else
                SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurDeCreationDuClient0, ex.Message), My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
            End If
            If idClientCree Then
                tbAdresse.Text = ""
                tbAdresse.ValidateText()
            End If
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End Try

        'Sauvegarde des clés étrangères
        If gModuleExtFidel IsNot Nothing AndAlso Not gModuleExtFidel.SaveExtFidelInfo(idClient, Nothing) Then
            SyvozaMessage.Show(My.Resources.ErreurLorsDeLaSauvegardeDeLaCarte, gModuleExtFidel.lastError, gModuleExtFidel.ModuleName)
        End If
        If _closeOnValidate Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Checks the birth date from the day, month and year boxes by building a Date, which throws
    ''' when the day does not exist in that month. Without a year, 1984 is used because it is a leap
    ''' year, so 29 February is accepted. On success it stores day + month*100 in tbNaissInvisible,
    ''' e.g. 14 March gives 314. A missing day or month clears the stored value.
    ''' </summary>
    Private Function IsValidDateNaiss() As Boolean
        validation = True
        Try
            If (tbMoisNaiss.Value Is DBNull.Value) OrElse (tbJourNaiss.Value Is DBNull.Value) Then
                tbNaissInvisible.Value = DBNull.Value
            Else
                If tbAnneeNaiss.Value Is DBNull.Value Then
                    Dim dummy = New Date(1984, CInt(tbMoisNaiss.Value), CInt(tbJourNaiss.Value))
                Else
                    'Vérification que l'année est sur 4 chiffres, sinon peut donner des erreurs
                    If CInt(tbAnneeNaiss.Value) < 1000 Then
                        SyvozaMessage.Show(My.Resources.ErrorLAnneeDeNaissanceDoitEtreSur4Chiffres, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
                        Me.ActiveControl = tbAnneeNaiss
                        tbAnneeNaiss.SelectAll()
                        Return False
                    End If
                    Dim dummy = New Date(CInt(tbAnneeNaiss.Value), CInt(tbMoisNaiss.Value), CInt(tbJourNaiss.Value))
                End If
                tbNaissInvisible.Value = CInt(tbJourNaiss.Value) + (CInt(tbMoisNaiss.Value) * 100)
            End If
            Return True
        Catch ex As Exception
            SyvozaMessage.Show(My.Resources.ErrorLaDateDeNaissanceEstInvalide, My.Resources.TxtCarteDeFidelite, , MessageBoxIcon.Error)
            Me.ActiveControl = tbJourNaiss
            tbJourNaiss.SelectAll()
            Return False
        Finally
            validation = False
        End Try
    End Function

    ''' <summary>
    ''' Also clears any previous mail error. An empty mail is valid. In AutoError mode the external
    ''' check decides the result. In AutoWarning mode the check runs for its status and icon only.
    ''' Disabled and Manual modes skip it.
    ''' </summary>
    Private Function ValidateMail() As Boolean
        err.SetError(tbEmail, "")
        btOK.Enabled = True

        If tbEmail.Text.Length = 0 Then
            Return True
        End If

        If Not cTools.IsEmail(tbEmail.Text) Then
            err.SetError(tbEmail, My.Resources.ErrorAdresseEmailInvalide)
            Return False
        End If

        If MailValidationHandler IsNot Nothing Then
            Select Case mailValidationMode
                Case MailAndMobileValidation.Disabled, MailAndMobileValidation.Manual
                    Return True
                Case MailAndMobileValidation.AutoError
                    If Not ValidateMailWithExtension() Then
                        Return False
                    End If
                Case MailAndMobileValidation.AutoWarning
                    ValidateMailWithExtension()

            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same rules as ValidateMail for the mobile field, except that there is no local format check
    ''' before the handler modes.
    ''' </summary>
    Private Function ValidateMobile() As Boolean
        err.SetError(tbTelMobile, "")
        btOK.Enabled = True

        If tbTelMobile.Text.Length = 0 Then
            Return True
        End If

        If MobileValidationHandler IsNot Nothing Then
            Select Case mobileValidationMode
                Case MailAndMobileValidation.Disabled, MailAndMobileValidation.Manual
                    Return True
                Case MailAndMobileValidation.AutoError
                    If Not ValidateMobileWithExtension() Then
                        Return False
                    End If
                Case MailAndMobileValidation.AutoWarning
                    ValidateMobileWithExtension()

            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' Calls the external mail handler, which fills in a message and a status. Ok accepts, Error
    ''' rejects, and Warning lets the user choose whether to keep the address. Acceptance shows the
    ''' validation icon and rejection shows the handler's message on the field. The status is stored
    ''' on the card in every case.
    ''' </summary>
    Private Function ValidateMailWithExtension() As Boolean
        Dim ret As Boolean
        Dim msg As String = ""
        Dim status As String = ""

        pbMailValidation.Visible = False

        err.SetError(tbEmail, "")
        Cursor.Current = Cursors.WaitCursor
        Select Case MailValidationHandler(tbEmail.Text, msg, status)
            Case ebMailValidationResult.Ok
                ret = True
            Case ebMailValidationResult.Error
                ret = False
            Case ebMailValidationResult.Warning
                ' The wait cursor is dropped before the question box so the user is not shown a
                ' busy cursor while answering.
                Cursor.Current = Cursors.Default
                If SyvozaMessage.Show(My.Resources.LaValidationDuMailARetournéLeMessageSuivant, msg, My.Resources.VoulezVousConserverCetteAdresse, My.Resources.ValidationDeMail, slTools.SyvozaMessageBoxButtons.Yes_No, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ret = True
                Else
                    ret = False
                End If
        End Select

        If ret Then
            pbMailValidation.Visible = True
        Else
            err.SetError(tbEmail, msg)
        End If

        Cursor.Current = Cursors.Default


        currentFidel.mailValidationStatus = status
        Return ret

    End Function

    ''' <summary>
    ''' Mobile counterpart of ValidateMailWithExtension. It uses the same result values and stores
    ''' the status on the card.
    ''' </summary>
    Private Function ValidateMobileWithExtension() As Boolean
        Dim ret As Boolean
        Dim msg As String = ""
        Dim status As String = ""

        pbMobileValidation.Visible = False

        err.SetError(tbTelMobile, "")
        Cursor.Current = Cursors.WaitCursor
        Select Case MobileValidationHandler(tbTelMobile.Text, msg, status)
            Case ebMailValidationResult.Ok
                ret = True
            Case ebMailValidationResult.Error
                ret = False
            Case ebMailValidationResult.Warning
                Cursor.Current = Cursors.Default
                If SyvozaMessage.Show(My.Resources.LaValidationDuMobileARetournéLeMessageSuivant, msg, My.Resources.VoulezVousConserverCeNuméro, My.Resources.ValidationDeNuméroMobile, slTools.SyvozaMessageBoxButtons.Yes_No, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ret = True
                Else
                    ret = False
                End If
        End Select

        If ret Then
            pbMobileValidation.Visible = True
        Else
            err.SetError(tbTelMobile, msg)
        End If

        Cursor.Current = Cursors.Default


        currentFidel.mobileValidationStatus = status
        Return ret

    End Function

    ''' <summary>
    ''' Enter moves to the next control while focus is between the title combo and the observations
    ''' field. Enter on observations validates the form, acting as the last step of keyboard entry.
    ''' </summary>
    Private Sub frmClient0_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        If CStr(e.KeyChar) = vbCr Then
            ' The range uses TabIndex values, so it depends on the tab order set in the designer.
            If (Me.ActiveControl.TabIndex >= cbIntitule.TabIndex) And (Me.ActiveControl.TabIndex < tbObs.TabIndex) Then
                SendKeys.Send(vbTab)
                e.Handled = True
            End If

            If Me.ActiveControl Is tbObs Then
                ' Focus moves to OK first so the observations field validates and pushes its
                ' binding before ValidateForm reads the card.
                Me.ActiveControl = btOK
                ValidateForm()
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub frmClient0_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F8 Then
            Me.ActiveControl = btOK
            ValidateForm()
            e.Handled = True
        ElseIf (e.KeyCode = Keys.F2) AndAlso FidelDetailCallback IsNot Nothing Then
            btDetails.PerformClick()
        End If
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click
        Call utils.AddFidelPrint(Me.currentFidel.id, EtiqPrintOpt.FidelWebSite)
    End Sub

    ''' <summary>
    ''' Splits the encoded value: 314 Mod 100 = 14 for the day and 314 \ 100 = 3 for the month.
    ''' </summary>
    Private Sub tbNaissInvisible_ValueChanged(sender As Object, e As EventArgs) Handles tbNaissInvisible.ValueChanged
        If validation Then Return
        tbJourNaiss.Value = CInt(tbNaissInvisible.Value) Mod 100
        tbMoisNaiss.Value = CInt(tbNaissInvisible.Value) \ 100

    End Sub

    ''' <summary>
    ''' Fills the city from the postal code. When no city is found, whatever the user typed is kept.
    ''' </summary>
    Private Sub tbCodePostal_Validated(sender As Object, e As EventArgs) Handles tbCodePostal.Validated
        Dim vi As String

        vi = slCommun.Utils.GetCity(tbCodePostal.Text)
        If vi IsNot Nothing Then
            tbVille.Text = vi
            tbVille.ValidateText()
        End If
    End Sub

    Private Sub btValidateMail_Click(sender As Object, e As EventArgs) Handles btValidateMail.Click
        ValidateMailWithExtension()
    End Sub

    Private Sub btMailOrange_Click(sender As Object, e As EventArgs) Handles btMailOrange.Click
        AddMailExtension(CType(sender, Button).Text)
    End Sub

    Private Sub btMailHotmailFr_Click(sender As Object, e As EventArgs) Handles btMailHotmailFr.Click
        AddMailExtension(CType(sender, Button).Text)
    End Sub

    Private Sub btMailHotmailCom_Click(sender As Object, e As EventArgs) Handles btMailHotmailCom.Click
        AddMailExtension(CType(sender, Button).Text)
    End Sub

    Private Sub btMailYahoo_Click(sender As Object, e As EventArgs) Handles btMailYahoo.Click
        AddMailExtension(CType(sender, Button).Text)
    End Sub

    Private Sub btMailGmail_Click(sender As Object, e As EventArgs) Handles btMailGmail.Click
        AddMailExtension(CType(sender, Button).Text)
    End Sub

    Private Sub btMailFree_Click(sender As Object, e As EventArgs) Handles btMailFree.Click
        AddMailExtension(CType(sender, Button).Text)
    End Sub

    ''' <summary>
    ''' The delivery-date picker is only shown for a pregnant customer.
    ''' </summary>
    Private Sub chkEnceinte_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnceinte.CheckedChanged
        dtpDateAccouchement.Visible = chkEnceinte.Checked
    End Sub

    Private Sub btAddEnfant_Click(sender As Object, e As EventArgs) Handles btAddEnfant.Click
        AddEnfant()
    End Sub

    ''' <summary>
    ''' Saves without closing. The flag is restored right after so that OK and the keyboard
    ''' shortcuts still close the dialog on success.
    ''' </summary>
    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        _closeOnValidate = False
        ValidateForm()
        _closeOnValidate = True
    End Sub
End Class
