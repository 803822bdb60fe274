' Drives a dialog that edits a size grid, which is an ordered list of sizes taken from the taille
' table and stored as Gri_Tail rows carrying a rang. The full size list (DSTail/dvTail shown in
' lstTail) can be edited directly, and each change there is written at once through DSTail.Update.
' Changes to the grid's own list (lstTailGri) are only recorded in TailChanges and the list box.
' ValidateForm then writes them in one transaction when OK is pressed. ShowDialog must run first
' so that _idGri and the grid list are loaded.
Imports Syvoza.slConnect
Imports Syvoza.slConnect.defs
Imports Syvoza.slCommun.SqlUtils
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports Syvoza.slBase

''' <summary>
''' Holds the grid being edited. _idGri is -1 for a grid that has not been created yet.
''' </summary>
Public Class frmGri
    Inherits frmBaseDlg

    ''' <summary>
    ''' Keeps -1 until ValidateForm creates the grid, and is put back to its starting value whenever
    ''' that save fails.
    ''' </summary>
    Private _idGri As Integer

    ''' <summary>
    ''' Pending grid edits, each stored as a size id. A positive id is a size added to the grid but
    ''' not yet saved. A negative id is a saved link that was removed and still has to be deleted.
    ''' For example, removing saved size 7 stores -7, and adding it back removes -7 again.
    ''' </summary>
    Private TailChanges As New ArrayList

    ''' <summary>
    ''' DSTail is filled before anything else so the size list is ready. For an existing grid, the
    ''' grid list is loaded in stored rang order.
    ''' </summary>
    Public Function ShowDialog(ByVal idGri As Integer, ByVal nomGri As String) As DialogResult
        DSTail.Fill()
        _idGri = idGri
        SetIcon(My.Resources.taille_16)
        lblGri.Text = nomGri
        If idGri = -1 Then
            Text = My.Resources.TxtNouvelleGrille
        Else
            Text = My.Resources.TxtModificationDeGrille
            FillListBox(lstTailGri, String.Format("SELECT id, nom FROM taille INNER JOIN Gri_Tail ON taille.id = Gri_Tail.idTail WHERE Gri_Tail.idGri = {0} ORDER BY Gri_Tail.rang", idGri))
        End If
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Once OK succeeds for a new grid, this returns the id that AddGri produced.
    ''' </summary>
    Public ReadOnly Property IdGri() As Integer
        Get
            Return _idGri
        End Get
    End Property

    ''' <summary>
    ''' Returns False to keep the dialog open. Every write runs inside one gTxMgr transaction, so a
    ''' failure on any row rolls back all of them.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        ' Une grille doit avoir au moins une taille
        If lstTailGri.Items.Count = 0 Then
            SyvozaMessage.Show(My.Resources.ErrorUneGrilleDoitAvoirAuMoinsUneTaille, My.Resources.TitleGestionDesGrilles)
            Return False
        End If

        ' Saved so a failed save can hand back the -1 of a new grid instead of an id that was
        ' rolled back.
        Dim idInitial As Integer = _idGri
        Try
            gTxMgr.StartTransaction()
            If _idGri = -1 Then
                ' On crée la grille
                _idGri = ExecReturnProc("AddGri", "nom", lblGri.Text, "id", 0)
            End If

            Dim idTail As Integer
            ' Les tailles à retirer
            For Each idTail In TailChanges
                If idTail < 0 Then
                    Dim err As String = ExecuteCommandInTransaction(String.Format("DELETE FROM Gri_Tail WHERE idTail = {0} AND idGri = {1}", -idTail, _idGri))
                    If err <> Nothing Then
                        SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLEffacementDeLaTailleDans, err, My.Resources.TitleGestionDesGrilles, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        _idGri = idInitial
                        gTxMgr.RollbackTransaction()
                        Return False
                    End If
                End If
            Next
            ' On met à jour les rangs des tailles
            Dim rang As Integer = 1
            ' Rang is renumbered from 1 in list order. A size still listed in TailChanges as
            ' positive gets a new row, and every other size has its saved row updated. With three
            ' items where only the second is new, the rangs become 1 (update), 2 (insert) and 3
            ' (update).
            For Each item As ListItem In lstTailGri.Items
                idTail = item.ID
                If TailChanges.Contains(idTail) Then
                    ' Si l'enregistrement n'existe pas, on le crée
                    Dim err As String = ExecuteCommandInTransaction(String.Format("INSERT INTO Gri_Tail (idTail, idGri, rang) VALUES ({0}, {1}, {2})", idTail, _idGri, rang))
                    If err <> Nothing Then
                        SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLAjoutDeLaTailleDansLaGrille, err, My.Resources.TitleGestionDesGrilles, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        _idGri = idInitial
                        gTxMgr.RollbackTransaction()
                        Return False
                    End If
                Else
                    Dim err As String = ExecuteCommandInTransaction(String.Format("UPDATE Gri_Tail SET rang = {0} WHERE (idTail = {1}) AND (idGri = {2})", rang, idTail, _idGri))
                    If err <> Nothing Then
                        SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLaModificationDeLaTaille, err, My.Resources.TitleGestionDesGrilles, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        _idGri = idInitial
                        gTxMgr.RollbackTransaction()
                        Return False
                    End If

                End If
                rang += 1
            Next

            gTxMgr.CommitTransaction()
            Return True
        Catch ex As Exception
            SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLeStockageDeLaGrille, ex.Message, My.Resources.TitleGestionDesGrilles, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Covers exceptions, for instance from AddGri, by doing the same restore and rollback
            ' as the checked errors above.
            _idGri = idInitial
            gTxMgr.RollbackTransaction()
        End Try
        Return False
    End Function

    ' Toutes les routines de manipulation de tailles (autres que les dimensions)
    Private Sub AddTail()
        ' A Nothing result from GetInput, as when the input is cancelled, ends the routine with no
        ' change. Names are limited to 25 characters.
        Dim nvTailleName As String
        nvTailleName = GetInput("Nouvelle taille", 25)
        If nvTailleName Is Nothing Then Exit Sub
        ' The name is checked against dvTail, which holds all sizes, so two sizes cannot share a
        ' name.
        If dvTail.Find(nvTailleName) >= 0 Then
            SyvozaMessage.Show(My.Resources.TxtCeNomExisteDejaDansLaListe, My.Resources.TitleGestionDesGrilles, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim Row As C1.Data.C1DataRow = dvTail.AddNew
        Row("nom") = nvTailleName
        Row.EndEdit()
        ' The new size is saved to the database right away, not as part of the grid transaction.
        DSTail.Update()
    End Sub

    ''' <summary>
    ''' Renames the size selected in lstTail, both in the database and in the grid list if the size
    ''' appears there.
    ''' </summary>
    Private Sub RenameTail()
        If lstTail.SelectedIndex < 0 Then Exit Sub
        Dim nvTailleName As String
        nvTailleName = GetInput(My.Resources.TxtNouveauNomDeTaille, 25, lstTail.Text)
        If nvTailleName Is Nothing Then Exit Sub
        If dvTail.Find(nvTailleName) >= 0 Then
            SyvozaMessage.Show(My.Resources.TxtCeNomExisteDejaDansLaListe, My.Resources.TitleGestionDesGrilles)
            Exit Sub
        End If
        ' The row is found again by its old name before the new name is written to it.
        Dim oldName As String = lstTail.Text
        Dim index As Integer = dvTail.Find(oldName)
        dvTail(index)("nom") = nvTailleName
        ' RenameTailGri then updates the grid list's text so it matches the new name.
        DSTail.Update()
        ' On modifie le nom dans la liste des tailles de la grille
        RenameTailGri(oldName, nvTailleName)
    End Sub

    ''' <summary>
    ''' Removes a size from the database altogether. The checks run from cheapest to costliest:
    ''' pending grid edits, then any Gri_Tail link, then any article using the size.
    ''' </summary>
    Private Sub DeleteTail()
        If lstTail.SelectedIndex < 0 Then Exit Sub
        Dim ID As Integer
        ID = CInt(lstTail.SelectedValue)
        ' On vérifie que la taille n'est pas dans les modifications en cours de la grille
        If TailChanges.Contains(ID) Then
            SyvozaMessage.Show(My.Resources.ErrorLaTailleEstDansLaListeDesTaillesDeLaGrilleCourante, My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If
        ' A pending removal of -ID means the Gri_Tail row still exists until the grid is saved, so
        ' the size cannot be deleted yet.
        If TailChanges.Contains(-ID) Then
            SyvozaMessage.Show(My.Resources.ErrorLaTailleAEteRetireeDeLaGrilleMaisLaGrilleDoitEtreValidee, My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If
        Dim count As Integer

        ' On vérifie qu'aucune grille n'utilise cette taille
        count = GetIntegerFromBase(String.Format("SELECT COUNT(*) FROM Gri_Tail WHERE (idTail = {0})", ID))
        If count <> 0 Then
            SyvozaMessage.Show(String.Format(My.Resources.ErrorCetteTailleEstLieeA0Grilles, count), My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGrilles)
            Exit Sub
        End If
        ' Si la taille est utilisée dans un article, on ne permet pas son effacement
        count = GetIntegerFromBase(String.Format("SELECT COUNT(*) FROM article WHERE (idTail = {0})", ID))
        If count <> 0 Then
            SyvozaMessage.Show(String.Format(My.Resources.ErrorCetteTailleEstLieeA0Articles, count), My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGrilles)
            Exit Sub
        End If
        ' On efface
        dvTail.Delete(dvTail.Position)
        DSTail.Update()
    End Sub

    ' Toutes les routines de manipulation de la liste des tailles de la grille
    Private Sub AddTailGri()
        ' Adds the size selected in lstTail to the end of the grid list. A name already in the
        ' list is refused.
        If lstTail.SelectedIndex < 0 Then Exit Sub
        If lstTailGri.FindStringExact(lstTail.Text) <> -1 Then
            SyvozaMessage.Show(My.Resources.ErrorCetteTailleEstDejaDansLaListe, My.Resources.TitleGestionDesGrilles)
            Exit Sub
        End If
        ' If this size was removed earlier in the same session, the removal is cancelled instead
        ' of recording an addition. Its saved row is then only renumbered, not inserted a second
        ' time.
        If TailChanges.Contains(-CInt(lstTail.SelectedValue)) Then
            TailChanges.Remove(-CInt(lstTail.SelectedValue))
        Else
            TailChanges.Add(CInt(lstTail.SelectedValue))
        End If
        lstTailGri.Items.Add(New ListItem(lstTail.Text, CInt(lstTail.SelectedValue)))
    End Sub

    ''' <summary>
    ''' Removes the selected size from the grid list. A size added in this session is simply
    ''' forgotten, while a saved one is queued as a negative id.
    ''' </summary>
    Private Sub DelTailGri()
        If lstTailGri.SelectedIndex < 0 Then Exit Sub
        Dim id As Integer = CType(lstTailGri.SelectedItem, ListItem).ID
        If TailChanges.Contains(id) Then
            TailChanges.Remove(id)
            lstTailGri.Items.RemoveAt(lstTailGri.SelectedIndex)
        Else
            ' CountArtTailGri returns in cnt how many articles use this size in this grid. Any
            ' such use blocks the removal.
            Using proc As New cProcExec("CountArtTailGri")
                proc.AddParam("idTail", id)
                proc.AddParam("idGri", _idGri)
                proc.AddParam("cnt", 0, ParameterDirection.Output)
                proc.Exec()
                If proc.IntParamValue("cnt") > 0 Then
                    SyvozaMessage.Show(My.Resources.ErrorOperationImpossible, String.Format(My.Resources.ErrorFormatingArticlesUtilisentCetteTailleDansCetteGrille, proc.IntParamValue("cnt")), My.Resources.TitleGestionDesGrilles)
                Else
                    TailChanges.Add(-id)
                    lstTailGri.Items.RemoveAt(lstTailGri.SelectedIndex)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected size up one place, and the selection follows it. The new order becomes
    ''' the saved rang only when OK succeeds.
    ''' </summary>
    Private Sub MoveTailUp()
        If lstTailGri.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstTailGri.SelectedIndex
        If index = 0 Then Exit Sub
        Dim item As ListItem = CType(lstTailGri.SelectedItem, ListItem)
        lstTailGri.Items.RemoveAt(index)
        lstTailGri.Items.Insert(index - 1, item)
        lstTailGri.SelectedIndex = index - 1
    End Sub

    Private Sub MoveTailDown()
        If lstTailGri.SelectedIndex < 0 Then Exit Sub
        Dim index As Integer = lstTailGri.SelectedIndex
        ' The last item cannot move down. Otherwise the item is removed and put back at index + 1,
        ' so index 1 ends up at 2.
        If index = lstTailGri.Items.Count - 1 Then Exit Sub
        Dim item As ListItem = CType(lstTailGri.SelectedItem, ListItem)
        lstTailGri.Items.RemoveAt(index)
        lstTailGri.Items.Insert(index + 1, item)
        lstTailGri.SelectedIndex = index + 1
    End Sub

    ''' <summary>
    ''' A missing name is ignored, which covers a renamed size that is not in this grid.
    ''' </summary>
    Private Sub RenameTailGri(ByVal oldName As String, ByVal newName As String)
        Dim index As Integer = lstTailGri.FindStringExact(oldName)
        If index = -1 Then Return
        Dim id As Integer = CType(lstTailGri.Items(index), ListItem).ID
        lstTailGri.Items.RemoveAt(index)
        ' The item is replaced at the same index with the same ID, so both its position and its
        ' pending status in TailChanges stay as they were.
        lstTailGri.Items.Insert(index, New ListItem(newName, id))
    End Sub

    ' Event handlers de la gestion des tailles
    Private Sub btNewTail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNewTail.Click
        AddTail()
    End Sub

    Private Sub btRenameTail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRenameTail.Click
        RenameTail()
    End Sub

    Private Sub btDelTail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelTail.Click
        DeleteTail()
    End Sub

    ' Event Handlers de la liste des tailles de la grille
    Private Sub btDelTailGri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelTailGri.Click, lstTailGri.DoubleClick
        ' A double click on the grid list also removes the selected size.
        DelTailGri()
    End Sub

    Private Sub btAddTailGri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddTailGri.Click, lstTail.DoubleClick
        AddTailGri()
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        If ValidateForm() = False Then
            ' Setting None cancels the close that the OK button would otherwise cause, so the user
            ' can correct the grid.
            Me.DialogResult = DialogResult.None
        End If
    End Sub

    Private Sub DSTail_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSTail.BeforeFill
        ' Leaves out the size with id 0 whenever DSTail is filled.
        e.Filter.Add(New C1.Data.FilterCondition(DSTail, "Taille", "id <> 0"))
    End Sub

    Private Sub btUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUp.Click
        MoveTailUp()
    End Sub

    Private Sub btDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDown.Click
        MoveTailDown()
    End Sub


End Class
