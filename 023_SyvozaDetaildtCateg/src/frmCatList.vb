' Category manager dialog: loads categories with their subcategories, size grids, colour ranges
' and VAT rates into DSCatList, and shows the details of the category picked in lstCat. ShowDialog
' refuses to open until at least one grid or range exists, fills the data, then calls
' ChangeCatSelection, which narrows the detail views to the selected category id. Create, edit,
' rename and delete each change the database, reload through RefreshData and then reapply the
' selection. Creation and deletion set _categListChanged, and closing the form then asks
' gCategMonoArtMgr to refresh.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools

Partial Public Class frmCatList

    ''' <summary>
    ''' VAT id of the selected category, set by ChangeCatSelection and handed to frmCat when the
    ''' category is edited.
    ''' </summary>
    Dim _idTVA As Integer
    ''' <summary>
    ''' Set by creation and deletion only; read once when the form closes.
    ''' </summary>
    Dim _categListChanged As Boolean = False

    Sub New()
        MyBase.New()
        InitializeComponent()

        C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        C1Sizer2.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
    End Sub

    ''' <summary>
    ''' Overloads the base ShowDialog. When ExecReturnProc for CountGamGri gives 0, the form is
    ''' never shown and Abort is returned.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult

        SetIcon(My.Resources.categ_16)
        If ExecReturnProc("CountGamGri", "count", 0) = 0 Then
            SyvozaMessage.Show(My.Resources.ErrorVousDevezCreerAuMoinsUneGrilleDeTailleEtUneGammeDeCouleurs, My.Resources.TitleGestionDesCategories)
            Return System.Windows.Forms.DialogResult.Abort
        End If

        ' The data must be filled before ChangeCatSelection reads lstCat.SelectedValue and the
        ' views.
        RefreshData()
        ChangeCatSelection()
        Return MyBase.ShowDialog

    End Function

    Private Sub RefreshData()

        ' The set is emptied before refilling, so the reload replaces the previous rows instead of
        ' adding to them.
        DSCatList.Clear()
        DSCatList.Fill()

    End Sub

    Private Sub CreateCateg()

        ' Demo mode caps the list: with 3 categories already shown, a fourth is refused before any
        ' prompt.
        If IsDemoMode() AndAlso _
              dvCat.Count >= 3 Then
            SyvozaMessage.Show(My.Resources.TxtVotreApplicationEstEnModeDemo,
                                        My.Resources.TxtVousNePouvezPasCreerPlusDe3Categories,
                                        My.Resources.TitleDEMO)
            Return
        End If

        Dim groupName As String
        ' Asks again until a name passes both checks; cancelling the prompt (Nothing) leaves
        ' without creating anything.
        While True
            groupName = GetInput(My.Resources.TxtNouvelleCategorie, 50)
            If groupName Is Nothing Then
                Return
            ElseIf groupName.Contains("'") Then
                SyvozaMessage.Show("Une catégorie ne peut pas contenir le caractère '", "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                If dvCat.Find(groupName) >= 0 Then
                    SyvozaMessage.Show(My.Resources.ErrorCetteCategorieEstDejaDansLaListe, My.Resources.TitleGestionDesCategories)
                Else
                    Exit While
                End If
            End If
        End While

        ' frmCat gets the new name; only an OK result reloads, selects the new entry by its text
        ' and marks the list as changed.
        Using _cat As New frmCat
            If _cat.ShowDialog(groupName) = System.Windows.Forms.DialogResult.OK Then
                RefreshData()
                lstCat.Text = groupName
                ChangeCatSelection()
                _categListChanged = True
            End If
        End Using

    End Sub

    Private Sub ChangeCateg()

        ' The index is kept because RefreshData rebuilds the list; the same position is selected
        ' again after the reload.
        Dim i As Integer = lstCat.SelectedIndex
        Using _cat As New frmCat
            ' The current _idTVA is passed so frmCat opens on the category's present VAT rate.
            If _cat.ShowDialog(CInt(lstCat.SelectedValue), lstCat.Text, _idTVA) = System.Windows.Forms.DialogResult.OK Then
                RefreshData()
                lstCat.SelectedIndex = i
                ChangeCatSelection()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Shows the subcategories, grids, ranges and VAT rate of the category selected in lstCat.
    ''' </summary>
    Private Sub ChangeCatSelection()
        ' An empty list gives 0; category 0 is never loaded, so the detail lists are then empty.
        Dim c As Integer = CInt(If(lstCat.SelectedValue, 0))
        ' Subcategories are matched on idCat, while the grid and range views carry the category id
        ' in their id column.
        dvSCat.RowFilter = "idCat=" & c
        dvGriCat.RowFilter = "id=" & c
        dvGamCat.RowFilter = "id=" & c
        _idTVA = 0
        ' With no selection (-1) the VAT id stays 0.
        If lstCat.SelectedIndex >= 0 Then _idTVA = CInt(dvCat(lstCat.SelectedIndex)("IdTva"))
        lblTVA.Value = Nothing
        ' Linear search for the rate; if no VAT row has the id, lblTVA stays Nothing and shows no
        ' rate.
        For t As Integer = 0 To dvTVA.Count - 1
            If CInt(dvTVA(t)("id")) = _idTVA Then lblTVA.Value = dvTVA(t)("tva")
        Next
        ' Rename, edit and delete all act on the selected row, so they are enabled only while one
        ' is selected.
        btRename.Enabled = lstCat.SelectedIndex >= 0
        btChange.Enabled = lstCat.SelectedIndex >= 0
        btDelete.Enabled = lstCat.SelectedIndex >= 0
    End Sub

    ''' <summary>
    ''' Renames the selected category, with the checks of CreateCateg; the name is written back
    ''' through the data set.
    ''' </summary>
    Private Sub RenameCateg()
        Dim i As Integer = lstCat.SelectedIndex
        If i < 0 Then Return
        Dim newName As String
        While True
            newName = GetInput(My.Resources.TxtNouvelleCategorie, 50, lstCat.Text)
            ' An unchanged name counts like a cancel: nothing is written.
            If newName Is Nothing OrElse newName = lstCat.Text Then
                Return
            ElseIf newName.Contains("'") Then
                SyvozaMessage.Show("Une catégorie ne peut pas contenir le caractère '", "Gestion des catégories", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf dvCat.Find(newName) >= 0 AndAlso dvCat.Find(newName) <> i Then
                SyvozaMessage.Show(My.Resources.ErrorCetteCategorieEstDejaDansLaListe, My.Resources.TitleGestionDesCategories)
            Else
                Exit While
            End If
        End While

        ' The change goes through the view row and Update sends it to the database before
        ' RefreshData, which would otherwise reload the old name.
        dvCat(i)("nom") = newName
        DSCatList.Update()
        RefreshData()
        lstCat.Text = newName
        ChangeCatSelection()
    End Sub

    Private Sub DeleteCateg()

        Const QUERY_MODELS_IN_CATEG As String = "SELECT COUNT(*) FROM Model INNER JOIN SousCategorie ON Model.idSCat = SousCategorie.id WHERE (idCat = {0})"
        ' Only reached from btDelete, which ChangeCatSelection enables only while a category is
        ' selected.
        Dim idCat As Integer = CInt(lstCat.SelectedValue)
        Dim nbModels As Integer = GetIntegerFromBase(String.Format(QUERY_MODELS_IN_CATEG, idCat))
        ' Deletion is refused if any model uses one of the category's subcategories; the count is
        ' shown in the message.
        If nbModels <> 0 Then
            SyvozaMessage.Show(String.Format(My.Resources.ErrorCetteCategorieEstAssocieeA0ModeleSElleNePeutPasEtre, nbModels),
                               My.Resources.TitleGestionDesCategories, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Subcategories are removed before their category. Comparing a String with Nothing in VB
        ' treats Nothing as "", so an empty or Nothing result counts as success and any other text
        ' is shown as the error.
        Dim ret As String = ExecuteCommand("DELETE FROM SousCategorie WHERE idCat = " & idCat)
        If ret <> Nothing Then
            SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLEffacementDesSousCategories, ret, _
                               My.Resources.TitleGestionDesCategories, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ret = ExecuteCommand("DELETE FROM Categorie WHERE id = " & idCat)
        If ret <> Nothing Then
            SyvozaMessage.Show(My.Resources.ErrorUneErreurSEstProduiteDurantLEffacementDeLaCategorie, ret,
                               My.Resources.TitleGestionDesCategories, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        RefreshData()
        ChangeCatSelection()
        _categListChanged = True

    End Sub

    ''' <summary>
    ''' Shared so other forms can call it; opens frmList with the range's colours, and shows nothing
    ''' when the range has none.
    ''' </summary>
    Friend Shared Sub ShowCoulsInGam(ByVal idGam As Integer, ByVal gamme As String)

        Const QUERY_COLORS_IN_GAMMES As String = "SELECT couleur.id, couleur.nom " & _
                                                 "FROM gam_coul INNER JOIN " & _
                                                          "couleur ON gam_coul.idCoul = couleur.id INNER JOIN " & _
                                                          "Gamme ON gam_coul.idGam = Gamme.id " & _
                                                 "WHERE (Gamme.id = {0})"

        Dim l As List(Of ListItem) = GetListOfListItemFromDB(String.Format(QUERY_COLORS_IN_GAMMES, idGam))
        If l.Count <> 0 Then
            Using _frmCouls As New frmList
                _frmCouls.ShowDialog(My.Resources.TxtCouleursDe & gamme, l)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as ShowCoulsInGam for the sizes of a grid, listed in their Gri_Tail.rang order.
    ''' </summary>
    Friend Shared Sub ShowTailsInGri(ByVal idGri As Integer, ByVal grille As String)

        Const QUERY_TAILS_IN_GRILLES As String = "SELECT Taille.id, Taille.nom " & _
                                                "FROM Gri_Tail INNER JOIN " & _
                                                        "Taille ON Gri_Tail.idTail = Taille.id INNER JOIN " & _
                                                        "Grille ON Gri_Tail.idGri = Grille.id " & _
                                                "WHERE (Grille.id = {0}) " & _
                                                "ORDER BY Gri_Tail.rang"

        Dim l As List(Of ListItem) = GetListOfListItemFromDB(String.Format(QUERY_TAILS_IN_GRILLES, idGri))
        If l.Count <> 0 Then
            Using _frmTails As New frmList
                _frmTails.ShowDialog(My.Resources.TxtTaillesDe & grille, l)
            End Using
        End If

    End Sub


    ''' <summary>
    ''' Prints one three-column table per category, headed by its name: subcategories, grids and
    ''' ranges, each joined with ", ". The rows are gathered by setting the RowFilter of the shared
    ''' detail views to each category in turn.
    ''' </summary>
    Private Sub PrintCateg(forcePreview As Boolean)

        Dim sep As New cStringSeparator(", ")
        Dim i, j, c As Integer
        Dim tableRender As C1.C1Preview.RenderTable
        Dim sCat, sGri, sGam As String
        Using printDoc As New cGridPrinter
            printDoc.AddTitle(My.Resources.TxtListeDesCategories)
            ' Set through the type, not the printDoc instance, so the font applies to cGridPrinter
            ' as a whole.
            cGridPrinter.DefaultFontName = "Courier New"
            cGridPrinter.DefaultFontSize = 8
            printDoc.DefaultLineSpacing = "1mm"
            For i = 0 To dvCat.Count - 1
                c = CInt(dvCat.Item(i)("id"))
                ' Cleared before each of the three lists so the names of one list do not carry
                ' into the next.
                sep.Clean()
                dvSCat.RowFilter = "idCat=" & c
                For j = 0 To dvSCat.Count - 1
                    sep.AddElement(CStr(dvSCat.Item(j)("nom")))
                Next
                sCat = sep.Build()
                sep.Clean()
                dvGriCat.RowFilter = "id=" & c
                For j = 0 To dvGriCat.Count - 1
                    sep.AddElement(CStr(dvGriCat.Item(j)("nom")))
                Next
                sGri = sep.Build()
                sep.Clean()
                dvGamCat.RowFilter = "id=" & c
                For j = 0 To dvGamCat.Count - 1
                    sep.AddElement(CStr(dvGamCat.Item(j)("nom")))
                Next
                sGam = sep.Build()

                tableRender = printDoc.PrepareTableCols(dvCat.Item(i)("nom").ToString, 3)

                printDoc.AddTableColText(tableRender, New String() {sCat, sGri, sGam})

                printDoc.AddElement(tableRender)

            Next

            ' Preview is forced when asked; otherwise MyPoste.DispPrintPrev decides whether a
            ' preview is shown.
            If forcePreview Then
                printDoc.LaunchPrintDoc("Syvoza Détail", True, 1)
            Else
                printDoc.LaunchPrintDoc("Syvoza Détail", MyPoste.DispPrintPrev, 1)
            End If
        End Using

    End Sub

#Region "Controls events"

    'ajout de private Handles lstCat.SelectedIndexChanged
    Private Sub lstCat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCat.SelectedIndexChanged
        ' An index of -1 is ignored, so passing through an empty selection leaves the details as
        ' they were.
        If lstCat.SelectedIndex >= 0 Then
            ChangeCatSelection()
        End If
    End Sub

    'Ajout des Handles lstCatGri.DoubleClick
    Private Sub lstCatGri_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCatGri.DoubleClick
        ShowTailsInGri(CInt(lstCatGri.SelectedValue), lstCatGri.Text)
    End Sub

    'Ajout des Handles lstCatGam.DoubleClick
    Private Sub lstCatGam_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCatGam.DoubleClick
        ShowCoulsInGam(CInt(lstCatGam.SelectedValue), lstCatGam.Text)
    End Sub


    'Ajout des Handles BT
    Private Sub btNewCat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        CreateCateg()
    End Sub

    'Ajout des Handles BT
    Private Sub btRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btRename.Click
        RenameCateg()
    End Sub

    'Ajout des Handles BT
    Private Sub btChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btChange.Click
        ChangeCateg()
    End Sub

    'Ajout des Handles BT
    Private Sub btDeleteCat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        DeleteCateg()
    End Sub

    Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click
        ' Holding Shift while clicking forces a print preview.
        PrintCateg((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub
#End Region

    Private Sub frmCatList_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The refresh runs only after a creation or deletion in this session.
        If _categListChanged Then
            gCategMonoArtMgr.RefreshCategMonoArt()
        End If
    End Sub

    'Restriction pour ne pas afficher la piste Templates dans le DSCatList
    Private Sub DSCatList_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSCatList.BeforeFill
        ' Rows with id 0 are kept out of the categories, and links with idGam 0 or idGri 0 are
        ' kept out of the range and grid lists.
        e.Filter.Add(New C1.Data.FilterCondition(DSCatList, dvCat.TableViewName, "id <> 0"))
        e.Filter.Add(New C1.Data.FilterCondition(DSCatList, dvGamCat.TableViewName, "idGam <> 0"))
        e.Filter.Add(New C1.Data.FilterCondition(DSCatList, dvGriCat.TableViewName, "idGri <> 0"))
    End Sub
End Class
