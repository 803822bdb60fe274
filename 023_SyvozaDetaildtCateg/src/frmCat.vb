' Edits a product category in a modal dialog: its name, its VAT rate, its list of sub-categories,
' and the size grids and colour ranges it is linked to. Sub-category additions, renames and
' deletions are only recorded in memory while the dialog is open. The checked grids and ranges
' come straight from the two checked lists. On OK or F8, ValidateForm writes everything inside a
' single transaction: first the category row, then the sub-categories, then the grid links, then
' the range links. Any failure rolls the whole transaction back and keeps the dialog open.
Imports Syvoza.slConnect
Imports Syvoza.slCommun.SqlUtils
Imports System.Linq
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports Syvoza.slTools.SyvozaMessage
Imports Syvoza.slBase
Imports Syvoza.slCommun

Partial Public Class frmCat
    ''' <summary>
    ''' Opens the dialog for a new category called nomCat: id -1 selects creation mode, and VAT id 0
    ''' is the initial selection.
    ''' </summary>
    Overloads Function ShowDialog(ByVal nomCat As String) As Windows.Forms.DialogResult
        Return ShowDialog(-1, nomCat, 0)
    End Function

    ''' <summary>
    ''' -1 means the category does not exist yet; any other value is the id of the category being
    ''' edited.
    ''' </summary>
    Private _idCat As Integer
    ''' <summary>
    ''' One entry per row of the tva table: the id is the row id and the displayed value is the rate
    ''' as text; it is bound as the combo's data source.
    ''' </summary>
    Private _arrayTVA As New List(Of ListItem)
    ''' <summary>
    ''' Pending sub-category changes, keyed by the name as it will be saved. A value of -1 means
    ''' insert, a value below -1 holds a negated id to delete, and a positive value holds an
    ''' existing id to rename to the key. SaveSCat turns these entries into SQL.
    ''' </summary>
    Private _hashModifSCat As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' VAT id at opening; ValidateForm only issues an UPDATE when the selection differs from it.
    ''' </summary>
    Private _idTVAInit As Integer

    ''' <summary>
    ''' Sets up the form, fills the sub-category, VAT, grid and range lists, then shows the dialog
    ''' modally.
    ''' </summary>
    Overloads Function ShowDialog(ByVal idCat As Integer, ByVal nomCat As String, ByVal idTVA As Integer) As Windows.Forms.DialogResult
        SetIcon(My.Resources.categ_16)
        _idCat = idCat
        _idTVAInit = idTVA

        lblName.Text = nomCat
        ' In creation mode the user may first pick an existing category whose sub-categories are
        ' copied as a starting list.
        If idCat = -1 Then
            Text = "Nouvelle catégorie"

            'Remplissage automatique de la liste des sous catégories depuis une catégorie déja existante
            Using frm As New frmCatCopySCat()
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim lst As List(Of String) = GetListOfStringFromDB( _
                        String.Format("select nom from SousCategorie where idCat={0} order by nom", frm.RefCat))
                    For Each val As String In lst
                        ' Copied names become pending inserts (-1), so they are saved under the
                        ' new category and the reference category is left unchanged.
                        _hashModifSCat.Add(val, -1)
                        lstScat.Items.Add(New ListItem(val, -1))
                    Next
                End If
            End Using
        Else
            Text = "Modification de catégorie"
            ' In edit mode the list items carry the real database ids, which RenameSCat and
            ' DeleteSCat rely on.
            FillListBox(lstScat, String.Format("select id, nom from SousCategorie where idCat={0} order by nom", _
                         idCat))
        End If

        'Remplissage de la liste des TVA
        Using cmd As New SqlClient.SqlCommand("select id, tva from tva", slConnect.defs.gTxMgr.cx)
            ' Reads through the shared transaction manager's connection; column 0 is read as the
            ' id (Int32) and column 1 as the rate (Decimal).
            Dim r As SqlClient.SqlDataReader = cmd.ExecuteReader
            While r.Read
                _arrayTVA.Add(New ListItem(r.GetDecimal(1).ToString, r.GetInt32(0)))
            End While
            r.Close()
        End Using
        cbTVA.DisplayMember = "Value"
        cbTVA.ValueMember = "id"
        cbTVA.DataSource = _arrayTVA
        ' Setting the data source before SelectedValue is needed so the stored VAT id can be
        ' matched against a loaded item.
        cbTVA.SelectedValue = idTVA

        ' Passing True checks the grids and ranges already linked when editing an existing
        ' category.
        LoadGri(True)
        LoadGam(True)

        Return MyBase.ShowDialog
    End Function

    ''' <summary>
    ''' Checks that at least one grid, one range and one sub-category are present, then saves
    ''' everything; returns True only after a commit. On False the caller keeps the dialog open.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        If cLstGri.CheckedItems.Count = 0 Then
            SyvozaMessage.Show("Une catégorie doit avoir au moins une grille de taille", "Gestion des catégories")
            Return False
        End If
        If cLstGam.CheckedItems.Count = 0 Then
            SyvozaMessage.Show("Une catégorie doit avoir au moins une gamme de couleur", "Gestion des catégories")
            Return False
        End If
        If lstScat.Items.Count = 0 Then
            SyvozaMessage.Show("Une catégorie doit avoir au moins une sous catégorie", "Gestion des catégories")
            Return False
        End If

        Try
            Dim idTva As Integer = CInt(cbTVA.SelectedValue)
            ' The category is written first because SaveSCat, SaveGri and SaveGam all need its id,
            ' which is only known after AddCateg for a new category.
            slConnect.defs.gTxMgr.StartTransaction()

            'Création de la catégorie
            Dim idCat As Integer
            If _idCat = -1 Then
                ' The stored procedure returns the new category id through the output parameter
                ' "id".
                Using cmd As New cProcExec("AddCateg")
                    cmd.AddParam("nom", lblName.Text, 50, ParameterDirection.Input)
                    cmd.AddParam("idTVA", idTva)
                    cmd.AddParam("id", 0, ParameterDirection.Output)
                    cmd.Exec()
                    idCat = cmd.IntParamValue("id")
                End Using
            Else
                idCat = _idCat
                ' Only an existing category can need a VAT update; a new one already received
                ' idTVA through AddCateg.
                If _idTVAInit <> idTva Then
                    Dim msgTVA As String = ExecuteCommandInTransaction(String.Format("UPDATE Categorie SET idTVA = '{0}' WHERE (id = {1})", idTva, _idCat))
                    ' ExecuteCommandInTransaction's result is treated as an error message when it
                    ' is not Nothing; this convention is used for every write in this form.
                    If msgTVA <> Nothing Then
                        SyvozaMessage.Show(String.Format("Une erreur s'est produite durant le stockage de la TVA {0}:", _
                                                idTva), msgTVA, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        slConnect.defs.gTxMgr.RollbackTransaction()
                        Return False
                    End If
                End If
            End If

            'Modification de la liste des sous catégorie
            If Not SaveSCat(idCat) Then
                slConnect.defs.gTxMgr.RollbackTransaction()
                Return False
            End If

            'Sauvegarde de la liste des grilles de tailles
            If Not SaveGri(idCat) Then
                slConnect.defs.gTxMgr.RollbackTransaction()
                Return False
            End If

            'Sauvegarde de la liste des gammes
            If Not SaveGam(idCat) Then
                slConnect.defs.gTxMgr.RollbackTransaction()
                Return False
            End If

            ' Reached only when every step has succeeded, so the category, sub-categories and
            ' links are committed together.
            slConnect.defs.gTxMgr.CommitTransaction()

            Return True
        Catch ex As Exception
            SyvozaMessage.Show("Une erreur s'est produite durant le stockage de la catégorie:", _
                      ex.Message, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Exceptions from the procedure call or the reader-based steps end in the same
            ' rollback as the step failures above.
            slConnect.defs.gTxMgr.RollbackTransaction()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A new (unsaved) entry is simply forgotten. An existing one is marked for deletion only when
    ''' no Model row references it; otherwise it stays and the reference count is shown.
    ''' </summary>
    Private Sub DeleteSCat()
        If Not lstScat.SelectedItem Is Nothing Then
            Dim idScat As Integer = CType(lstScat.SelectedItem, ListItem).ID
            If idScat = -1 Then
                _hashModifSCat.Remove(lstScat.Text)
                lstScat.Items.RemoveAt(lstScat.SelectedIndex)
            Else
                Dim nbRef As Integer = GetIntegerFromBase( _
                    String.Format("SELECT COUNT(*) " & _
                        "FROM Model " & _
                        "WHERE (idSCat = {0})", idScat))

                If nbRef = 0 Then
                    ' Indexing by the displayed name also replaces a pending rename of that item,
                    ' e.g. id 12 renamed to "Jupes" then deleted becomes "Jupes" -> -12, which
                    ' SaveSCat turns into DELETE ... WHERE id = 12.
                    _hashModifSCat(lstScat.Text) = -idScat
                    lstScat.Items.RemoveAt(lstScat.SelectedIndex)
                Else
                    SyvozaMessage.Show(String.Format("Cette sous catégorie est liée à {0} modèles.", nbRef), _
                                     My.Resources.ErrorTxtSonEffacementEstImpossible, "Gestion des catégories", _
                                     SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a new name and rejects it if it contains an apostrophe, if it is already shown in
    ''' the list, or if it is still a key among the pending changes.
    ''' </summary>
    Private Sub RenameSCat()
        If Not lstScat.SelectedItem Is Nothing Then
            Dim idScat As Integer = CType(lstScat.SelectedItem, ListItem).ID
            Dim newVal As String = GetInput("Nouveau nom de sous catégorie", 50, lstScat.Text)
            If Not newVal Is Nothing Then
                'La sous catégorie a-t-elle une apostrophe dans son nom ?
                If newVal.Contains("'") Then
                    SyvozaMessage.Show("Une sous catégorie ne peut pas contenir le caractère '", "Gestion des catégories", _
                                       SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                'La sous catégorie existe elle déja ?
                If FindStringInListBox(lstScat, newVal) >= 0 Then
                    SyvozaMessage.Show(My.Resources.TxtCeNomExisteDejaDansLaListe, "Gestion des catégories", _
                                       SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                'Ce nom est déjà présent dans les modifications en attente de cette boite de dialogue
                If _hashModifSCat.ContainsKey(newVal) Then
                    ' A key can still be pending while absent from the list, for example the old
                    ' name of a deleted item; reusing it would overwrite that pending change.
                    SyvozaMessage.Show("Ce nom existe déjà dans la liste des éléments à modifier.", _
                              "Validez vos modification avant d'effectuer ce renommage.", _
                              "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                'On sauvegarde la modification
                If idScat = -1 OrElse _hashModifSCat.ContainsKey(lstScat.Text) Then
                    _hashModifSCat.Remove(lstScat.Text)
                End If
                ' Example: existing id 12 "Robes" renamed to "Jupes" gives "Jupes" -> 12, an
                ' UPDATE at save time. A new item keeps -1 under its new name, so it is still
                ' inserted once, with the final name. An item renamed again drops its previous
                ' pending key first.
                _hashModifSCat.Add(newVal, idScat)

                'On change l'affichage
                lstScat.Items.RemoveAt(lstScat.SelectedIndex)
                ' The item is removed and added again rather than edited in place, so the list
                ' shows the new text with the same id.
                lstScat.Items.Add(New ListItem(newVal, idScat))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a name as a pending insert, or restores an item whose deletion is pending under the
    ''' same name.
    ''' </summary>
    Private Sub AddSCat()

        ' In demo mode the list is capped at three entries, counting both saved and unsaved
        ' entries.
        If slCommun.Utils.IsDemoMode() AndAlso lstScat.Items.Count >= 3 Then
            SyvozaMessage.Show("Votre application est en mode démo.", "Vous ne pouvez pas créer plus de 3 sous catégories", "DEMO")
            Exit Sub
        End If


        Dim newVal As String = GetInput("Nouvelle sous catégorie", 50)
        If Not newVal Is Nothing Then
            'Une sous caté ne doit pas avoir de ' dans son nom
            If newVal.Contains("'") Then
                SyvozaMessage.Show("Une sous catégorie ne peut pas contenir le caractère '", "Gestion des catégories", _
                                   SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            'La sous catégorie existe elle déja ?
            If FindStringInListBox(lstScat, newVal) >= 0 Then
                SyvozaMessage.Show(My.Resources.TxtCeNomExisteDejaDansLaListe, "Gestion des catégories", _
                                   SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' A pending key that is not in the list is a deletion marker (-id); negating it gives
            ' back the real id, and dropping the key cancels the delete.
            If _hashModifSCat.ContainsKey(newVal) Then
                'Si la nouvelle sous-cat' a déja été supprimée, on la restaure
                lstScat.Items.Add(New ListItem(newVal, -_hashModifSCat.Item(newVal)))
                _hashModifSCat.Remove(newVal)

                'On vient de restaurer une ligne précédemment supprimée
            Else
                _hashModifSCat.Add(newVal, -1)
                lstScat.Items.Add(New ListItem(newVal, -1))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replays the pending changes in dictionary order within the open transaction and stops at the
    ''' first failure. Entries already written are left for the caller's rollback.
    ''' </summary>
    Private Function SaveSCat(ByVal idCat As Integer) As Boolean
        Dim cnt As String
        For Each val As String In _hashModifSCat.Keys
            Dim idScat As Integer = _hashModifSCat.Item(val)
            ' Example: {"Pulls" -> -1, "Robes" -> -12, "Jupes" -> 7} gives an INSERT for Pulls
            ' under idCat, a DELETE of id 12 and a rename of id 7 to Jupes.
            Select Case idScat
                Case -1
                    'Cette sous cat' doit être ajoutée
                    cnt = ExecuteCommandInTransaction( _
                        String.Format("INSERT INTO SousCategorie (nom, idCat) VALUES ('{0}', {1})", val.Replace("'", "''"), _
                                      idCat))
                    If cnt <> Nothing Then
                        SyvozaMessage.Show(String.Format("Une erreur s'est produite durant l'ajout de la sous catégorie {0}:", _
                                                val), cnt, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                Case Is < -1
                    'cette sous cat' doit être supprimée
                    cnt = ExecuteCommandInTransaction( _
                        "DELETE FROM SousCategorie" & _
                        " WHERE id = " & -idScat)
                    If cnt <> Nothing Then
                        SyvozaMessage.Show(String.Format("Une erreur s'est produite durant l'effacement de la sous catégorie {0}:", _
                                                val), cnt, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                Case Is > 0
                    'cette sous cat' doit être renommée
                    cnt = ExecuteCommandInTransaction( _
                        String.Format("UPDATE SousCategorie SET nom = '{0}' WHERE (id = {1})", val.Replace("'", "''"), idScat))
                    If cnt <> Nothing Then
                        SyvozaMessage.Show(String.Format("Une erreur s'est produite durant le renommage de la sous catégorie {0}:", _
                                                val), cnt, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
            End Select
        Next

        Return True
    End Function

    ''' <summary>
    ''' Binds every grid except id 0, sorted by name, and optionally checks the grids already linked
    ''' to the category being edited.
    ''' </summary>
    Private Sub LoadGri(ByVal selectDefaultItems As Boolean)
        'Chargement des grilles
        Using db As New dcCategDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Clearing the data source first forces the checked list to rebind when LoadGri is
            ' called again after a grid is created.
            cLstGri.DataSource = Nothing
            cLstGri.DataSource = (From g In db.Grilles _
                                 Where g.id <> 0 _
                                 Order By g.nom _
                                 Select New ListItem(g.nom, g.id))
            ' Skipped for a new category (no links exist yet) and when AddGri reloads, since
            ' AddGri restores the user's current checks itself.
            If _idCat <> -1 AndAlso selectDefaultItems Then
                Dim lstGri As List(Of Integer) = (From g In db.Cat_Gris _
                                                  Where g.idCat = _idCat _
                                                  Select g.idGri).ToList()
                cLstGri.CheckListItems(lstGri)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Replaces all of the category's grid links: deletes them, then inserts one row per checked
    ''' grid; relies on the caller's rollback if any insert fails.
    ''' </summary>
    Private Function SaveGri(ByVal idCat As Integer) As Boolean
        Dim cnt As String = ExecuteCommandInTransaction("DELETE FROM Cat_Gri" & _
                                                         " WHERE idCat = " & idCat)
        If cnt <> Nothing Then
            SyvozaMessage.Show("Une erreur s'est produite durant la modification des grilles", _
                      cnt, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            For Each val As ListItem In cLstGri.CheckedItems
                cnt = ExecuteCommandInTransaction(String.Format("INSERT INTO Cat_Gri (idCat, idGri) VALUES ({0}, {1})", _
                                                                idCat, val.ID))
                If cnt <> Nothing Then
                    SyvozaMessage.Show("Une erreur s'est produite durant la modification des grilles.", _
                              cnt, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Next

            Return True
        End If
    End Function

    ''' <summary>
    ''' Prompts for a grid name until it is not already in the list or the prompt is cancelled; a
    ''' duplicate shows a message and prompts again.
    ''' </summary>
    Private Sub AddGri()
        Dim newVal As String
        While True
            newVal = GetInput("Nouvelle Grille", 50)
            If newVal Is Nothing Then Exit While

            'Ce nom existe il déja dans la liste ?
            If cLstGri.ContainsValue(newVal) Then
                SyvozaMessage.Show("Ce nom de grille est déjà dans la liste", "Gestion des catégories")
            Else
                Using frm As New frmGri
                    ' frmGri with id -1 creates the grid; only on OK is its new id read back.
                    If frm.ShowDialog(-1, newVal) = Windows.Forms.DialogResult.OK Then
                        'Ajout de la ligne dans la liste
                        Dim lst As List(Of Integer) = cLstGri.CheckedListItemIds()
                        lst.Add(frm.IdGri)
                        LoadGri(False)
                        ' Re-checks the previous selection plus the newly created grid.
                        cLstGri.CheckListItems(lst)
                    End If
                End Using
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Same loading scheme as LoadGri, applied to colour ranges (Gammes) and their links in
    ''' Cat_Gam.
    ''' </summary>
    Private Sub LoadGam(ByVal selectDefaultItems As Boolean)
        'Chargement des gammes
        Using db As New dcCategDataContext(slConnect.defs.gDBConfigMgr.cxString)
            cLstGam.DataSource = Nothing
            cLstGam.DataSource = (From g In db.Gammes _
                                 Where g.id <> 0 _
                                 Order By g.nom _
                                 Select New ListItem(g.nom, g.id))
            If _idCat <> -1 AndAlso selectDefaultItems Then
                Dim lstgam As List(Of Integer) = (From g In db.Cat_Gams _
                                                  Where g.idCat = _idCat _
                                                  Select g.idGam).ToList()
                cLstGam.CheckListItems(lstgam)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same delete-then-reinsert replacement as SaveGri, for the category's colour range links.
    ''' </summary>
    Private Function SaveGam(ByVal idCat As Integer) As Boolean
        Dim cnt As String = ExecuteCommandInTransaction("DELETE FROM Cat_Gam" & _
                                                         " WHERE idCat = " & idCat)
        If cnt <> Nothing Then
            SyvozaMessage.Show("Une erreur s'est produite durant la modification des gammes", _
                      cnt, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            For Each val As ListItem In cLstGam.CheckedItems
                cnt = ExecuteCommandInTransaction(String.Format("INSERT INTO Cat_Gam (idCat, idGam) VALUES ({0}, {1})", _
                                                                idCat, val.ID))
                If cnt <> Nothing Then
                    SyvozaMessage.Show("Une erreur s'est produite durant la modification des gammes.", _
                              cnt, "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Next

            Return True
        End If
    End Function

    ''' <summary>
    ''' Same prompt loop as AddGri: it creates the range through frmGam and keeps the existing
    ''' checks plus the new range id.
    ''' </summary>
    Private Sub AddGam()
        Dim newVal As String
        While True
            newVal = GetInput("Nouvelle gamme", 50)
            If newVal Is Nothing Then Exit While

            'Ce nom existe il déja dans la liste ?
            If cLstGam.ContainsValue(newVal) Then
                SyvozaMessage.Show("Ce nom de gamme est déjà dans la liste", "Gestion des catégories")
            Else
                Using frm As New frmGam
                    If frm.ShowDialog(-1, newVal) = Windows.Forms.DialogResult.OK Then
                        'Ajout de la ligne dans la liste
                        Dim lst As List(Of Integer) = cLstGam.CheckedListItemIds()
                        lst.Add(frm.IdGam)
                        LoadGam(False)
                        cLstGam.CheckListItems(lst)
                    End If
                End Using
                Exit While
            End If
        End While
    End Sub


    ''' <summary>
    ''' A failed validation resets DialogResult to None, which stops the OK button from closing the
    ''' form.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        If Not ValidateForm() Then
            DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub btRenameSCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRenameSCat.Click
        RenameSCat()
    End Sub

    Private Sub btDeleteSCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteSCat.Click
        DeleteSCat()
    End Sub

    Private Sub btNewSCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNewSCat.Click
        AddSCat()
    End Sub

    Private Sub cLstGri_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLstGri.MouseDoubleClick
        If cLstGri.SelectedItem Is Nothing Then Return
        ' Double-click opens the sizes of the selected grid, passing its id and displayed name.
        frmCatList.ShowTailsInGri(CType(cLstGri.SelectedItem, ListItem).ID, CType(cLstGri.SelectedItem, ListItem).Value)
    End Sub

    Private Sub cLstGam_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLstGam.MouseDoubleClick
        If cLstGam.SelectedItem Is Nothing Then Return
        ' Double-click opens the colours of the selected range, passing its id and displayed name.
        frmCatList.ShowCoulsInGam(CType(cLstGam.SelectedItem, ListItem).ID, CType(cLstGam.SelectedItem, ListItem).Value)
    End Sub

    Private Sub btAddGri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddGri.Click
        AddGri()
    End Sub

    Private Sub btAddGam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddGam.Click
        AddGam()
    End Sub

    ''' <summary>
    ''' F8 is a keyboard shortcut for OK: the form closes only when ValidateForm has committed the
    ''' changes.
    ''' </summary>
    Private Sub frmCat_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            If ValidateForm() Then
                DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub
End Class
