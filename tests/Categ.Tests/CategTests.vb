Imports Syvoza.Detail.dtCateg
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slCommun

''' <summary>
''' The back office's reference files, through the program's own screens on a fresh database:
''' a category with its size grid and colour range, a supplier, a client; then the rules the
''' screens keep (sizes in use, criteria in use, renaming, the demo caps).
''' </summary>
Public Class CategTests

    ''' <summary>
    ''' Each test gets a fresh back-office database from TestDb.StartBackOffice, then sets up what
    ''' the screens read at open: a value for gTVAMgr and an access level high enough for the
    ''' reference files.
    ''' </summary>
    Public Sub New()
        TestDb.StartBackOffice()
        ' The value is set only while the field is still Nothing, so one made earlier in the same
        ' process is kept, not replaced.
        If Syvoza.slCommun.defs.gTVAMgr Is Nothing Then Syvoza.slCommun.defs.gTVAMgr = New cTVA
        ' The back office's administrator level, whose rights cover the reference files.
        gAccessRights.ChangePassword(AccessLevel.L1, "categ")
        ' The level is changed with the password set on the line above, so ChangePassword must run
        ' first or the switch to L1 has nothing to match.
        gAccessRights.ChangeLevel("categ")
    End Sub

    ''' <summary>Answers the next name prompt (frmEnterName) with a text.</summary>
    Private Shared Function Answer(ui As UiScript, text As String) As UiScript
        ' Returns what OnForm returns, so a caller can chain further steps. The name goes through
        ' TypeIn rather than UiScript.Type, so a field on a tab page is brought forward before it
        ' is typed in.
        Return ui.OnForm(Of frmEnterName)(Sub(f)
                                              TypeIn(f, "tbName", text)
                                              UiScript.Click(f, "btOK")
                                          End Sub)
    End Function

    ''' <summary>Selects an item of a list by its text and clicks a button.</summary>
    Private Shared Sub PickAndClick(f As Form, list As String, item As String, button As String)
        ' Every lookup goes by control name, so a renamed control in a screen shows up here as a
        ' failure to find it.
        Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, list)
        ' FindStringExact gives -1 when no item matches, and setting SelectedIndex to -1 clears
        ' the selection. The assert below then fails and names the item and the list, instead of
        ' the button acting on no selection.
        lst.SelectedIndex = lst.FindStringExact(item)
        Assert.True(lst.SelectedIndex >= 0, item & " not in " & list)
        UiScript.Click(f, button)
    End Sub

    '''<summary>Types in a field of a tab page, brought to the front first as the user does.</summary>
    Private Shared Sub TypeIn(f As Form, name As String, text As String)
        ' The field is found by name anywhere in the form, even on a tab page that is not showing.
        Dim c As Control = UiScript.Ctl(Of Control)(f, name)
        Dim p As Control = c.Parent
        While p IsNot Nothing
            ' Walks up from the field to the form and selects each TabPage in its TabControl on
            ' the way, so a field inside nested tabs ends up visible at every level.
            If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is TabControl Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
            p = p.Parent
        End While
        ' Typing happens only after every enclosing tab has been selected, as a user would have to
        ' do.
        UiScript.Type(f, name, text)
    End Sub

    ''' <summary>
    ''' Reads a field's text after bringing its tab pages forward, the same way TypeIn does, so a
    ''' value is read where the user would read it.
    ''' </summary>
    Private Shared Function TextOf(f As Form, name As String) As String
        Dim c As Control = UiScript.Ctl(Of Control)(f, name)
        Dim p As Control = c.Parent
        While p IsNot Nothing
            If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is TabControl Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
            p = p.Parent
        End While
        ' Returns the control's Text as it stands at that moment. It is read inside a form step,
        ' so it reflects what the screen has loaded by then.
        Return c.Text
    End Function

    ''' <summary>
    ''' Returns the items as the list displays them, one string each, in list order.
    ''' </summary>
    Private Shared Function Items(f As Form, list As String) As List(Of String)
        Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, list)
        ' GetItemText gives the text the ListBox shows, which follows DisplayMember, rather than
        ' the item object's ToString.
        Return Enumerable.Range(0, lst.Items.Count).Select(Function(i) lst.GetItemText(lst.Items(i))).ToList()
    End Function

    ''' <summary>A size grid made in frmGriList / frmGri with the given sizes, in that order.</summary>
    Private Function NewGrid(name As String, ParamArray sizes() As String) As Integer
        ' The steps are set out in the order the screens come up. Nested prompts are registered
        ' after the step that opens them, and the dialog is shown last.
        Using ui As New UiScript()
            ' The btNew click returns only after the name prompt and frmGri, registered below,
            ' have run. btCancel then closes the list.
            ui.OnForm(Of frmGriList)(Sub(f)
                                         UiScript.Click(f, "btNew")
                                         UiScript.Click(f, "btCancel")
                                     End Sub)
            ' This answers the prompt for the grid's name, which btNew opens.
            Answer(ui, name)
            ui.OnForm(Of frmGri)(Sub(f)
                                     ' One btNewTail click per size. Each click opens a name
                                     ' prompt, answered by the loop further down, so the sizes
                                     ' exist before they are added to the grid.
                                     For Each s In sizes
                                         UiScript.Click(f, "btNewTail")
                                     Next
                                     For Each s In sizes
                                         ' Adding the sizes in the order given sets their rank in
                                         ' the grid. The first test checks this: S, M, L get rank
                                         ' 1, 2, 3.
                                         PickAndClick(f, "lstTail", s, "btAddTailGri")
                                     Next
                                     ' The grid's own name prompt comes before frmGri. The size
                                     ' prompts come inside it, so their answers are registered
                                     ' after it.
                                     UiScript.Click(f, "btOK")
                                 End Sub)
            ' The size names, answered in the same order as the btNewTail clicks above.
            For Each s In sizes
                Answer(ui, s)
            Next
            Using frm As New frmGriList
                ' This modal run drives every step registered above. It returns once the list is
                ' closed by btCancel.
                frm.ShowDialog()
            End Using
            ' Done is checked before the script is disposed, so a screen that never appeared fails
            ' the test here.
            Assert.True(ui.Done)
        End Using
        ' The grid is found again by its name in Grille, which also confirms the screens saved it.
        Return CInt(TestDb.Sql("SELECT id FROM Grille WHERE nom = '" & name & "'"))
    End Function

    ''' <summary>A colour range made in frmGamList / frmGam with the given colours.</summary>
    Private Function NewRange(name As String, ParamArray colours() As String) As Integer
        ' Same course as NewGrid, with the range list, frmGam and colours in place of the grid
        ' list, frmGri and sizes.
        Using ui As New UiScript()
            ui.OnForm(Of frmGamList)(Sub(f)
                                         UiScript.Click(f, "btNew")
                                         UiScript.Click(f, "btCancel")
                                     End Sub)
            Answer(ui, name)
            ' btNewCoul makes each colour through a name prompt, and PickAndClick then adds it to
            ' the range.
            ui.OnForm(Of frmGam)(Sub(f)
                                     For Each c In colours
                                         UiScript.Click(f, "btNewCoul")
                                     Next
                                     For Each c In colours
                                         PickAndClick(f, "lstCoul", c, "btAddCoulGam")
                                     Next
                                     UiScript.Click(f, "btOK")
                                 End Sub)
            For Each c In colours
                Answer(ui, c)
            Next
            Using frm As New frmGamList
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        ' The range's id is read back by its name in Gamme.
        Return CInt(TestDb.Sql("SELECT id FROM Gamme WHERE nom = '" & name & "'"))
    End Function

    ' ---- a category with its sizes and colours (ribbon: Catégories, Gammes, Grilles)

    <Fact>
    Public Sub CategoryWithSizesAndColoursIsCreatedInTheScreensAndReadBack()
        ' A grid with three sizes and a range with two colours are made first, so the new category
        ' has a grid and a range to take.
        Dim idGri As Integer = NewGrid("GRILLE HAUTS", "S", "M", "L")
        Dim idGam As Integer = NewRange("GAMME ETE", "CIEL", "SABLE")
        ' Rank is 1-based, so i from 0 to 2 reads ranks 1, 2 and 3. The joined text must be
        ' "S,M,L", which checks both the sizes and their order.
        Assert.Equal("S,M,L", String.Join(",", Enumerable.Range(0, 3).Select(Function(i) TestDb.Sql(
            "SELECT Taille.nom FROM Gri_Tail INNER JOIN Taille ON Taille.id = Gri_Tail.idTail WHERE idGri = " & idGri & " AND rang = " & (i + 1)))))
        ' Counts the range's rows in gam_coul: two colours give 2.
        Assert.Equal(2, CInt(TestDb.Sql("SELECT COUNT(*) FROM gam_coul WHERE idGam = " & idGam)))

        ' Filled inside the list's step and checked once the dialog has returned.
        Dim shown As New List(Of String)
        Using ui As New UiScript()
            ui.OnForm(Of frmCatList)(Sub(f)
                                         ' The click returns only after the prompts and frmCat
                                         ' registered below have run. That is why the lists read
                                         ' next already hold BLOUSONS and the chosen grid and
                                         ' range.
                                         UiScript.Click(f, "btNew")
                                         ' The new category is selected, with its lists beside it.
                                         shown.AddRange(Items(f, "lstCatSCat"))
                                         shown.AddRange(Items(f, "lstCatGri"))
                                         shown.AddRange(Items(f, "lstCatGam"))
                                         UiScript.Click(f, "btOK")
                                     End Sub)
            ' The category's name, asked for by btNew.
            Answer(ui, "VESTES")
            ' With categories already there, frmCat first offers to copy the subcategories of one.
            If CInt(TestDb.Sql("SELECT COUNT(*) FROM Categorie WHERE id <> 0")) > 0 Then
                ui.OnForm(Of frmCatCopySCat)(Sub(f) UiScript.Click(f, "btCancel"))
            End If
            ui.OnForm(Of frmCat)(Sub(f)
                                     UiScript.Click(f, "btNewSCat")
                                     ' The grid and range are checked by their ids, not by the
                                     ' text shown in the list.
                                     UiScript.Ctl(Of CheckedListItemBox)(f, "cLstGri").CheckListItems(New List(Of Integer) From {idGri})
                                     UiScript.Ctl(Of CheckedListItemBox)(f, "cLstGam").CheckListItems(New List(Of Integer) From {idGam})
                                     UiScript.Click(f, "btOK")
                                 End Sub)
            ' The subcategory's name, asked for by btNewSCat inside frmCat.
            Answer(ui, "BLOUSONS")
            Using frm As New frmCatList
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using

        ' Each check follows one link: subcategory, grid and range, all through the new category's
        ' id.
        Dim idCat As Integer = CInt(TestDb.Sql("SELECT id FROM Categorie WHERE nom = 'VESTES'"))
        Assert.Equal("BLOUSONS", TestDb.Sql("SELECT nom FROM SousCategorie WHERE idCat = " & idCat))
        Assert.Equal(idGri, CInt(TestDb.Sql("SELECT idGri FROM Cat_Gri WHERE idCat = " & idCat)))
        Assert.Equal(idGam, CInt(TestDb.Sql("SELECT idGam FROM Cat_Gam WHERE idCat = " & idCat)))
        ' The order is the order the three lists were read in: subcategories, grids, then ranges.
        Assert.Equal({"BLOUSONS", "GRILLE HAUTS", "GAMME ETE"}, shown.ToArray())
    End Sub

    ''' <summary>
    ''' ROBES is made with PULLS picked in frmCatCopySCat, and must come out with PULLS's
    ''' subcategory COL ROULE.
    ''' </summary>
    <Fact>
    Public Sub NewCategoryGetsTheSubcategoriesOfTheCategoryPickedToCopy()
        ' The list opens only when a grid and a range exist.
        TestDb.Sql("IF NOT EXISTS (SELECT 1 FROM Grille WHERE id <> 0) INSERT INTO Grille (nom) VALUES ('GRILLE R')")
        TestDb.Sql("IF NOT EXISTS (SELECT 1 FROM Gamme WHERE id <> 0) INSERT INTO Gamme (nom) VALUES ('GAMME R')")
        ' Inserted directly in SQL, so PULLS exists before the screens open and the copy screen
        ' has a category to offer.
        TestDb.Sql("INSERT INTO Categorie (nom, IdTva) VALUES ('PULLS', 1)")
        TestDb.Sql("INSERT INTO SousCategorie (nom, idCat) SELECT 'COL ROULE', id FROM Categorie WHERE nom = 'PULLS'")
        ' The lowest id other than 0 takes the grid that already existed or the one just inserted.
        Dim idGri As Integer = CInt(TestDb.Sql("SELECT MIN(id) FROM Grille WHERE id <> 0"))
        Dim idGam As Integer = CInt(TestDb.Sql("SELECT MIN(id) FROM Gamme WHERE id <> 0"))

        Using ui As New UiScript()
            ui.OnForm(Of frmCatList)(Sub(f)
                                         UiScript.Click(f, "btNew")
                                         UiScript.Click(f, "btOK")
                                     End Sub)
            ' PULLS already exists, so frmCatCopySCat comes up after the name prompt.
            Answer(ui, "ROBES")
            ui.OnForm(Of frmCatCopySCat)(Sub(f)
                                             Dim cb As ComboBox = UiScript.Ctl(Of ComboBox)(f, "cbCategories")
                                             ' Picking PULLS here is what makes COL ROULE appear
                                             ' under ROBES.
                                             cb.SelectedIndex = cb.FindStringExact("PULLS")
                                             UiScript.Click(f, "btOK")
                                         End Sub)
            ui.OnForm(Of frmCat)(Sub(f)
                                     UiScript.Ctl(Of CheckedListItemBox)(f, "cLstGri").CheckListItems(New List(Of Integer) From {idGri})
                                     UiScript.Ctl(Of CheckedListItemBox)(f, "cLstGam").CheckListItems(New List(Of Integer) From {idGam})
                                     UiScript.Click(f, "btOK")
                                 End Sub)
            Using frm As New frmCatList
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        ' The join finds ROBES's subcategory by the category's name. A single value is read, so
        ' the check assumes exactly one.
        Assert.Equal("COL ROULE", TestDb.Sql("SELECT SousCategorie.nom FROM SousCategorie INNER JOIN Categorie ON Categorie.id = SousCategorie.idCat WHERE Categorie.nom = 'ROBES'"))
    End Sub

    ''' <summary>
    ''' Covers renames of subcategories within one session of frmCat.
    ''' </summary>
    <Fact>
    Public Sub RenamedSubcategoriesAreDeletedOrAddedAgainUnderAFormerName()
        TestDb.Sql("IF NOT EXISTS (SELECT 1 FROM Grille WHERE id <> 0) INSERT INTO Grille (nom) VALUES ('GRILLE R')")
        TestDb.Sql("IF NOT EXISTS (SELECT 1 FROM Gamme WHERE id <> 0) INSERT INTO Gamme (nom) VALUES ('GAMME R')")
        ' SCOPE_IDENTITY in the same batch returns the id of this insert. The CAST to int lets
        ' CInt take the result.
        Dim idCat As Integer = CInt(TestDb.Sql("INSERT INTO Categorie (nom, IdTva) VALUES ('CHEMISES', 1); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        TestDb.Sql(String.Format("INSERT INTO SousCategorie (nom, idCat) VALUES ('MANCHES LONGUES', {0}); INSERT INTO SousCategorie (nom, idCat) VALUES ('COL V', {0})", idCat))
        ' Links the category to a grid and a range, so frmCat has some of each to show.
        TestDb.Sql(String.Format("INSERT INTO Cat_Gri (idCat, idGri) SELECT {0}, MIN(id) FROM Grille WHERE id <> 0; INSERT INTO Cat_Gam (idCat, idGam) SELECT {0}, MIN(id) FROM Gamme WHERE id <> 0", idCat))

        Using ui As New UiScript()
            ' Worked trace. COL V is renamed COL ROND and then deleted. MANCHES LONGUES is renamed
            ' MANCHES COURTES, then renamed again SANS MANCHES. A new subcategory takes the freed
            ' name MANCHES COURTES.
            ui.OnForm(Of frmCat)(Sub(f)
                                     ' Each rename opens a name prompt, answered from the list of
                                     ' names below, in click order.
                                     PickAndClick(f, "lstScat", "COL V", "btRenameSCat")
                                     ' The delete picks the name given by the first rename, so it
                                     ' only finds the row if that rename was applied to the list.
                                     PickAndClick(f, "lstScat", "COL ROND", "btDeleteSCat")
                                     PickAndClick(f, "lstScat", "MANCHES LONGUES", "btRenameSCat")
                                     PickAndClick(f, "lstScat", "MANCHES COURTES", "btRenameSCat")
                                     ' btNewSCat opens a name prompt too, and takes the fourth
                                     ' answer.
                                     UiScript.Click(f, "btNewSCat")
                                     UiScript.Click(f, "btOK")
                                 End Sub)
            ' Four answers for three renames and one new name. The delete takes none.
            For Each name In {"COL ROND", "MANCHES COURTES", "SANS MANCHES", "MANCHES COURTES"}
                Answer(ui, name)
            Next
            Using frm As New frmCat
                ' The form is opened directly on the category inserted above, with no list screen
                ' before it.
                frm.ShowDialog(idCat, "CHEMISES", 1)
            End Using
            Assert.True(ui.Done)
        End Using
        ' Expected end state: two subcategories, SANS MANCHES and MANCHES COURTES, with COL ROND
        ' gone.
        Assert.Equal(2, CInt(TestDb.Sql("SELECT COUNT(*) FROM SousCategorie WHERE idCat = " & idCat)))
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM SousCategorie WHERE idCat = " & idCat & " AND nom = 'SANS MANCHES'")))
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM SousCategorie WHERE idCat = " & idCat & " AND nom = 'MANCHES COURTES'")))
    End Sub

    ' ---- a supplier (ribbon: Fournisseurs)

    <Fact>
    Public Sub SupplierCreatedInTheSupplierFileIsSavedAndReadBack()
        ' A supplier made with btAddFourn, given a city and a contact, saved with OK, then read
        ' back.
        Using ui As New UiScript()
            ui.OnForm(Of FrmFourn)(Sub(f)
                                       ' The raison sociale is not typed here: btAddFourn asks for
                                       ' it in the name prompt answered below.
                                       UiScript.Click(f, "btAddFourn")
                                       TypeIn(f, "tbVille", "LYON")
                                       TypeIn(f, "tbResponsable", "M. MARTIN")
                                       UiScript.Click(f, "btOK")
                                   End Sub)
            ' The supplier's name, asked for by btAddFourn.
            Answer(ui, "TISSUS DU RHONE")
            Using frm As New FrmFourn
                Assert.Equal(DialogResult.OK, frm.ShowDialog())
            End Using
            Assert.True(ui.Done)
        End Using
        ' The row must be stored in FournMag with the Fournisseur type.
        Assert.Equal(CInt(DestType.Fournisseur), CInt(TestDb.Sql("SELECT type FROM FournMag WHERE raison_sociale = 'TISSUS DU RHONE'")))
        Assert.Equal("LYON", TestDb.Sql("SELECT ville FROM FournMag WHERE raison_sociale = 'TISSUS DU RHONE'"))

        ' Read back: the file opens with it, its fields filled from the database.
        Dim listed As List(Of String) = Nothing
        Dim ville As String = Nothing
        Using ui As New UiScript()
            ' The second opening only reads. btCancel closes the file without saving.
            ui.OnForm(Of FrmFourn)(Sub(f)
                                       listed = Items(f, "lstFourn")
                                       Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, "lstFourn")
                                       ' Selecting the supplier is what fills the fields from the
                                       ' database.
                                       lst.SelectedIndex = lst.FindStringExact("TISSUS DU RHONE")
                                       ville = TextOf(f, "tbVille")
                                       UiScript.Click(f, "btCancel")
                                   End Sub)
            Using frm As New FrmFourn
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        ' LYON must come back from the stored row, not from what was typed in the first run.
        Assert.Equal("LYON", ville)
        Assert.Contains("TISSUS DU RHONE", listed)
    End Sub

    ''' <summary>
    ''' With a filter that matches no supplier, pressing F4 must open no prompt: the script
    ''' registers none.
    ''' </summary>
    <Fact>
    Public Sub RenameKeyOfTheSupplierFileDoesNothingWhenTheFilterListsNoSupplier()
        Using ui As New UiScript()
            ui.OnForm(Of FrmFourn)(Sub(f)
                                       ' The filter text ZZZ leaves the supplier list empty.
                                       TypeIn(f, "tbFournFilter", "ZZZ")
                                       ' OnKeyDown is protected, so it is reached through
                                       ' reflection, with NonPublic and Instance. Invoking it on
                                       ' the form calls the form's own override through virtual
                                       ' dispatch, as a real F4 key press would.
                                       GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.F4)})
                                       UiScript.Click(f, "btCancel")
                                   End Sub)
            Using frm As New FrmFourn
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
    End Sub

    ' ---- a client (ribbon: Clients)

    ''' <summary>
    ''' A client (FournMag type 3) edited in the client file: its FournMag columns and its Client
    ''' columns (CTClient spans both) are saved by OK and read back when the file opens again.
    ''' </summary>
    <Fact>
    Public Sub ClientEditedInTheClientFileIsSavedWithItsClientColumnsAndReadBack()
        ' The client's FournMag row is made directly. The test returns with its id.
        Dim id As Integer = TestDb.AddFournMag("BOUTIQUE OUEST", CInt(DestType.Client))
        Using ui As New UiScript()
            ui.OnForm(Of FrmClient)(Sub(f)
                                        Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, "lstClient")
                                        lst.SelectedIndex = lst.FindStringExact("BOUTIQUE OUEST")
                                        ' The three fields sit on different tab pages of the
                                        ' client file, so TypeIn brings each one forward.
                                        TypeIn(f, "tbVille", "RENNES")
                                        TypeIn(f, "tbDevise", "EUR")
                                        TypeIn(f, "tbLivrVille", "NANTES")
                                        UiScript.Click(f, "btOK")
                                    End Sub)
            Using frm As New FrmClient
                Assert.Equal(DialogResult.OK, frm.ShowDialog())
            End Using
            Assert.True(ui.Done)
        End Using
        ' The city goes to FournMag, while the currency and the delivery city go to the Client row
        ' linked by idFournMag.
        Assert.Equal("RENNES", TestDb.Sql("SELECT ville FROM FournMag WHERE id = " & id))
        ' The Client part of the row, written beside FournMag.
        Assert.Equal("EUR", TestDb.Sql("SELECT devise FROM Client WHERE idFournMag = " & id))
        Assert.Equal("NANTES", TestDb.Sql("SELECT livrVille FROM Client WHERE idFournMag = " & id))

        ' Read back, then a change of a Client column alone is saved too.
        Dim livrVille As String = Nothing
        Using ui As New UiScript()
            ' Second run: the delivery city is read as loaded, then changed on its own.
            ui.OnForm(Of FrmClient)(Sub(f)
                                        Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, "lstClient")
                                        lst.SelectedIndex = lst.FindStringExact("BOUTIQUE OUEST")
                                        livrVille = TextOf(f, "tbLivrVille")
                                        TypeIn(f, "tbLivrVille", "ANGERS")
                                        UiScript.Click(f, "btOK")
                                    End Sub)
            Using frm As New FrmClient
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        ' NANTES read at open shows the first save was loaded back. ANGERS shows a change to a
        ' Client column alone is written.
        Assert.Equal("NANTES", livrVille)
        Assert.Equal("ANGERS", TestDb.Sql("SELECT livrVille FROM Client WHERE idFournMag = " & id))
    End Sub

    <Fact>
    Public Sub InvoiceMentionPickedInTheClientFileShowsItsText()
        ' A client made for this test only, so the mention it gets can be checked by its id.
        Dim client = TestDb.AddFournMag("BOUTIQUE SUD", CInt(DestType.Client))
        ' Beside the "none" row (id 0) that the file adds to an empty table.
        TestDb.Sql("IF NOT EXISTS (SELECT 1 FROM MentionFacture WHERE id = 0) BEGIN SET IDENTITY_INSERT MentionFacture ON; INSERT INTO MentionFacture (id, nom, mention) VALUES (0, '<Aucune>', ''); SET IDENTITY_INSERT MentionFacture OFF END")
        ' The mention picked below, with the text the label must show.
        TestDb.Sql("INSERT INTO MentionFacture (nom, mention) VALUES ('ESCOMPTE', 'Escompte 2 % a 10 jours')")
        Dim shown As String = Nothing
        Using ui As New UiScript()
            ' Picking ESCOMPTE must update lblMention with the mention's text, and OK must save
            ' the choice.
            ui.OnForm(Of FrmClient)(Sub(f)
                                        Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, "lstClient")
                                        lst.SelectedIndex = lst.FindStringExact("BOUTIQUE SUD")
                                        Try
                                            Dim cb As ComboBox = UiScript.Ctl(Of ComboBox)(f, "cbMention")
                                            cb.SelectedIndex = cb.FindStringExact("ESCOMPTE")
                                            shown = UiScript.Ctl(Of Label)(f, "lblMention").Text
                                        Finally
                                            ' Inside Finally, OK is clicked even if a step throws,
                                            ' so the modal file is closed and the test fails
                                            ' instead of hanging.
                                            UiScript.Click(f, "btOK")
                                        End Try
                                    End Sub)
            Using frm As New FrmClient
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        Assert.Equal("Escompte 2 % a 10 jours", shown)
        ' The choice is stored as idMentionFacture on the client's FournMag row. The join turns it
        ' back into the mention's name.
        Assert.Equal("ESCOMPTE", CStr(TestDb.Sql("SELECT m.nom FROM FournMag f INNER JOIN MentionFacture m ON m.id = f.idMentionFacture WHERE f.id = " & client)))
    End Sub

    ''' <summary>
    ''' "Nouveau client": a client made by the client file's own new-client path, its fields typed in,
    ''' saved by OK, then read back from the database and by the file opened again.
    ''' </summary>
    <Fact>
    Public Sub NewClientMadeInTheClientFileIsSavedAndReadBack()
        ' A client made with btAddClient, given a city and a delivery city, saved with OK, then
        ' read back.
        Using ui As New UiScript()
            ui.OnForm(Of FrmClient)(Sub(f)
                                        Try
                                            UiScript.Click(f, "btAddClient")
                                        Catch
                                            ' The file must not stay open on a failure (a field it can't leave keeps Close from closing it).
                                            f.DialogResult = DialogResult.Cancel
                                            Throw
                                        End Try
                                        ' These run only after btAddClient has returned, once the
                                        ' name prompt answered below has been handled.
                                        TypeIn(f, "tbVille", "BREST")
                                        TypeIn(f, "tbLivrVille", "QUIMPER")
                                        UiScript.Click(f, "btOK")
                                    End Sub)
            ' The raison sociale asked for by btAddClient.
            Answer(ui, "ARMOR MODE")
            Using frm As New FrmClient
                Assert.Equal(DialogResult.OK, frm.ShowDialog())
            End Using
            Assert.True(ui.Done)
        End Using
        Dim id As Integer = CInt(TestDb.Sql("SELECT id FROM FournMag WHERE raison_sociale = 'ARMOR MODE'"))
        ' The new-client path stores the type TypeDestComp, and the test asserts that, not
        ' DestType.Client.
        Assert.Equal(CInt(DestType.TypeDestComp), CInt(TestDb.Sql("SELECT type FROM FournMag WHERE id = " & id)))
        Assert.Equal("BREST", TestDb.Sql("SELECT ville FROM FournMag WHERE id = " & id))
        ' Its Client row, with the defaults the new-client path gives.
        Assert.Equal("QUIMPER", TestDb.Sql("SELECT livrVille FROM Client WHERE idFournMag = " & id))
        ' modeRegl is text with three parts split by "|". The payment-terms test shows the middle
        ' part is the day count.
        Assert.Equal("1|0|1", TestDb.Sql("SELECT modeRegl FROM Client WHERE idFournMag = " & id))
        ' The mandate date of a new client is the day of its creation.
        Assert.Equal(Date.Today, CDate(TestDb.Sql("SELECT dateMandat FROM Client WHERE idFournMag = " & id)))

        Dim ville As String = Nothing
        Dim mandat As Date
        Using ui As New UiScript()
            ui.OnForm(Of FrmClient)(Sub(f)
                                        Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, "lstClient")
                                        lst.SelectedIndex = lst.FindStringExact("ARMOR MODE")
                                        ville = TextOf(f, "tbVille")
                                        ' The picker's Value holds a time of day too. .Date drops
                                        ' it to compare with Date.Today.
                                        mandat = UiScript.Ctl(Of DateTimePicker)(f, "dtpDateMandat").Value.Date
                                        UiScript.Click(f, "btCancel")
                                    End Sub)
            Using frm As New FrmClient
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        Assert.Equal("BREST", ville)
        Assert.Equal(Date.Today, mandat)
    End Sub

    ''' <summary>
    ''' The mandate type picked for the shop's first client must be stored as is.
    ''' </summary>
    <Fact>
    Public Sub FirstClientOfTheShopKeepsTheMandateTypePicked()
        ' Removing every client first makes the one made here the first of the shop.
        TestDb.Sql("DELETE FROM Client; DELETE FROM FournMag WHERE type = " & CInt(DestType.Client))
        Using ui As New UiScript()
            ui.OnForm(Of FrmClient)(Sub(f)
                                        UiScript.Click(f, "btAddClient")
                                        ' FRST is picked after btAddClient, so it overrides
                                        ' whatever type the new-client path sets.
                                        UiScript.Ctl(Of RadioButton)(f, "rbFRST").Checked = True
                                        UiScript.Click(f, "btOK")
                                    End Sub)
            ' The name asked for by btAddClient.
            Answer(ui, "PREMIER CLIENT")
            Using frm As New FrmClient
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        ' The client is found by its raison sociale, and its typeMandat must equal the FRST value.
        Assert.Equal(CInt(TypeMandatPrelevement.FRST), CInt(TestDb.Sql("SELECT typeMandat FROM Client INNER JOIN FournMag ON FournMag.id = Client.idFournMag WHERE raison_sociale = 'PREMIER CLIENT'")))
    End Sub

    ''' <summary>
    ''' Paramètres of a client: the payment terms and the resale type, kept in hidden labels bound to
    ''' the row, show the stored values when the file opens; a change is saved by OK and shown again.
    ''' </summary>
    <Fact>
    Public Sub ClientPaymentTermsAndResaleTypeAreShownSavedAndShownAgain()
        ' The payment mode's id is the first part of modeRegl.
        Dim idMode As Integer = CInt(TestDb.Sql("INSERT INTO ModeReglClient (nom) VALUES ('TRAITE'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim id As Integer = TestDb.AddFournMag("A LA MODE", CInt(DestType.Client))
        ' Worked example: with idMode 7 the row starts as "7|30|0". Typing 60 days must give
        ' "7|60|0".
        TestDb.Sql(String.Format("INSERT INTO Client (idFournMag, modeRegl, typeMandat) VALUES ({0}, '{1}|30|0', 0)", id, idMode))
        ' The resale prices, turned on as at a start with the feature.
        Dim options As cGlobalOptions = Syvoza.slCommun.defs.gGlobalOptions
        Dim wasOn As Boolean = options.CanUsePR
        ' The manager is made only if no earlier code has made one. LoadData then runs with the
        ' feature on.
        If Syvoza.slCommun.defs.gPrixReventeMgr Is Nothing Then Syvoza.slCommun.defs.gPrixReventeMgr = New cPrixReventeMgr
        options.CanUsePR = True
        Syvoza.slCommun.defs.gPrixReventeMgr.LoadData()
        Try
            Dim shown As New List(Of String)
            ' The first pass reads, then changes and saves. The second pass only reads, so
            ' shown(1) is what the first pass saved.
            For Each change As Boolean In {True, False}
                Using ui As New UiScript()
                    ui.OnForm(Of FrmClient)(Sub(f)
                                                Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, "lstClient")
                                                lst.SelectedIndex = lst.FindStringExact("A LA MODE")
                                                Dim retro As ComboBox = UiScript.Ctl(Of ComboBox)(f, "cbTypeRetro")
                                                ' Each entry is the day count and the numeric
                                                ' TypeRetro value, for example "30 " followed by
                                                ' PaDeLExpediteur's value.
                                                shown.Add(TextOf(f, "tbNbrJours") & " " & CInt(retro.SelectedValue))
                                                If change Then
                                                    TypeIn(f, "tbNbrJours", "60")
                                                    ' The last item of the list. The assert below
                                                    ' expects PrixReventeExpediteur5 in that place.
                                                    retro.SelectedIndex = retro.Items.Count - 1
                                                End If
                                                UiScript.Click(f, "btOK")
                                            End Sub)
                    Using frm As New FrmClient
                        frm.ShowDialog()
                    End Using
                    Assert.True(ui.Done)
                End Using
            Next

            ' Only the middle part changes. The mode's id and the last part stay as inserted.
            Assert.Equal(idMode & "|60|0", TestDb.Sql("SELECT modeRegl FROM Client WHERE idFournMag = " & id))
            ' codeRevente is a FournMag column, while the day count lives in Client.
            Assert.Equal(CInt(TypeRetro.PrixReventeExpediteur5), CInt(TestDb.Sql("SELECT codeRevente FROM FournMag WHERE id = " & id)))
            Assert.Equal({"30 " & CInt(TypeRetro.PaDeLExpediteur), "60 " & CInt(TypeRetro.PrixReventeExpediteur5)}, shown)
        Finally
            ' Restored even when an assert fails, since the options are shared by the whole
            ' process.
            options.CanUsePR = wasOn
        End Try
    End Sub

    ' ---- rules of the screens

    <Fact>
    Public Sub SizeUsedByAnArticleStaysInItsGridWhileAnUnusedOneIsRemoved()
        ' A grid with sizes 38 and 40, made through the screens.
        Dim idGri As Integer = NewGrid("GRILLE PANTALONS", "38", "40")
        ' The model takes the grid as idGri1, and an article of size 38 makes that size in use.
        Dim idMod As Integer = CInt(TestDb.Sql("INSERT INTO Model (nom, idGri1) VALUES ('JEAN DROIT', " & idGri & "); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        TestDb.Sql("INSERT INTO Article (idMod, idTail) SELECT " & idMod & ", id FROM Taille WHERE nom = '38'")

        Using ui As New UiScript()
            ui.OnForm(Of frmGri)(Sub(f)
                                     ' Both sizes are removed in the screen. The check on OK keeps
                                     ' 38, which the article uses, and lets 40 go.
                                     PickAndClick(f, "lstTailGri", "38", "btDelTailGri")
                                     PickAndClick(f, "lstTailGri", "40", "btDelTailGri")
                                     UiScript.Click(f, "btOK")
                                 End Sub)
            ' Answers the one message shown, the warning about the size in use.
            ui.OnMessage(DialogResult.OK)
            Using frm As New frmGri
                Assert.Equal(DialogResult.OK, frm.ShowDialog(idGri, "GRILLE PANTALONS"))
            End Using
            Assert.True(ui.Done)
            ' The message must name the count of articles using the size: one here.
            Assert.Contains("1 article", ui.Messages(0))
        End Using
        ' One size is left in Gri_Tail, and the join shows it is 38.
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM Gri_Tail WHERE idGri = " & idGri)))
        Assert.Equal("38", TestDb.Sql("SELECT Taille.nom FROM Gri_Tail INNER JOIN Taille ON Taille.id = Gri_Tail.idTail WHERE idGri = " & idGri))
    End Sub

    <Fact>
    Public Sub CriterionUsedByModelsIsDeletedWithItsLinksOnlyWhenConfirmed()
        ' The criterion is linked to two models through Mod_Crit, so deleting it must warn first.
        Dim idCrit As Integer = CInt(TestDb.Sql("INSERT INTO Critere (nom) VALUES ('MATIERE'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        For Each m In {"POLO", "CHEMISE"}
            ' SCOPE_IDENTITY is the model inserted just before in the same batch, so each link
            ' points to its own model.
            TestDb.Sql(String.Format("INSERT INTO Model (nom) VALUES ('{0}'); INSERT INTO Mod_Crit (idMod, idCrit) VALUES (SCOPE_IDENTITY(), {1})", m, idCrit))
        Next
        ' Shared by both runs. The form is closed in the step because a delete does not close it.
        Dim pick = Sub(f As frmCrit)
                       Dim lst As ListBox = UiScript.Ctl(Of ListBox)(f, "lstCrit")
                       lst.SelectedIndex = lst.FindStringExact("MATIERE")
                       UiScript.Click(f, "btDelete")
                       f.Close()
                   End Sub

        Using ui As New UiScript()
            ' With No, the criterion and both links must stay.
            ui.OnForm(Of frmCrit)(pick).OnMessage(DialogResult.No)
            Using frm As New frmCrit
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
            ' The warning names the count of models and each model.
            Assert.Contains("2 modèles", ui.Messages(0))
            Assert.Contains("POLO", ui.Messages(0))
            Assert.Contains("CHEMISE", ui.Messages(0))
        End Using
        Assert.Equal(2, CInt(TestDb.Sql("SELECT COUNT(*) FROM Mod_Crit WHERE idCrit = " & idCrit)))

        Using ui As New UiScript()
            ' With Yes, the criterion goes and so do its links.
            ui.OnForm(Of frmCrit)(pick).OnMessage(DialogResult.Yes)
            Using frm As New frmCrit
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM Mod_Crit WHERE idCrit = " & idCrit)))
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM Critere WHERE id = " & idCrit)))
    End Sub

    ''' <summary>
    ''' Renaming CHAUSSURES as SACS is refused because SACS exists. The next name, SOULIERS, is
    ''' written.
    ''' </summary>
    <Fact>
    Public Sub CategoryRenameRefusesANameInUseAndWritesTheNewOne()
        ' The list opens only when a grid and a range exist.
        TestDb.Sql("IF NOT EXISTS (SELECT 1 FROM Grille WHERE id <> 0) INSERT INTO Grille (nom) VALUES ('GRILLE R')")
        TestDb.Sql("IF NOT EXISTS (SELECT 1 FROM Gamme WHERE id <> 0) INSERT INTO Gamme (nom) VALUES ('GAMME R')")
        ' Both categories exist before the list opens, so the rename meets a name already in use.
        TestDb.Sql("INSERT INTO Categorie (nom, IdTva) VALUES ('CHAUSSURES', 1); INSERT INTO Categorie (nom, IdTva) VALUES ('SACS', 1)")

        Using ui As New UiScript()
            ui.OnForm(Of frmCatList)(Sub(f)
                                         ' btRename opens a name prompt for the category selected.
                                         PickAndClick(f, "lstCat", "CHAUSSURES", "btRename")
                                         UiScript.Click(f, "btOK")
                                     End Sub)
            ' Worked trace: SACS is refused with a message, the message is acknowledged with OK,
            ' and the prompt asks again and takes SOULIERS.
            Answer(ui, "SACS")
            ui.OnMessage(DialogResult.OK)
            Answer(ui, "SOULIERS")
            Using frm As New frmCatList
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        ' CHAUSSURES is gone, SACS is still one row, and SOULIERS exists once.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM Categorie WHERE nom = 'CHAUSSURES'")))
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM Categorie WHERE nom = 'SACS'")))
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM Categorie WHERE nom = 'SOULIERS'")))
    End Sub

    ' ---- a carrier and its price grid (ribbon: Transporteurs; 002 prices a delivery with GetPrice)

    <Fact>
    Public Sub CarrierPriceGridIsSavedAndPricesAWeightByItsBracket()
        ' Works on the transport manager directly, without its screen.
        Dim mgr As New Transport.cTransportMgr()
        Assert.Equal(Transport.TransportError.NoError, mgr.AddTransporteur("TRANSPORTS DUPONT", "NORMAL"))
        ' A second carrier with the same name is refused, even with another second argument.
        Assert.Equal(Transport.TransportError.DuplicateTransporteur, mgr.AddTransporteur("TRANSPORTS DUPONT", "AUTRE"))
        Dim idT As Integer = mgr.GetTransporteurList().First(Function(k) k.Value = "TRANSPORTS DUPONT").Key
        ' A new carrier has exactly one price grid. Single fails otherwise.
        Dim tarif As Transport.Tarif = mgr.GetTarifsTransporteur(idT).Single()
        ' A new grid has one zone and the bracket limit 100; 20 is put before it.
        Assert.Equal(0, tarif.AddBorne(20))
        ' The first index is the grid's only zone. The second runs through the prices of the
        ' brackets split at 20 and 100.
        tarif.Prix(0)(0) = 8D
        tarif.Prix(0)(1) = 12D
        tarif.Prix(0)(2) = 30D
        ' Saved so a manager loaded afresh reads the grid from the database.
        tarif.SaveTarif()

        ' Read back by a manager loaded afresh, as the back office makes it at start.
        Dim again As New Transport.cTransportMgr()
        ' The grid has one zone, and GetPrice takes that zone's id.
        Dim idZone As Integer = again.GetZonesTarif(tarif.id).Single().id
        ' Worked numbers: 5 is below 20 and takes 8; 20 already takes the next price, 12; 150 is
        ' past 100 and takes 30; weight 0 gives 0.
        Assert.Equal(8D, again.GetPrice(idZone, 5D))
        Assert.Equal(12D, again.GetPrice(idZone, 20D))
        Assert.Equal(30D, again.GetPrice(idZone, 150D))
        Assert.Equal(0D, again.GetPrice(idZone, 0D))
    End Sub

    ''' <summary>
    ''' A zone that a client points to cannot be deleted, while the grid's other zone, with no
    ''' client, can.
    ''' </summary>
    <Fact>
    Public Sub ZoneWithoutClientIsDeletedFromAGridWhoseOtherZoneHasOne()
        Dim mgr As New Transport.cTransportMgr()
        mgr.AddTransporteur("TRANSPORTS MARTIN", "NORMAL")
        Dim tarif As Transport.Tarif = mgr.GetTarifsTransporteur(mgr.GetTransporteurList().First(Function(k) k.Value = "TRANSPORTS MARTIN").Key).Single()
        ' The grid goes from one zone to two, and the save gives the new zone an id.
        tarif.AddZone("Zone 2")
        tarif.SaveTarif()
        Dim id As Integer = TestDb.AddFournMag("BOUTIQUE NORD", CInt(DestType.Client))
        ' The client points to the first zone by its id, through idZone.
        TestDb.Sql(String.Format("INSERT INTO Client (idFournMag, idZone, typeMandat) VALUES ({0}, {1}, 0)", id, tarif.Zones(0).id))

        ' Zone 0 has a client, so DeleteZone refuses it. Zone 1 has none and goes.
        Assert.Equal(Transport.TransportError.CannotDeleteZone, tarif.DeleteZone(0))
        Assert.Equal(Transport.TransportError.NoError, tarif.DeleteZone(1))
        ' Only the first zone is left. Its name is "Zone 1".
        Assert.Equal("Zone 1", tarif.Zones.Single().Nom)
    End Sub

End Class
