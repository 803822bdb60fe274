' Manages the list of size grids: the form loads the grid data set, lists the grids and filters
' the size view to the grid picked in that list. Adding and editing open frmGri as a dialog.
' Renaming writes the new name into the grid view and saves the data set. Deleting runs SQL that
' removes a grid's sizes before the grid itself. Each successful change reloads the data set,
' reapplies the size filter and sets a flag, so closing the form asks the shared category manager
' to refresh.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports C1.Data

Public Class frmGriList

    ''' <summary>
    ''' Set only by RefreshData and read on closing, so the category refresh runs only after at
    ''' least one reload.
    ''' </summary>
    Dim _gridListChanged As Boolean = False

    Private Sub frmGriList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetIcon(My.Resources.taille_16)
        DSGriList.Fill()
        ' Runs after Fill so the size view starts filtered to the grid the list selects once
        ' loaded.
        ChangeGrilleSelection()
    End Sub

    Private Sub ChangeGrilleSelection()
        Dim idGri As Integer
        idGri = lstGrilles.SelectedValue
        ' For example, a selected grid with value 7 gives the filter "id=7", so dvGriTail keeps
        ' only that grid's sizes.
        dvGriTail.RowFilter = "id=" & idGri
    End Sub

    Private Sub RefreshData()
        DSGriList.Clear()
        DSGriList.Fill()
        _gridListChanged = True
    End Sub

    Private Sub AddGrille()
        Dim nom As String
TRYAGAIN:
        nom = cTools.GetInput("Nouvelle Grille", 50)
        If nom Is Nothing Then Exit Sub
        ' A name already in dvGri sends the user back to the prompt, and a cancelled prompt
        ' returns Nothing and ends without adding.
        If dvGri.Find(nom) >= 0 Then
            SyvozaMessage.Show("Cette grille est déjà dans la liste", My.Resources.TitleGestionDesGrilles)
            GoTo TRYAGAIN
        End If
        Using frm As New frmGri
            ' -1 is passed where ChangeGrille passes the selected grid's value, together with the
            ' typed name.
            If frm.ShowDialog(-1, nom) = DialogResult.OK Then
                RefreshData()
                ChangeGrilleSelection()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Renames the selected grid; the name is written back through the data set.
    ''' </summary>
    Private Sub RenameGrille()
        Dim i As Integer = lstGrilles.SelectedIndex
        If i < 0 Then Exit Sub
        Dim nom As String
        Do
            nom = cTools.GetInput(My.Resources.TxtModificationDeGrille, 50, lstGrilles.Text)
            If nom Is Nothing OrElse nom = lstGrilles.Text Then Exit Sub
            ' A match at index i is the selected grid itself, so it does not count as a duplicate.
            If dvGri.Find(nom) < 0 OrElse dvGri.Find(nom) = i Then Exit Do
            SyvozaMessage.Show("Cette grille est déjà dans la liste", My.Resources.TitleGestionDesGrilles)
        Loop
        dvGri(i)("nom") = nom
        ' Saving must come before RefreshData, which clears and refills the data set and would
        ' otherwise discard the edit.
        DSGriList.Update()
        RefreshData()
        ' Selects by name because the grid's position can change after the reload.
        lstGrilles.Text = nom
        ChangeGrilleSelection()
    End Sub

    Private Sub ChangeGrille()
        ' Kept because RefreshData rebuilds the list; the index is restored once the dialog
        ' returns OK.
        Dim indexSelectionActuel As Integer = lstGrilles.SelectedIndex
        Using frm As New frmGri
            If frm.ShowDialog(lstGrilles.SelectedValue, lstGrilles.Text) = DialogResult.OK Then
                RefreshData()
                lstGrilles.SelectedIndex = indexSelectionActuel
                ChangeGrilleSelection()
            End If
        End Using
    End Sub

    Private Sub DeleteGrille()
        Dim id As Integer
        id = lstGrilles.SelectedValue
        Dim res As String
        ' A grid still used by any category in cat_Gri is refused before anything is deleted.
        Dim nb As Integer = SqlUtils.GetIntegerFromBase(String.Format("SELECT COUNT(*) FROM cat_Gri WHERE (idGri = {0})", id))
        If nb <> 0 Then
            SyvozaMessage.Show("Cette Grille est associée à " & nb & " catégories(s). Elle ne peut pas être effacée.", "Gestion des Grilles")
            Exit Sub
        End If
        ' Sizes go first; a non-empty result is an error message, and the grid row is then left in
        ' place.
        res = SqlUtils.ExecuteCommand("DELETE FROM Gri_Tail WHERE idGri = " & id)
        If res <> Nothing Then
            SyvozaMessage.Show("Une erreur s'est produite durant l'effacement de la Grille:", res, "Gestion des Grilles", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
        Else
            res = SqlUtils.ExecuteCommand("DELETE FROM Grille WHERE id = " & id)
            If res <> Nothing Then
                SyvozaMessage.Show("Une erreur s'est produite durant l'effacement de la Grille:", res, "Gestion des Grilles", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
            Else
                RefreshData()
                ChangeGrilleSelection()
            End If
        End If
    End Sub

    Private Sub lstGrilles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstGrilles.SelectedIndexChanged
        ' Skips the event when no item is selected, so no filter is built from an empty selection.
        If lstGrilles.SelectedIndex < 0 Then Exit Sub
        ChangeGrilleSelection()
    End Sub

    Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNew.Click
        AddGrille()
    End Sub

    Private Sub btChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChange.Click
        ChangeGrille()
    End Sub

    Private Sub btRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRename.Click
        RenameGrille()
    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        DeleteGrille()
    End Sub

    Private Sub DSGriList_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSGriList.BeforeFill
        ' Excludes the grid with id 0 from both the grid table and the size view's table.
        e.Filter.Add(New FilterCondition(DSGriList, "Grille", "id <> 0"))
        e.Filter.Add(New FilterCondition(DSGriList, dvGriTail.TableViewName, "grille.id <> 0"))
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ' Holding Shift while clicking passes True as the last argument.
        Utils.PrintGamGri(dvGri, dvGriTail, "nomTail", "Liste des grilles de taille", (Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    Private Sub frmGriList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _gridListChanged Then
            slCommun.defs.gCategMonoArtMgr.RefreshCategMonoArt()
        End If
    End Sub


End Class
