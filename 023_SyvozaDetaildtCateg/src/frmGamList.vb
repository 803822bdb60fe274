' Lists colour ranges ("gammes") from the DSGamList data set and filters their colours in
' dvGamCoul by the range picked in lstGammes. Buttons add, edit, rename, delete or print ranges.
' Each change reloads the data set through RefreshData and reapplies the colour filter. Every fill
' drops rows with id 0 through the BeforeFill handler. RefreshData raises a flag that makes the
' form refresh the shared category manager when it closes.
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slConnect.DataStruct
Imports Syvoza.slCommun

Public Class frmGamList

#Region "Local variables"
    ''' <summary>
    ''' Stays True once any reload has happened, and is read only in FormClosing.
    ''' </summary>
    Private _gamListChanged As Boolean = False
#End Region

#Region "Form management"

    Private Sub frmGamList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MyBase.SetIcon(My.Resources.color_16)
        ' The data must be filled before the first filter is built from the list's selection.
        DSGamList.Fill()
        ChangeGammeSelection()
    End Sub

    Private Sub ChangeGammeSelection()
        ' CInt of an empty SelectedValue gives 0, so the filter becomes "id=0"; BeforeFill
        ' excludes id 0, which leaves the colour view empty.
        Dim id As Integer = CInt(lstGammes.SelectedValue)
        dvGamCoul.RowFilter = "id=" & id
    End Sub

    Private Sub RefreshData()
        DSGamList.Clear()
        DSGamList.Fill()
        _gamListChanged = True
    End Sub


    Private Sub AddGamme()
        Dim nom As String
        Do
            nom = slTools.cTools.GetInput("Nouvelle gamme", 50)
            If nom Is Nothing Then Exit Sub
            ' Find returns -1 when no row has this name; a duplicate shows a message and asks for
            ' the name again.
            If dvGam.Find(nom) < 0 Then Exit Do
            slTools.SyvozaMessage.Show("Cette gamme est déjà dans la liste", My.Resources.TitleGestionDesGammes)
        Loop

        Using frm As New frmGam
            ' Passes -1 as the id, together with the name just entered.
            If frm.ShowDialog(-1, nom) = Windows.Forms.DialogResult.OK Then
                RefreshData()
                ChangeGammeSelection()
            End If
        End Using
    End Sub


    Private Sub ChangeGamme()
        ' Kept because RefreshData reloads the list and the selection must be put back afterwards.
        Dim indexSelectionActuel As Integer = lstGammes.SelectedIndex
        Using frm As New frmGam
            If frm.ShowDialog(CInt(lstGammes.SelectedValue), lstGammes.Text) = Windows.Forms.DialogResult.OK Then
                RefreshData()
                lstGammes.SelectedIndex = indexSelectionActuel
                ChangeGammeSelection()
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Renames the selected range; the name is written back through the data set.
    ''' </summary>
    Private Sub RenameGamme()
        Dim i As Integer = lstGammes.SelectedIndex
        If i < 0 Then Exit Sub
        Dim nom As String
        Do
            nom = slTools.cTools.GetInput(My.Resources.TxtModificationDeGamme, 50, lstGammes.Text)
            ' Cancelling, or leaving the name unchanged, ends the rename without touching the
            ' data.
            If nom Is Nothing OrElse nom = lstGammes.Text Then Exit Sub
            ' A match at index i is the selected row itself, so that name is accepted.
            If dvGam.Find(nom) < 0 OrElse dvGam.Find(nom) = i Then Exit Do
            slTools.SyvozaMessage.Show("Cette gamme est déjà dans la liste", My.Resources.TitleGestionDesGammes)
        Loop
        dvGam(i)("nom") = nom
        DSGamList.Update()
        RefreshData()
        ' Selects the renamed entry by its text, because the reload may change the selection.
        lstGammes.Text = nom
        ChangeGammeSelection()
    End Sub

    Private Sub DeleteGamme()
        Dim idGamme As Integer = CInt(lstGammes.SelectedValue)
        ' The range is refused if any category still links to it in cat_gam.
        Dim nbCats As Integer = SqlUtils.GetIntegerFromBase(String.Format("SELECT COUNT(*) FROM cat_gam WHERE (idGam = {0})", idGamme))
        If nbCats <> 0 Then
            slTools.SyvozaMessage.Show("Cette gamme est associée à " & CStr(nbCats) & " catégories(s). Elle ne peut pas être effacée.", _
                                My.Resources.TitleGestionDesGammes)
            Exit Sub
        End If
        Dim err As String
        ' The colour links in gam_coul are deleted before the Gamme row. Comparing with Nothing
        ' treats both an empty string and Nothing as success.
        err = SqlUtils.ExecuteCommand("DELETE FROM gam_coul WHERE idGam = " & CStr(idGamme))
        If err <> Nothing Then
            slTools.SyvozaMessage.Show("Une erreur s'est produite durant l'effacement de la gamme:", err, "Gestion des gammes", _
                        slTools.SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
            Exit Sub
        End If

        err = SqlUtils.ExecuteCommand("DELETE FROM Gamme WHERE id = " & CStr(idGamme))
        If err <> Nothing Then
            slTools.SyvozaMessage.Show("Une erreur s'est produite durant l'effacement de la gamme:", err, "Gestion des gammes", _
                slTools.SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
            Exit Sub
        End If
        RefreshData()
        ChangeGammeSelection()
    End Sub
#End Region

#Region "Control events"
    Private Sub lstGammes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstGammes.SelectedIndexChanged
        ' Skips the -1 index that the list reports while it has no selection.
        If lstGammes.SelectedIndex >= 0 Then ChangeGammeSelection()
    End Sub

    Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNew.Click
        AddGamme()
    End Sub

    Private Sub btChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChange.Click
        ChangeGamme()
    End Sub

    Private Sub btRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRename.Click
        RenameGamme()
    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        DeleteGamme()
    End Sub
#End Region

#Region "DSListGam events"

    Private Sub DSGamList_BeforeFill(ByVal sender As System.Object, ByVal e As C1.Data.FillEventArgs) Handles DSGamList.BeforeFill
        ' Both the range table and the range-colour view drop the id 0 row on every fill,
        ' including the fills done by RefreshData.
        e.Filter.Add(New C1.Data.FilterCondition(DSGamList, "Gamme", "id <> 0"))
        e.Filter.Add(New C1.Data.FilterCondition(DSGamList, dvGamCoul.TableViewName, "gamme.id <> 0"))

    End Sub
#End Region

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ' Holding Shift when clicking passes True as the last argument.
        Utils.PrintGamGri(dvGam, dvGamCoul, "nomCoul", "Liste des gammes de couleurs", _
                    (Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    Private Sub frmGamList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If _gamListChanged Then slCommun.defs.gCategMonoArtMgr.RefreshCategMonoArt()
    End Sub
End Class
