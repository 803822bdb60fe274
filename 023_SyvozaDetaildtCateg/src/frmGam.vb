' Dialog that edits which colours belong to a range and also maintains the shared colour list.
' Colour add, rename and delete go through DSCoul/dvCoul and are written to the database at once.
' Range membership edits only change lstCoulGam and are queued in coulChanges. ShowDialog must run
' first: it fills the colour data, stores the range id and loads the existing links. On OK,
' ValidateForm replays the queue in one transaction and keeps the dialog open if anything fails.
Imports System.Windows.Forms
Imports Syvoza.slCommun
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools
Public Class frmGam

    ''' <summary>
    ''' Id of the edited range: -1 for a new range until ValidateForm stores it and gets the id
    ''' returned by AddGam.
    ''' </summary>
    Private _idGam As Integer
    ''' <summary>
    ''' Pending link changes as signed colour ids: adding colour 7 queues 7 and removing it queues
    ''' -7. An add followed by a removal of the same colour, or the reverse, leaves no entry.
    ''' </summary>
    Private coulChanges As New ArrayList

    Friend ReadOnly Property IdGam() As Integer
        Get
            Return _idGam
        End Get
    End Property

    ''' <summary>
    ''' Replaces the base ShowDialog so callers must pass the range. An idGam of -1 opens an empty
    ''' new range; any other value loads its linked colours sorted by name.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal idGam As Integer, ByVal nomGam As String) As DialogResult
        ' Filling raises DSCoul_BeforeFill, which leaves the colour with id 0 out of the list.
        DSCoul.Fill()
        _idGam = idGam
        SetIcon(My.Resources.color_16)
        lblGam.Text = nomGam
        If idGam = -1 Then
            Text = My.Resources.TxtNouvelleGamme
        Else
            Text = My.Resources.TxtModificationDeGamme
            ' Chargement des couleurs
            SqlUtils.FillListBox(lstCoulGam, "SELECT id, nom FROM couleur INNER JOIN gam_coul ON couleur.id = gam_coul.idCoul " & _
                "WHERE gam_coul.idGam = " & idGam & " ORDER BY nom")
        End If
        Return MyBase.ShowDialog()
    End Function

    Private Function ValidateForm() As Boolean

        ' A range needs at least one colour, and this is checked before any database work.
        If lstCoulGam.Items.Count = 0 Then
            SyvozaMessage.Show(My.Resources.ErrorUneGammeDoitAvoirAuMoinsUneCouleur, My.Resources.TitleGestionDesGammes)
            Return False
        End If
        ' Kept so each failure path can restore -1 for a new range. A retry then calls AddGam
        ' again instead of keeping an id from a rolled-back insert.
        Dim idInitial As Integer = _idGam
        Try
            ' Range creation and every link change share this transaction, so one error undoes
            ' them all.
            gTxMgr.StartTransaction()

            ' on ajoute la gamme
            If _idGam = -1 Then _idGam = SqlUtils.ExecReturnProc("AddGam", "nom", lblGam.Text, "id", 0)

            ' on range les couleurs
            Dim i As Integer
            ' Changes are replayed in the order they were made. A negative entry such as -7
            ' deletes the link for colour 7, and a positive entry inserts one.
            For Each i In Me.coulChanges

                Dim err As String
                If i < 0 Then
                    ' il s'agit d'une destruction
                    err = SqlUtils.ExecuteCommandInTransaction( _
                        String.Format("DELETE FROM gam_coul WHERE idCoul = {0} AND idGam = {1}", 0 - i, _idGam))
                    ' An empty error string means the command succeeded.
                    If err = Nothing Then Continue For
                    SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLEffacementDeLaCouleurDans, _
                        err, My.Resources.TitleGestionDesGammes, , MessageBoxIcon.Error)
                    _idGam = idInitial
                    gTxMgr.RollbackTransaction()
                    Return False
                End If

                ' Il s'agit d'une insertion
                err = SqlUtils.ExecuteCommandInTransaction( _
                    String.Format("INSERT INTO gam_coul (idCoul, idGam) VALUES ({0}, {1})", i, _idGam))
                If Not err = Nothing Then
                    SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLAjoutDeLaCouleurDansLaGamme, _
                        err, My.Resources.TitleGestionDesGammes, , MessageBoxIcon.Error)
                    _idGam = idInitial
                    gTxMgr.RollbackTransaction()
                    Return False
                End If
            Next
            gTxMgr.CommitTransaction()
            Return True
        Catch ex As Exception
            SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLeStockageDeLaGamme, ex.Message, _
                My.Resources.TitleGestionDesGammes, , MessageBoxIcon.Error)
            _idGam = idInitial
            gTxMgr.RollbackTransaction()
            Return False
        End Try
    End Function

    '' LES COULEURS '''''''''''''''''''''''''''''''''''''''''''

    Private Sub AddCoul()
        ' Input is limited to 255 characters, and Nothing means the user cancelled.
        Dim nom As String = slTools.cTools.GetInput(My.Resources.TitleNouvelleCouleur, 255)
        If nom Is Nothing Then Exit Sub
        ' Find is given a name here, so a result of 0 or more means the name is already taken.
        If dvCoul.Find(nom) >= 0 Then
            SyvozaMessage.Show(My.Resources.TxtCeNomExisteDejaDansLaListe, My.Resources.TitleGestionDesGammes, , MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The new row is committed and saved at once, outside any range transaction.
        Dim r As C1.Data.C1DataRow = dvCoul.AddNew()
        r("nom") = nom
        r.EndEdit()
        DSCoul.Update()
    End Sub

    Private Sub RenameCoul()
        If lstCoul.SelectedIndex < 0 Then Exit Sub
        Dim newName As String = slTools.cTools.GetInput(My.Resources.TxtNouveauNomDeCouleur, 255, lstCoul.Text)
        If newName Is Nothing Then Exit Sub

        If dvCoul.Find(newName) >= 0 Then
            SyvozaMessage.Show(My.Resources.TxtCeNomExisteDejaDansLaListe, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If

        ' On change le nom dans la liste des couleurs
        Dim oldName As String = lstCoul.Text
        ' The selected name is looked up again in dvCoul to reach the row to rename.
        Dim pos As Integer = dvCoul.Find(oldName)
        dvCoul(pos)("nom") = newName
        DSCoul.Update()

        ' On change c e nom éventuellement dans la gamme
        RenameCoulGam(oldName, newName)
    End Sub

    Private Sub DeleteCoul()
        If lstCoul.SelectedIndex < 0 Then Exit Sub
        Dim k As Integer
        ' k is the id of the selected colour.
        k = CInt(lstCoul.SelectedValue)

        ' Deletion is refused while the colour is a pending addition or removal for this range,
        ' because the replay in ValidateForm refers to it by id.
        If coulChanges.Contains(k) Then
            SyvozaMessage.Show(My.Resources.ErrorLaCouleurEstDansLaListeDesCouleursDeLaGammeCourante, _
                My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If

        If coulChanges.Contains(0 - k) Then
            SyvozaMessage.Show(My.Resources.ErrorLaCouleurAEteRetireeDeLaGammeMaisLaGammeDoitEtreValidee, _
                My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If

        ' Deletion is also refused while any range link or article in the database still uses the
        ' colour.
        Dim nbLiens As Integer = SqlUtils.GetIntegerFromBase("SELECT COUNT(*) FROM gam_coul WHERE (idCoul = " & k & ")")
        If nbLiens <> 0 Then
            SyvozaMessage.Show(String.Format(My.Resources.ErrorCetteCouleurEstLieeA0Gammes, nbLiens), _
                My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If

        nbLiens = SqlUtils.GetIntegerFromBase("SELECT COUNT(*) FROM article WHERE (idCoul = " & k & ")")
        If nbLiens <> 0 Then
            SyvozaMessage.Show(String.Format(My.Resources.ErrorCetteCouleurEstLieeA0Articles, nbLiens), _
                My.Resources.ErrorTxtSonEffacementEstImpossible, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If

        ' Removes the row at dvCoul's current position and saves the change immediately.
        dvCoul.Delete(dvCoul.Position)
        DSCoul.Update()
    End Sub

    ''' GESTION DES COULEURS DES GAMMES '''''''''''''''''''''''''''''''

    Private Sub AddCoulGam()
        If lstCoul.SelectedIndex < 0 Then Exit Sub
        ' The match is on the displayed name, because colour names are kept unique by AddCoul and
        ' RenameCoul.
        If lstCoulGam.FindStringExact(lstCoul.Text) <> ListBox.NoMatches Then
            SyvozaMessage.Show(My.Resources.ErrorCetteCouleurEstDejaDansLaListe, My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If

        Dim id As Integer = CInt(lstCoul.SelectedValue)

        ' On cherche si cette couleur n'a pas été supprimée de la gamme.
        If coulChanges.Contains(0 - id) Then
            coulChanges.Remove(0 - id)
        Else
            coulChanges.Add(id)
        End If

        lstCoulGam.Items.Add(New ListItem(lstCoul.Text, id))
    End Sub

    Private Sub DelCoulGam()
        If lstCoulGam.SelectedIndex < 0 Then Exit Sub

        ' On ajoute ou retire la couleur de la liste
        Dim id As Integer = CType(lstCoulGam.SelectedItem, ListItem).ID
        ' Removing a colour added in this session only drops its pending insert. Otherwise a
        ' delete of the stored link is queued as -id.
        If coulChanges.Contains(id) Then
            coulChanges.Remove(id)
        Else
            coulChanges.Add(0 - id)
        End If

        ' On retire la couleur de la ListBox
        lstCoulGam.Items.RemoveAt(Me.lstCoulGam.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Keeps the range list in step after a rename. The item is replaced with the same id, so only
    ''' the display changes and coulChanges is untouched.
    ''' </summary>
    Private Sub RenameCoulGam(ByVal oldName As String, ByVal newName As String)
        Dim i As Integer = lstCoulGam.FindStringExact(oldName)
        If i = ListBox.NoMatches Then Exit Sub
        Dim id As Integer = CType(lstCoulGam.Items.Item(i), ListItem).ID
        lstCoulGam.Items.RemoveAt(i)
        lstCoulGam.Items.Add(New ListItem(newName, id))
    End Sub

    '' GESTIONS DES EVENEMENTS '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '''' Liste des coulerus ''''''''''''''''''''''''''''''''''''

    Private Sub btNewCoul_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNewCoul.Click
        AddCoul()
    End Sub

    Private Sub btRenameCoul_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btRenameCoul.Click
        RenameCoul()
    End Sub

    Private Sub btDelCoul_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDelCoul.Click
        DeleteCoul()
    End Sub

    '''' Liste des couleurs des gammes '''''''''''''''''''''''''

    Private Sub btDelCoulGam_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDelCoulGam.Click, lstCoulGam.DoubleClick
        ' Double-clicking a colour in the range list also removes it from the range.
        DelCoulGam()
    End Sub

    Private Sub btAddCoulGam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddCoulGam.Click, lstCoul.DoubleClick
        ' Double-clicking a colour in the full list also adds it to the range.
        AddCoulGam()
    End Sub

    ''' <summary>
    ''' If saving fails, setting DialogResult to None cancels the close so the user can correct the
    ''' lists.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        ' sauvegarde les données
        If Not ValidateForm() Then DialogResult = Windows.Forms.DialogResult.None
    End Sub

    Private Sub DSCoul_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSCoul.BeforeFill
        ' Adds a filter so that every fill leaves out the colour with id 0.
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSCoul, "Couleur", "id <> 0"))
    End Sub

End Class
