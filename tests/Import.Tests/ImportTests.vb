Imports Syvoza.Import.ImpObj
Imports Syvoza.Import.Import_150_50

''' <summary>
''' The importer's two jobs, as its window runs them: the category file categ.dat and the till
''' files sc*.?? of data/ (made in the old till's record layouts) are previewed, then imported into
''' a fresh database, and read back.
''' </summary>
Public Class ImportTests
    Implements IDisposable

    ''' <summary>
    ''' Filled by the AddWarning and RaiseException handlers of both importers. Each test starts
    ''' with both lists empty, since xUnit makes a new instance per test.
    ''' </summary>
    Private ReadOnly warnings As New List(Of String)
    Private ReadOnly exceptions As New List(Of Exception)
    ''' <summary>
    ''' A scratch copy of data/, so tests that patch the till file never alter the originals.
    ''' </summary>
    Private ReadOnly dir As String

    Public Sub New()
        ' The importer's start (MainDLLEntry): French dates, the folders of the options, a database.
        Dim culture As New Globalization.CultureInfo("fr-FR")
        ' The culture is set on the test thread, where the importers run, so they read and write
        ' dates and numbers the French way.
        Threading.Thread.CurrentThread.CurrentCulture = culture
        dir = Path.Combine(Path.GetTempPath(), "importtests" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        ' Every file of data/ is copied, including categ.dat and the sc*.?? till files.
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        ' The importer's folders are rooted at the scratch copy, and InitializeDirectories must
        ' succeed before anything is read.
        importOptMgr.opt.rootDir = dir
        importOptMgr.opt.caisseDir = ""
        Assert.True(commonFunc.InitializeDirectories())
        ' Each test starts as a full import with no selected files. Tests that need a partial
        ' import switch isPartial themselves.
        importMgr.isPartial = False
        importMgr.selectedFiles.Clear()
        ' Each test gets a new database, so counts below start from nothing but the single shop
        ' that NewDatabase inserts.
        TestDb.NewDatabase()
        ' New importer instances replace the shared ones in defs, so handlers attached by earlier
        ' tests are not on them.
        defs.categClass = New cImportCategorie
        defs.caisseClass = New cImportCaisse
        For Each ctl As cBaseImport In New cBaseImport() {defs.categClass, defs.caisseClass}
            ' Only the message is kept, and the level argument is dropped.
            AddHandler ctl.AddWarning, Sub(message, level) warnings.Add(message)
            AddHandler ctl.RaiseException, Sub(ex) exceptions.Add(ex)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub CategoriesArePreviewedThenImported()
        ' Display fills the list view with one item per category and fills the grid, without any
        ' window being shown.
        Dim lsv As New ListView, fg As New C1.Win.C1FlexGrid.C1FlexGrid
        defs.categClass.Display(lsv, fg)
        Assert.Empty(exceptions)
        ' Sub-items carry ';'-terminated lists: column 1 holds the name, column 2 the
        ' sub-categories and column 6 the sizes.
        Assert.Equal(2, lsv.Items.Count)
        Assert.Equal("ROBES", lsv.Items(0).SubItems(1).Text)
        Assert.Equal("COURTES;LONGUES;ÉTÉ;", lsv.Items(0).SubItems(2).Text)
        Assert.Equal("36;38;40;", lsv.Items(0).SubItems(6).Text)
        Assert.Equal("4", lsv.Items(1).SubItems(7).Text)

        ' Import creates the categories with their sub-categories, colours and sizes, plus a range
        ' named ga_ and a grid named gr_ for each category.
        defs.categClass.Import()
        Assert.Empty(exceptions)
        Assert.Contains("Nombre d'enregistrements créés: 2", warnings)
        ' Rows with id 0 are left out of the check. pos keeps the file's order, so ROBES comes
        ' before PANTALONS.
        Assert.Equal("ROBES;PANTALONS", SqlList("SELECT nom FROM Categorie WHERE id <> 0 ORDER BY pos"))
        Dim robes As Integer = CInt(Sql("SELECT id FROM Categorie WHERE nom = 'ROBES'"))
        Assert.Equal("COURTES;LONGUES;ÉTÉ", SqlList("SELECT nom FROM SousCategorie WHERE idCat = " & robes & " ORDER BY pos"))
        ' NOIR is shared by both categories: one colour
        Assert.Equal("BEIGE;BLEU;DIVERS;NOIR;ROUGE", SqlList("SELECT nom FROM couleur ORDER BY nom"))
        Assert.Equal("36;38;40;L;M;S;TU;XL", SqlList("SELECT nom FROM Taille ORDER BY nom"))
        ' Colours come back in id order, which is the order they were created. Sizes come back in
        ' rang order S;M;L;XL, unlike the alphabetical order of the Taille table.
        Assert.Equal("NOIR;ROUGE;BLEU", SqlList("SELECT c.nom FROM gam_coul g INNER JOIN Gamme ga ON ga.id = g.idGam INNER JOIN couleur c ON c.id = g.idCoul WHERE ga.nom = 'ga_ROBES' ORDER BY c.id"))
        Assert.Equal("S;M;L;XL", SqlList("SELECT t.nom FROM Gri_Tail g INNER JOIN Grille gr ON gr.id = g.idGri INNER JOIN Taille t ON t.id = g.idTail WHERE gr.nom = 'gr_PANTALONS' ORDER BY g.rang"))
        Assert.Equal("ga_ROBES", SqlList("SELECT g.nom FROM Cat_Gam c INNER JOIN Gamme g ON g.id = c.idGam WHERE c.idCat = " & robes))
        Assert.Equal("gr_ROBES", SqlList("SELECT g.nom FROM Cat_Gri c INNER JOIN Grille g ON g.id = c.idGri WHERE c.idCat = " & robes))
        ' ImportCoul records, through pos, the colour order of each category.
        Assert.Equal("NOIR;ROUGE;BLEU", SqlList("SELECT c.nom FROM ImportCoul i INNER JOIN couleur c ON c.id = i.id WHERE i.idCat = " & robes & " ORDER BY i.pos"))
    End Sub

    <Fact>
    Public Sub FullCategoryImportRefusesToRunTwice()
        ' A second full import finds the categories already present. It warns of a duplicate and
        ' adds nothing, so the count stays at 2.
        defs.categClass.Import()
        warnings.Clear()
        defs.categClass.Import()
        Assert.Contains(warnings, Function(w) w.StartsWith("Enregistrement en double dans les catégories"))
        Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM Categorie WHERE id <> 0")))
    End Sub

    <Fact>
    Public Sub PartialCategoryImportUpdatesInPlace()
        defs.categClass.Import()
        ' The category, its range and its grid are renamed so that the partial import cannot find
        ' them by name. It must update them in place and restore ROBES, ga_ROBES and gr_ROBES.
        Sql("UPDATE Categorie SET nom = 'VIEUX NOM' WHERE nom = 'ROBES'")
        Sql("UPDATE Gamme SET nom = 'ga_VIEUX NOM' WHERE nom = 'ga_ROBES'")
        Sql("UPDATE Grille SET nom = 'gr_VIEUX NOM' WHERE nom = 'gr_ROBES'")
        importMgr.isPartial = True
        warnings.Clear()
        defs.categClass.Import()
        Assert.Empty(exceptions)
        Assert.Contains("ROBES modifié", warnings)
        Assert.Equal("ROBES;PANTALONS", SqlList("SELECT nom FROM Categorie WHERE id <> 0 ORDER BY pos"))
        ' There is exactly one ga_ROBES, because the range was renamed back rather than added
        ' again, and the sub-categories are not duplicated.
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM Gamme WHERE nom = 'ga_ROBES'")))
        Assert.Equal(4, CInt(Sql("SELECT COUNT(*) FROM SousCategorie WHERE id <> 0")))
    End Sub

    <Fact>
    Public Sub TillFilesArePreviewedThenImported()
        Dim lsv As New ListView, fg As New C1.Win.C1FlexGrid.C1FlexGrid
        ' Preview cells are read as (row, column) of the grid: the file name, a salesperson and
        ' the word acompte.
        defs.caisseClass.Display(lsv, fg)
        Assert.Empty(exceptions)
        Assert.Equal("sc0124.15", fg(1, 0))
        Assert.Equal("MARIE", fg(2, 3))
        Assert.Equal("acompte", fg(5, 6))

        defs.caisseClass.Import()
        Assert.Empty(exceptions)
        ' The single till is dated 2024-01-15 at midnight, and ticket times are added to that day.
        Assert.Equal("2024-01-15 00:00", SqlList("SELECT [date] FROM Caisse"))
        Assert.Equal("MARIE;PAUL", SqlList("SELECT v.nom FROM Ticket t INNER JOIN Vendeur v ON v.id = t.idVendeur ORDER BY t.id"))
        ' option bits: 2 cancelled + 4 deposit; the time HHMM is added to the till's day
        Assert.Equal("0;6", SqlList("SELECT optionTicket FROM Ticket ORDER BY id"))
        Assert.Equal("2024-01-15 10:30;2024-01-15 17:45", SqlList("SELECT heure FROM Ticket ORDER BY id"))
        ' the unknown article 1234 is kept as the old article of a line of article 0
        Assert.Equal("1234", SqlList("SELECT idAncienArticle FROM TicketLigne WHERE idArticle = 0 AND idAncienArticle IS NOT NULL"))
        Assert.Contains(warnings, Function(w) w.StartsWith("Article inexistant: 1234"))
        ' The first ticket's line is 49.90 while its payment is 44.90. The second ticket has 30.00
        ' for both.
        Assert.Equal("49.90;30.00", SqlList("SELECT pVente FROM TicketLigne ORDER BY id"))
        Assert.Equal("3", SqlList("SELECT id FROM TypeRemise"))
        Assert.Equal("44.90;30.00", SqlList("SELECT montant FROM TicketReglement ORDER BY id"))
        ' The payment types are compared with their enum values, Especes then Cheque.
        Assert.Equal(CInt(Syvoza.slBase.TypeRegl.Especes) & ";" & CInt(Syvoza.slBase.TypeRegl.Cheque), SqlList("SELECT idTypeRegl FROM TicketReglement ORDER BY id"))
        ' SqlList would print a Date column as yyyy-MM-dd, so getting 15/01/24 shows this date is
        ' stored as French-formatted text.
        Assert.Equal("15/01/24", SqlList("SELECT [date] FROM TicketReglement WHERE [date] IS NOT NULL"))
    End Sub

    <Fact>
    Public Sub PartialTillImportReplacesTheTillsOfItsDays()
        ' The first import creates the till of 15 January, and a copy dated one day later is then
        ' inserted by hand.
        defs.caisseClass.Import()
        ' the till of the next day is not in the file: it stays
        Sql("INSERT INTO Caisse (idMag, [date], closed, fondCaisse, empreinte) SELECT idMag, DATEADD(day, 1, [date]), 1, 0, '' FROM Caisse")
        importMgr.isPartial = True
        ' The partial import replaces the till of the day its file covers. Tickets and lines stay
        ' at 2 instead of doubling, and the till of the 16th stays untouched.
        defs.caisseClass.Import()
        Assert.Empty(exceptions)
        Assert.Equal("2024-01-15 00:00;2024-01-16 00:00", SqlList("SELECT [date] FROM Caisse ORDER BY [date]"))
        Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM Ticket")))
        Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM TicketLigne")))
    End Sub

    <Fact>
    Public Sub TillFileOfAnUnknownShopIsReported()
        ' With no FournMag row, the till's shop cannot be matched and the importer warns.
        Sql("DELETE FROM FournMag")
        defs.caisseClass.Import()
        Assert.Contains(warnings, Function(w) w.StartsWith("Magasin non trouvé dans la base"))
    End Sub

    <Fact>
    Public Sub GiftVoucherPaymentIsNotImported()
        ' PAUL's ticket (the second 1659-byte record) is paid by gift voucher: the type byte of its
        ' payment (payments at byte 1523, type at byte 11 of the payment) is 5
        Dim till As String = Path.Combine(dir, "sc0124.15")
        Dim data As Byte() = File.ReadAllBytes(till)
        ' The patched byte is 1659 + 1523 + 11 = 3193 in the file.
        data(1659 + 1523 + 11) = 5
        File.WriteAllBytes(till, data)
        defs.caisseClass.Import()
        Assert.Empty(exceptions)
        ' The ticket itself is still imported, and only its payment is dropped, leaving the first
        ' ticket's 44.90.
        Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM Ticket")))
        Assert.Equal("44.90", SqlList("SELECT montant FROM TicketReglement ORDER BY id"))
    End Sub

End Class
