' A modal dialog edits supplier rows that DSFourn loads and dvFourn exposes to the list lstFourn,
' whose selected row drives the bound editing tabs. ShowDialog fills the data set, which raises
' BeforeFill to restrict it to supplier rows with a nonzero id, then binds the list. Rounding
' fields are kept in sync with UcArrondi1, and the TVA type field with four radio buttons; each
' pair has its own flag so that a programmatic update does not echo back. Edits reach the current
' row through EndCurrentEdit, ValidateChanges writes them to the store, and Cancel asks before
' dropping pending changes.
Imports C1.Data
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slTools

Public Class FrmFourn
    ''' <summary>
    ''' Starts True so the rounding handlers ignore events raised while the form is built and
    ''' filled. ShowDialog clears it when rows exist, and AddFourn clears it after creating a row;
    ''' otherwise it is set only for the length of one sync, which stops the two-way updates from
    ''' looping.
    ''' </summary>
    Private _changing As Boolean = True
    ''' <summary>
    ''' Guards only the TVA field and radio button pair. It starts False because the field handler
    ''' also skips DBNull values.
    ''' </summary>
    Private _changingTVA As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Filling and binding happen here, before MyBase.ShowDialog, so the list is populated when the
    ''' dialog first paints.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        UcArrondi1.InitControl()
        Me.RequiredAccess = UserAccess.Write
        SetIcon(My.Resources.fourn_16)

        DSFourn.Fill()
        With lstFourn
            .BeginUpdate()
            .ValueMember = "id"
            .DisplayMember = "raison_sociale"
            .DataSource = dvFourn
            .EndUpdate()
        End With

        ' With no rows, rename and the tabs stay disabled and _changing stays True, which keeps
        ' the rounding sync off until AddFourn creates a row.
        If dvFourn.Count = 0 Then
            btRename.Enabled = False
            dTabFourn.Enabled = False
        Else
            _changing = False
        End If

        SetTabVisualStyle(dTabFourn)
        HelpIndex = 35
        Return MyBase.ShowDialog()
    End Function


    ''' <summary>
    ''' Commits the pending edit so the last typed value reaches the row before Update writes it.
    ''' </summary>
    Private Sub ValidateChanges()
        ' Validation de la donnée
        BindingContext(dvFourn).EndCurrentEdit()

        Try
            DSFourn.Update()
        Catch ex As C1.Data.OperationFailureException

            ' On a failed update, one of two messages chosen by CanUsePR says that a supplier name
            ' probably clashes with another name. The method returns without resetting
            ' gFournGroup.
            If CanUsePR() Then
                SyvozaMessage.Show(My.Resources.ErrorImpossibleDeMettreAJour, My.Resources.ErrorUnDesNomsDeFournisseurCorrespondProbablementAUnNomDeClient, My.Resources.TxtRenommezCeFournisseur, My.Resources.TitleGestionDesFournisseurs, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                SyvozaMessage.Show(My.Resources.ErrorImpossibleDeMettreAJour, My.Resources.ErrorUnDesNomsDeFournisseurCorrespondProbablementAUnNomDeMag, My.Resources.TxtRenommezCeFournisseur, My.Resources.TitleGestionDesFournisseurs, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' None keeps the dialog open so the user can rename the supplier and retry.
            DialogResult = DialogResult.None
            Return
        End Try

        ' Reset du cache de données
        gFournGroup.ResetData()

        DialogResult = DialogResult.OK
    End Sub


#Region "Gestion des listes déroulantes et controles sur les arrondis"

    ''' <summary>
    ''' Pushes the bound field into UcArrondi1. DBNull is skipped because CInt would throw on it.
    ''' </summary>
    Private Sub lblTypeArrondi_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTypeArrondi.ValueChanged
        If _changing = False Then
            _changing = True
            If lblTypeArrondi.Value IsNot System.DBNull.Value Then
                UcArrondi1.type = CInt(lblTypeArrondi.Value)
            End If
            _changing = False
        End If
    End Sub

    Private Sub lblDirectionArrondi_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDirectionArrondi.ValueChanged
        If _changing = False Then
            _changing = True
            If lblDirectionArrondi.Value IsNot System.DBNull.Value Then
                UcArrondi1.sens = CInt(lblDirectionArrondi.Value)
            End If
            _changing = False
        End If
    End Sub

    Private Sub lblUniteArrondi_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUniteArrondi.ValueChanged
        If _changing = False Then
            _changing = True
            If lblUniteArrondi.Value IsNot System.DBNull.Value Then
                UcArrondi1.unite = lblUniteArrondi.Value
            End If
            _changing = False
        End If
    End Sub

    ''' <summary>
    ''' The reverse direction: the control's value is written to the bound field, and EndCurrentEdit
    ''' commits it to the current dvFourn row at once.
    ''' </summary>
    Private Sub UcArrondi1_typeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcArrondi1.TypeChanged
        If _changing = False Then
            _changing = True
            lblTypeArrondi.Value = CInt(UcArrondi1.type)
            Me.BindingContext(dvFourn).EndCurrentEdit()
            _changing = False
        End If
    End Sub

    Private Sub UcArrondi1_sensChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcArrondi1.SensChanged
        If _changing = False Then
            _changing = True
            lblDirectionArrondi.Value = CInt(UcArrondi1.sens)
            Me.BindingContext(dvFourn).EndCurrentEdit()
            _changing = False
        End If
    End Sub

    Private Sub UcArrondi1_uniteChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcArrondi1.UniteChanged
        If _changing = False Then
            _changing = True
            lblUniteArrondi.Value = UcArrondi1.unite
            Me.BindingContext(dvFourn).EndCurrentEdit()
            _changing = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' In demo mode, creation stops once dvFourn already holds 3 rows. GetInputCheck receives a
    ''' 32-character limit and the view, and a Nothing result ends the method without adding a row.
    ''' </summary>
    Private Sub AddFourn()
        If IsDemoMode() Then
            If dvFourn.Count >= 3 Then
                SyvozaMessage.Show(My.Resources.TxtVotreApplicationEstEnModeDemo, My.Resources.TxtVousNePouvezPasCreerPlusDe3Fournisseurs, My.Resources.TitleDEMO)
                Exit Sub
            End If
        End If
        Dim s As String = GetInputCheck(My.Resources.TxtNomDuFournisseur, 32, dvFourn)
        If s IsNot Nothing Then
            Dim dr As C1.Data.C1DataRow
            dr = dvFourn.AddNew
            dr.BeginEdit()
            dr("raison_sociale") = s
            dr("type") = DestType.Fournisseur
            dr("marge") = 0
            dr("remise") = 0
            dr("type_arrondi") = TypeArrondi.Classique
            dr("formule_arrondi") = SensArrondi.Haut
            dr("unite_arrondi") = 0
            ' Stored as the base rate times 100; for example, a base of 0.2 is stored as 20.
            dr("transportTVA") = gTVAMgr.GetBaseTVA * 100
            dr("typeTVA") = TypeTVA.National
            dr("tauxChange") = 1 'Par defaut
            dr.EndEdit()
            dvFourn.Refresh()

            ' The list now has a row to edit, so the rounding sync is enabled here; this covers a
            ' dialog that opened empty.
            _changing = False
            ' Selecting by the new id moves the binding position to the new row, so the tabs show
            ' its values.
            lstFourn.SelectedValue = dr("id")

            'Active les boutons et les controls
            btRename.Enabled = True
            dTabFourn.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The current name is passed in as the default text.
    ''' </summary>
    Private Sub RenameFourn()
        Dim s As String
        With lstFourn
            s = GetInputCheck(My.Resources.TxtRenommageFournisseur, 32, dvFourn, .Text)
        End With
        If s IsNot Nothing Then
            Dim dr As C1.Data.C1DataRow
            Dim item As Integer
            ' The list index addresses dvFourn directly because the list is bound to that view in
            ' the same order.
            item = lstFourn.SelectedIndex
            dr = dvFourn.Item(item)
            dr("raison_sociale") = s
            ' Refresh can reorder the rows, so the row is reselected by id rather than by index.
            dvFourn.Refresh()
            lstFourn.SelectedValue = dr("id")
        End If
    End Sub

    ''' <summary>
    ''' An empty text removes the filter. Otherwise PrepareDataviewLikeSearch builds a contains
    ''' match on raison_sociale.
    ''' </summary>
    Private Sub FilterFournList()
        If tbFournFilter.Text.Length = 0 Then
            dvFourn.RowFilter = ""
        Else
            dvFourn.RowFilter = cTools.PrepareDataviewLikeSearch("raison_sociale", cTools.SearchMode.Contains, tbFournFilter.Text)
        End If

        'Gestion de l'affichage des boutons
        If lstFourn.Items.Count() > 0 Then
            btRename.Enabled = True
            dTabFourn.Enabled = True
        Else
            btRename.Enabled = False
            dTabFourn.Enabled = False
        End If
    End Sub

#Region "Gestion du control type TVA"
    ''' <summary>
    ''' Maps the stored byte value to a radio button; a value that matches no Case leaves the
    ''' buttons as they are.
    ''' </summary>
    Private Sub lblTypeTVA_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTypeTVA.ValueChanged
        If _changingTVA OrElse lblTypeTVA.Value Is System.DBNull.Value Then
            Exit Sub
        End If
        ' Set while the buttons change, so ChangingTVACheck does not write the same value back.
        _changingTVA = True
        Select Case CByte(lblTypeTVA.Value)
            Case TypeTVA.International
                rbInternational.Checked = True
            Case TypeTVA.National
                rbNational.Checked = True
            Case TypeTVA.IntraCommunautaire
                rbCE.Checked = True
            Case TypeTVA.FranchiseExoneration
                rbFrExo.Checked = True
        End Select
        _changingTVA = False
    End Sub

    ''' <summary>
    ''' The Else branch covers rbFrExo and also the case where no button is checked. CheckedChanged
    ''' fires for both the button losing the check and the one gaining it, so this method can run
    ''' twice per click.
    ''' </summary>
    Private Sub ChangingTVACheck()
        If Not _changingTVA Then
            _changingTVA = True
            If rbNational.Checked = True Then
                lblTypeTVA.Value = TypeTVA.National
            ElseIf rbInternational.Checked = True Then
                lblTypeTVA.Value = TypeTVA.International
            ElseIf rbCE.Checked = True Then
                lblTypeTVA.Value = TypeTVA.IntraCommunautaire
            Else
                lblTypeTVA.Value = TypeTVA.FranchiseExoneration
            End If
            ' Commits the new TVA type to the current row immediately, so Cancel's HasChanges
            ' check and Update both see it.
            Me.BindingContext(dvFourn).EndCurrentEdit()
            _changingTVA = False
        End If
    End Sub
#End Region

#Region "Eventhandlers"

    Private Sub rbNational_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNational.CheckedChanged
        ChangingTVACheck()
    End Sub

    Private Sub rbInternational_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInternational.CheckedChanged
        ChangingTVACheck()
    End Sub

    Private Sub rbCE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCE.CheckedChanged
        ChangingTVACheck()
    End Sub

    Private Sub rbFrExo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFrExo.CheckedChanged
        ChangingTVACheck()
    End Sub

    Private Sub tbFournFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFournFilter.TextChanged
        FilterFournList()
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts: F3 adds a supplier, F4 renames it when allowed, F5 to F7 switch tabs,
    ''' and F8 confirms.
    ''' </summary>
    Private Sub frmFourn_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F3
                AddFourn()
            Case Keys.F4
                If btRename.Enabled Then RenameFourn()
            Case Keys.F5
                dTabFourn.SelectedTab = tpFourn
            Case Keys.F6
                dTabFourn.SelectedTab = tpParam
            Case Keys.F7
                dTabFourn.SelectedTab = tpBanque
            Case Keys.F8
                ' Moving focus to btOK first makes the focused control validate, for example
                ' tbCodePostal_Validated, before the changes are committed.
                ActiveControl = btOK
                ValidateChanges()
        End Select
    End Sub

    Private Sub btAddFourn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAddFourn.Click
        AddFourn()
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateChanges()
    End Sub

    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCancel.Click
        ' Commits the current edit first so HasChanges also counts the last edit.
        BindingContext(dvFourn).EndCurrentEdit()

        ' Vérifie s'il reste des changements en attente
        If DSFourn.HasChanges Then
            ' Only the No answer sets None and keeps the dialog open; Yes and Cancel leave
            ' DialogResult unchanged.
            If SyvozaMessage.Show(My.Resources.TxtVoulezVousAbandonnerLesModificationsEnCours, My.Resources.TitleGestionDesFournisseurs, SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = DialogResult.No Then
                DialogResult = DialogResult.None
            End If
        End If
    End Sub

    Private Sub btRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btRename.Click
        RenameFourn()
    End Sub

    Private Sub btPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ' Yes (Nom) keeps the name order, and No (Code) sorts the view by id for printing.
        Using frm As New frmMessageBox()
            frm.YesText = "Nom"
            frm.NoText = "Code"
            If frm.ShowDialog(My.Resources.TxtSelectionnezLOrdreDeTriDeLImpression, My.Resources.TitleGestionDesFournisseurs, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                dvFourn.Sort = "id"
            End If
        End Using

        ' Holding Shift while clicking passes True to PrintFournClient.
        PrintFournClient(dvFourn, My.Resources.TxtListeDesFournisseurs, (Control.ModifierKeys And Keys.Shift) = Keys.Shift)

        ' Restores the name order that the list uses, whatever order was chosen for printing.
        dvFourn.Sort = "raison_sociale"
    End Sub
#End Region

    Private Sub tbCodePostal_Validated(sender As Object, e As EventArgs) Handles tbCodePostal.Validated
        ' Once the postcode is validated, the city field is overwritten with GetCity's result.
        tbVille.Text = GetCity(tbCodePostal.Text)
    End Sub

    Private Sub DSFourn_BeforeFill(sender As Object, e As FillEventArgs) Handles DSFourn.BeforeFill
        ' These conditions exclude the row with id 0 and keep only the supplier type, which is the
        ' same type AddFourn assigns to new rows.
        e.Filter.Add(New FilterCondition(DSFourn, dvFourn.TableViewName, "id <> 0"))
        e.Filter.Add(New FilterCondition(DSFourn, dvFourn.TableViewName, "type=" & DestType.Fournisseur))
    End Sub
End Class
