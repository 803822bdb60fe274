Imports C1.Win.C1FlexGrid
Imports Syvoza.Detail.dtStock

''' <summary>
''' The stock jobs of 018 dtStock, each opened as the back office's ribbon command opens it
''' (Detail.MDI.vb: cmd_StockHistArt, frmDetail.Ribbon.vb cmd_StockSeuilImport, cmd_StockSeuilVerif)
''' and driven as a user would.
''' </summary>
Public Class DtStockTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so each test starts from
    ''' TestDb.StartBackOffice before it adds its own rows.
    ''' </summary>
    Public Sub New()
        TestDb.StartBackOffice()
    End Sub

    ''' <summary>A model of the supplier with one article per stock of shop A; returns the article ids.</summary>
    Private Shared Function AddModel(name As String, fourn As Integer, ParamArray stocksA() As Decimal) As List(Of Long)
        ' Each model gets its own sub-category under category 0 and its own size grid, so the
        ' sizes added below belong to this model alone.
        Dim idSCat As Integer = CInt(TestDb.Sql("INSERT INTO SousCategorie (nom, idCat) VALUES ('SCAT " & name & "', 0); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idGri As Integer = CInt(TestDb.Sql("INSERT INTO Grille (nom) VALUES ('GRILLE " & name & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idMod As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Model (nom, idSCat, idFourn, idGri1, visible) VALUES ('{0}', {1}, {2}, {3}, 1); SELECT CAST(SCOPE_IDENTITY() AS int)", name, idSCat, fourn, idGri)))
        ' All the articles share one colour and differ by size only, which is why the model grids
        ' read by the tests have a single colour row.
        Dim idCoul As Integer = CInt(TestDb.Sql("INSERT INTO couleur (nom) VALUES ('BLEU'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim ids As New List(Of Long)
        ' One size and one article are made for each value, in order. For example,
        ' AddModel("ROBE", f, 1D, 2D) makes sizes T1 and T2 with ranks 1 and 2, and stock 1 and 2
        ' in shop A.
        For Each s In stocksA
            Dim idTail As Integer = CInt(TestDb.Sql("INSERT INTO Taille (nom) VALUES ('T" & (ids.Count + 1) & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
            TestDb.Sql(String.Format("INSERT INTO Gri_Tail (idGri, idTail, rang) VALUES ({0}, {1}, {2})", idGri, idTail, ids.Count + 1))
            Dim idArt As Long = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod, idCoul, idTail, visible) VALUES ({0}, {1}, {2}, 1); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod, idCoul, idTail)))
            ' The stock is converted to a whole number. Every article gets purchase price 10 and
            ' sale price 25 in both shops.
            TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente) VALUES ({0}, {1}, {2}, 10, 25)", idArt, TestDb.ShopA, CInt(s)))
            ' Shop B always starts at 0, so a test that needs stock there updates this row
            ' afterwards.
            TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente) VALUES ({0}, {1}, 0, 10, 25)", idArt, TestDb.ShopB))
            ids.Add(idArt)
        Next
        ' The ids follow the order of stocksA, so ids(0) is the article of the first size.
        Return ids
    End Function

    ''' <summary>The rows (operation, quantity) of the article history of a code, all periods or the form's own period.</summary>
    Private Shared Function History(code As String, Optional allPeriods As Boolean = True) As List(Of Tuple(Of String, Decimal))
        Dim rows As New List(Of Tuple(Of String, Decimal))
        Using ui As New UiScript
            ' The script runs once frmHistArt opens below. It collects the rows and closes the
            ' form so that ShowDialog returns.
            ui.OnForm(Of frmHistArt)(
                Sub(f)
                    ' False keeps the form's own period instead of all periods; the till test
                    ' relies on this.
                    UiScript.Ctl(Of CheckBox)(f, "chkToutesPeriodes").Checked = allPeriods
                    UiScript.Type(f, "tbCodeBarre", code)
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        ' Group node rows and rows with an empty operation cell are skipped, so
                        ' only detail lines are kept. Column 2 holds the operation text and column
                        ' 3 the signed quantity.
                        If fg(r, 2) IsNot Nothing AndAlso Not fg.Rows(r).IsNode Then rows.Add(Tuple.Create(CStr(fg(r, 2)), CDec(fg(r, 3))))
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmHistArt
                frm.ShowDialog()
            End Using
            ' UiScript keeps a failure raised inside the script. Throwing it here makes the test
            ' fail with that failure instead of carrying on with a partial list.
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        Return rows
    End Function

    ''' <summary>The product filter the screen put in place of its designer's one.</summary>
    Private Shared Function ProdFilter(c As Control) As Syvoza.slStVt.ucBaseProdFilter
        ' Searches the control tree depth first and returns the first ucBaseProdFilter found at
        ' any depth, or Nothing when there is none.
        For Each child As Control In c.Controls
            If TypeOf child Is Syvoza.slStVt.ucBaseProdFilter Then Return CType(child, Syvoza.slStVt.ucBaseProdFilter)
            Dim found = ProdFilter(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ArticleHistoryListsTheDeliveryAndTheSaleOfTheArticle()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN HIST", 1)
        Dim art As Long = AddModel("CHEMISE", fourn, 3D)(0)
        ' A delivery note of type 1 for shop A; its single line brings 5 of the article at the
        ' model's prices.
        Dim idBL As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO LivraisonRetour (type, idMag, idFourn, numero, dateLivr, tempo) VALUES (1, {0}, {1}, 'BL1', '2026-01-10', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, fourn)))
        TestDb.Sql(String.Format("INSERT INTO LigneLivr (idLivr, idArt, quantite, prixAchat, prixVente) VALUES ({0}, {1}, 5, 10, 25)", idBL, art))
        ' A sale of 2 written straight into the statistics, with no ticket behind it.
        TestDb.Sql(String.Format("INSERT INTO StatVente (idMag, idMod, idArt, date, quantite, prixVente) VALUES ({0}, 0, {1}, '2026-01-12', 2, 25)", TestDb.ShopA, art))

        Dim rows = History(CStr(art))

        ' The initial stock of 3 written by AddModel adds no row, so only the delivery and the
        ' sale are listed.
        Assert.Equal(2, rows.Count)
        ' The delivery row carries the supplier's name and a positive quantity; the sale row
        ' carries a negative one.
        Assert.Contains(rows, Function(r) r.Item1.StartsWith("Entrée stock") AndAlso r.Item1.Contains("FOURN HIST") AndAlso r.Item2 = 5D)
        Assert.Contains(rows, Function(r) r.Item1 = "Vente" AndAlso r.Item2 = -2D)
    End Sub

    ''' <summary>
    ''' A till's sale, written as the till writes it (030 frmVente: AddTicket, AddTicketLigne,
    ''' VenteStockStat), shows once: not validated while its register is open, a sale once closed;
    ''' made today, it also shows in the form's own period, which ends today.
    ''' </summary>
    <Fact>
    Public Sub ATillSaleShowsOnceWhileItsRegisterIsOpenAndOnceClosed()
        Dim art As Long = AddModel("GILET", TestDb.AddFournMag("FOURN GILET", 1), 9D)(0)
        Dim today As String = Date.Today.ToString("yyyyMMdd")
        ' AddCaisse opens today's register for shop A and returns its id through the output
        ' parameter. The ticket below is attached to that register.
        Dim caisse As Integer = CInt(TestDb.Sql(String.Format("DECLARE @id Int; EXEC AddCaisse {0}, '{1}', 0, 0, @id OUTPUT; SELECT @id", TestDb.ShopA, today)))
        ' One ticket at 10:30 today holds two lines of the same article, 3 and 2. Each line is
        ' followed by VenteStockStat for its own quantity, as the till does line by line.
        TestDb.Sql(String.Format("DECLARE @t Int, @l BigInt; EXEC AddTicket {0}, 0, 75, '', 0, '{3} 10:30', 0, @t OUTPUT; " &
                                 "EXEC AddTicketLigne @t, {1}, 75, 0, 0, 20, 10, 0, 3, @l OUTPUT; EXEC VenteStockStat {1}, {2}, 3, 75, 0, '{3} 10:30'; " &
                                 "EXEC AddTicketLigne @t, {1}, 50, 0, 0, 20, 10, 0, 2, @l OUTPUT; EXEC VenteStockStat {1}, {2}, 2, 50, 0, '{3} 10:30'", caisse, art, TestDb.ShopA, today))

        ' Two lines of the article on one ticket: each shows, as not validated, then as a sale.
        Assert.Equal({Tuple.Create("Vente Caisse non validée", -3D), Tuple.Create("Vente Caisse non validée", -2D)}, History(CStr(art)).OrderBy(Function(r) r.Item2))
        ' Without all periods the two lines still show, because the form's own period ends today
        ' and the sale is dated today.
        Assert.Equal(2, History(CStr(art), False).Count)
        ' Closing the register turns the same two lines into sales. The count stays at two, so no
        ' line is listed twice.
        TestDb.Sql(String.Format("EXEC ClotureCaisse {0}, 0, ''", caisse))
        Assert.Equal({Tuple.Create("Vente", -3D), Tuple.Create("Vente", -2D)}, History(CStr(art)).OrderBy(Function(r) r.Item2))
    End Sub

    ''' <summary>
    ''' Article detail (cmd_StockConsultArt, Utils.DisplayStockArt): an article with no length, as
    ''' AddArticle stores it, opens with its stock in each shop.
    ''' </summary>
    <Fact>
    Public Sub ArticleDetailOpensForAnArticleWithoutLength()
        ' One article with stock 4 in shop A and 0 in shop B.
        Dim ids = AddModel("BONNET", TestDb.AddFournMag("FOURN BONNET", 1), 4D)
        Dim title As String = Nothing
        Dim cells As New List(Of String)
        Using ui As New UiScript
            ui.OnForm(Of Syvoza.slStock.frmStockConsult)(
                Sub(f)
                    ' The title is kept before the form is closed, so it can be checked for the
                    ' article id afterwards.
                    title = f.Text
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgDetail")
                    ' Every cell, fixed rows and columns included, is kept as text, so the stock
                    ' of 4 can be found without knowing its column.
                    For r As Integer = 0 To fg.Rows.Count - 1
                        For c As Integer = 0 To fg.Cols.Count - 1
                            cells.Add(CStr(fg(r, c)))
                        Next
                    Next
                    f.Close()
                End Sub)
            ' DisplayStockArt opens frmStockConsult by itself; the script reads it and closes it,
            ' and the call must then report True.
            Assert.True(Syvoza.slStock.Utils.DisplayStockArt(ids(0)))
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        Assert.Contains(CStr(ids(0)), title)
        Assert.Contains("4", cells)
    End Sub

    <Fact>
    Public Sub AnUnknownCodeGivesNoHistory()
        ' The code is typed as it stands, and the history must hold no detail row for it.
        Assert.Empty(History("987654"))
    End Sub

    <Fact>
    Public Sub ThresholdsImportedFromAFileFlagTheArticlesUnderThemAndTheCheckCreatesASupplierOrder()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN SEUIL", 1)
        ' Two articles, with stock 1 and 10 in shop A.
        Dim ids = AddModel("PANTALON", fourn, 1D, 10D)
        Dim file As String = Path.GetTempFileName()
        ' One line per article in the form "id;4", giving both articles a threshold of 4.
        IO.File.WriteAllLines(file, {ids(0) & ";4", ids(1) & ";4"})
        ' The import writes to the shop selected here, which is why only shop A's rows change.
        Syvoza.slCommun.defs.gMagSelector.MonoSelection = TestDb.ShopA

        ' Import (cmd_StockSeuilImport): threshold 1 of the selected shop.
        Using ui As New UiScript
            ui.OnForm(Of frmImportSeuil)(
                Sub(f)
                    ' rbSeuil1 sends the values to threshold 1, the alarm1 column. The message
                    ' shown after the import is answered with OK.
                    UiScript.Ctl(Of RadioButton)(f, "rbSeuil1").Checked = True
                    UiScript.Ctl(Of Syvoza.slTools.ucFileSelector)(f, "UcFileSelector1").FileName = file
                    UiScript.Click(f, "btOK")
                End Sub).OnMessage(DialogResult.OK)
            Using frm As New frmImportSeuil
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        ' GetTempFileName created the file, so it is removed once the import has read it.
        IO.File.Delete(file)
        Assert.Equal(4D, CDec(TestDb.Sql("SELECT alarm1 FROM StockMag WHERE idMag = " & TestDb.ShopA & " AND idArt = " & ids(0))))
        ' Shop B keeps its 0, which shows the import touched the selected shop only.
        Assert.Equal(0D, CDec(TestDb.Sql("SELECT alarm1 FROM StockMag WHERE idMag = " & TestDb.ShopB & " AND idArt = " & ids(0))))

        ' Check (cmd_StockSeuilVerif) on threshold 1, then a supplier order from it.
        Dim flagged As New List(Of Long)
        Using ui As New UiScript
            ui.OnForm(Of frmSeuilSelectLevel)(
                Sub(f)
                    ' Choosing level 1 here makes frmSeuilRech compare the stock with alarm1.
                    UiScript.Ctl(Of RadioButton)(f, "rbNiveau1").Checked = True
                    UiScript.Click(f, "btOK")
                End Sub).OnForm(Of frmSeuilRech)(
                Sub(f)
                    ' The supplier of the product filter: the order goes to it.
                    ProdFilter(f).idFourn = fourn
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        ' Column 1 holds the article id on detail rows. Cells that are not
                        ' numeric, such as headings, are left out.
                        If fg(r, 1) IsNot Nothing AndAlso IsNumeric(fg(r, 1)) Then flagged.Add(CLng(fg(r, 1)))
                    Next
                    ' The order button opens frmSaisieCB, which the next step answers with the
                    ' same supplier.
                    UiScript.Click(f, "btCommandeFournisseur")
                    f.Close()
                End Sub).OnForm(Of Syvoza.slBons.frmSaisieCB)(
                Sub(f)
                    UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = fourn
                    UiScript.Click(f, "btOK")
                End Sub)
            Using frm As New frmSeuilRech
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using

        ' Stock 1 is under 4, so the first article is flagged; stock 10 is over 4, so the second
        ' is not.
        Assert.Equal({ids(0)}, flagged.ToArray())
        ' MAX over no rows gives DBNull, not Nothing, which is why both checks below run before
        ' the id is used.
        Dim idCom As Object = TestDb.Sql("SELECT MAX(c.id) FROM Commande c INNER JOIN LigneCommande l ON l.idCom = c.id WHERE c.idMag = " & TestDb.ShopA & " AND l.idArt = " & ids(0))
        Assert.NotNull(idCom)
        Assert.IsNotType(Of DBNull)(idCom)
        ' The new order is addressed to the supplier set in both the filter and the combo.
        Assert.Equal(fourn, CInt(TestDb.Sql("SELECT idFourn FROM Commande WHERE id = " & CStr(idCom))))
        ' Threshold 4 less stock 1.
        Assert.Equal(3D, CDec(TestDb.Sql("SELECT quantite FROM LigneCommande WHERE idCom = " & CStr(idCom) & " AND idArt = " & ids(0))))
    End Sub

    ''' <summary>A model with two articles, each delivered once; the model history of one code lists both.</summary>
    <Fact>
    Public Sub ModelHistoryListsTheDeliveriesOfAllTheArticlesOfTheModel()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN MOD", 1)
        ' Both articles have no stock, so the history holds only the two delivery lines.
        Dim ids = AddModel("BLOUSON", fourn, 0D, 0D)
        Dim idBL As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO LivraisonRetour (type, idMag, idFourn, numero, dateLivr, tempo) VALUES (1, {0}, {1}, 'BL2', '2026-02-10', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, fourn)))
        TestDb.Sql(String.Format("INSERT INTO LigneLivr (idLivr, idArt, quantite, prixAchat, prixVente) VALUES ({0}, {1}, 2, 10, 25)", idBL, ids(0)))
        TestDb.Sql(String.Format("INSERT INTO LigneLivr (idLivr, idArt, quantite, prixAchat, prixVente) VALUES ({0}, {1}, 7, 10, 25)", idBL, ids(1)))

        Dim quantities As New List(Of Decimal)
        Using ui As New UiScript
            ui.OnForm(Of frmHistMod)(
                Sub(f)
                    UiScript.Ctl(Of CheckBox)(f, "chkToutesPeriodes").Checked = True
                    ' Only the first article's code is typed. The second delivery must still show,
                    ' because the search goes by model.
                    UiScript.Type(f, "tbCodeBarre", CStr(ids(0)))
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        If fg(r, 2) IsNot Nothing AndAlso Not fg.Rows(r).IsNode Then quantities.Add(CDec(fg(r, 3)))
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmHistMod
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using

        ' The values are sorted, 2 then 7, so the check does not depend on the grid's row order.
        quantities.Sort()
        Assert.Equal({2D, 7D}, quantities.ToArray())
    End Sub

    ''' <summary>Threshold entry: one value on threshold 2 of every article of the model, in every shop.</summary>
    <Fact>
    Public Sub ThresholdEntrySetsTheCheckedThresholdOfTheWholeModel()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN SAISIE", 1)
        Dim ids = AddModel("ROBE", fourn, 1D, 2D)
        Using ui As New UiScript
            ui.OnForm(Of frmSeuilSaisie)(
                Sub(f)
                    ' The second article's code is typed, yet the change must reach both articles
                    ' of the model.
                    UiScript.Type(f, "tbCode", CStr(ids(1)))
                    ' btModif opens frmModifSeuils, which the next step handles.
                    UiScript.Click(f, "btModif")
                    f.Close()
                End Sub).OnForm(Of frmModifSeuils)(
                Sub(f)
                    UiScript.Ctl(Of CheckBox)(f, "chkSeuil2").Checked = True
                    ' The control is held as Object, so Value is set through late binding whatever
                    ' its type.
                    Dim tb As Object = UiScript.Ctl(Of Control)(f, "tbSeuil")
                    tb.Value = 7D
                    UiScript.Click(f, "btOK")
                End Sub)
            Using frm As New frmSeuilSaisie
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        ' Two articles in two shops give four StockMag rows. Each must hold 7 in alarm2, while
        ' alarm1, the unchecked threshold, stays 0.
        Assert.Equal(4, CInt(TestDb.Sql("SELECT COUNT(*) FROM StockMag WHERE alarm2 = 7 AND alarm1 = 0 AND idArt IN (" & ids(0) & ", " & ids(1) & ")")))
    End Sub

    ''' <summary>Stock on supplier order by shop: ordered 10, 4 delivered, for the depot.</summary>
    <Fact>
    Public Sub StockOnSupplierOrderByShopShowsOrderedAndOutstandingQuantities()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN COM", 1)
        Dim art As Long = AddModel("GILET", fourn, 0D)(0)
        Dim idCom As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Commande (idMag, idFourn, numero, dateCom, tempo) VALUES ({0}, {1}, 'BC9', '2026-03-01', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, fourn)))
        ' 10 ordered and 4 delivered, so 6 are still to come.
        TestDb.Sql(String.Format("INSERT INTO LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES ({0}, {1}, 10, 4, 10, 25)", idCom, art))
        ' The depot is set to shop A, the shop whose row is read below.
        Syvoza.slCommun.defs.gIdDepot = TestDb.ShopA

        Dim found As Tuple(Of Decimal, Decimal) = Nothing
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStockComMag)(
                Sub(f)
                    ProdFilter(f).idFourn = fourn
                    ' InitValues is called late-bound on the date control, so the period covers
                    ' the order's year.
                    Dim dates As Object = UiScript.Ctl(Of Control)(f, "ucDateSel")
                    dates.InitValues(#1/1/2026#, #12/31/2026#)
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        ' On the row named after the shop, column 2 holds the ordered quantity and
                        ' column 3 the outstanding one.
                        If CStr(fg(r, 1)) = "MAGASIN A" Then found = Tuple.Create(CDec(fg(r, 2)), CDec(fg(r, 3)))
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmRepartStockComMag
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using

        Assert.NotNull(found)
        Assert.Equal(10D, found.Item1)
        ' 10 ordered less 4 delivered.
        Assert.Equal(6D, found.Item2)
    End Sub
    ''' <summary>
    ''' Stock on supplier order (cmd_StockComFournConsultDetail): the outstanding line is listed, and
    ''' the edits the screen makes on it (quantity, then the model's prices) reach the order.
    ''' </summary>
    <Fact>
    Public Sub StockOnSupplierOrderListsTheOutstandingLineAndItsEditsReachTheOrder()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN ENCOURS", 1)
        Dim art As Long = AddModel("PARKA", fourn, 0D)(0)
        ' The model id is needed for the price updates, which work by model and order.
        Dim idMod As Integer = CInt(TestDb.Sql("SELECT idMod FROM Article WHERE id = " & art))
        Dim idCom As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Commande (idMag, idFourn, numero, dateCom, tempo) VALUES ({0}, {1}, 'BC7', '2026-03-02', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, fourn)))
        ' 8 ordered and 3 delivered.
        TestDb.Sql(String.Format("INSERT INTO LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES ({0}, {1}, 8, 3, 10, 25)", idCom, art))

        Dim listed As Boolean
        Using ui As New UiScript
            ui.OnForm(Of frmStockComRecherche)(
                Sub(f)
                    ProdFilter(f).idFourn = fourn
                    Dim dates As Object = UiScript.Ctl(Of Control)(f, "ucDateSel")
                    dates.InitValues(#1/1/2026#, #12/31/2026#)
                    ' Both detail levels are checked so the order number shows in a cell; the loop
                    ' then searches every column for it.
                    UiScript.Ctl(Of CheckBox)(f, "chkDispBC").Checked = True
                    UiScript.Ctl(Of CheckBox)(f, "chkDispArticles").Checked = True
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        For c As Integer = 0 To fg.Cols.Count - 1
                            If CStr(fg(r, c)) = "BC7" Then listed = True
                        Next
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmStockComRecherche
                frm.ShowDialog(False)
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        Assert.True(listed)

        ' The data context's updates are called directly on the order line, with the same
        ' connection string the program uses.
        Using dc As New dcStockDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            ' The call must return 1 for the single line of this article in this order.
            Assert.Equal(1, dc.UpdateQttComArtBC(idCom, art, 12D))
            ' Purchase price and then sale price are set for the model's lines in this order. The
            ' three queries below read back that one line.
            dc.UpdatePAModeleBC(idMod, idCom, 11D)
            dc.UpdatePVModeleBC(idMod, idCom, 30D)
        End Using
        Assert.Equal(12D, CDec(TestDb.Sql("SELECT quantite FROM LigneCommande WHERE idCom = " & idCom)))
        Assert.Equal(11D, CDec(TestDb.Sql("SELECT prixAchat FROM LigneCommande WHERE idCom = " & idCom)))
        Assert.Equal(30D, CDec(TestDb.Sql("SELECT prixVente FROM LigneCommande WHERE idCom = " & idCom)))
    End Sub
    ''' <summary>
    ''' Detail print of the stock on supplier order (frmStockComRecherche.PrintDetails): the model's
    ''' grid, built as the print builds it, shows the outstanding quantity of its order line under its
    ''' colour and shop.
    ''' </summary>
    <Fact>
    Public Sub StockOnSupplierOrderDetailPrintShowsTheOutstandingQuantityOfTheModel()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN DETAIL", 1)
        Dim art As Long = AddModel("BLOUSON", fourn, 0D)(0)
        Dim idMod As Integer = CInt(TestDb.Sql("SELECT idMod FROM Article WHERE id = " & art))
        Dim idCom As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Commande (idMag, idFourn, numero, dateCom, tempo) VALUES ({0}, {1}, 'BC9', '2026-03-02', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, fourn)))
        TestDb.Sql(String.Format("INSERT INTO LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES ({0}, {1}, 8, 3, 10, 25)", idCom, art))

        ' The control is built on its own, without its screen. It is put in print mode, given the
        ' display and note modes the print uses, then refreshed once.
        Using uc As New ucCTLStockCom
            uc.SetPrintMode(New Syvoza.slCommun.defs.CPrintOpt)
            uc.ChangeDisplayMode(Syvoza.slStVt.CTLDisplayMode.CmdFrs, False)
            uc.SetData(idMod, DateComFilterType.com)
            uc.SetModeBon(Syvoza.slBase.TypeBon.CmdFrs, Syvoza.slBase.ModeVisualisation.Print)
            uc.RefreshCtrl(False)
            Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(uc, "fgDetail")
            ' The row is found by the shop name in column 0, matched in full from row 0. Its
            ' column 2 must show 8 ordered less 3 delivered.
            Assert.Equal(5D, CDec(fg(fg.FindRow("MAGASIN A", 0, 0, False, True, False), 2)))
        End Using
    End Sub
    ''' <summary>
    ''' Stock on supplier order by model (cmd_StockComFournConsultDetail, the screen's first view): two
    ''' orders of the model, 10 at 20 / 40 with 4 delivered and 2 at 26 / 52, show one row with the
    ''' average unit prices of the lines and their totals.
    ''' </summary>
    <Fact>
    Public Sub StockOnSupplierOrderShowsOneRowPerModelWithItsPrices()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN PRIX", 1)
        Dim art As Long = AddModel("MANTEAU", fourn, 0D)(0)
        ' Each string holds one order's number, quantity ordered, quantity delivered, purchase
        ' price and sale price: BC11 has 10 with 4 delivered at 20 / 40, and BC12 has 2 at 26 /
        ' 52.
        For Each l In {"'BC11', 10, 4, 20, 40", "'BC12', 2, 0, 26, 52"}
            Dim v = l.Split(","c)
            ' The quoted number goes into the SQL as it stands; the spaces the split leaves before
            ' the other values do no harm in SQL.
            Dim idCom As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Commande (idMag, idFourn, numero, dateCom, tempo) VALUES ({0}, {1}, {2}, '2026-03-05', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, fourn, v(0))))
            TestDb.Sql(String.Format("INSERT INTO LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES ({0}, {1}, {2}, {3}, {4}, {5})", idCom, art, v(1), v(2), v(3), v(4)))
        Next

        Dim shown As New List(Of String)
        Using ui As New UiScript
            ui.OnForm(Of frmStockComRecherche)(
                Sub(f)
                    ProdFilter(f).idFourn = fourn
                    Dim dates As Object = UiScript.Ctl(Of Control)(f, "ucDateSel")
                    dates.InitValues(#1/1/2026#, #12/31/2026#)
                    ' By model: no order, colour or article detail (the screen keeps the last choice).
                    For Each chk In {"chkDispBC", "chkDispCoul", "chkDispArticles"}
                        UiScript.Ctl(Of CheckBox)(f, chk).Checked = False
                    Next
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    ' Only visible rows of the model are kept. Columns 17 to 26 are read, leaving
                    ' out 18 to 20, which gives seven values, each printed with at most two
                    ' decimals and a dot.
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        ' Rest. qty, P.A.M., P.A.T. rest, ordered qty, P.A.T., P.V.M., P.V.T.
                        If fg.Rows(r).IsVisible AndAlso CStr(fg(r, 3)) = "MANTEAU" Then shown.Add(String.Join(" ", Enumerable.Range(17, 10).Where(Function(c) c < 18 OrElse c > 20).Select(Function(c) CDec(fg(r, c)).ToString("0.##", Globalization.CultureInfo.InvariantCulture))))
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmStockComRecherche
                frm.ShowDialog(False)
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        ' The outstanding quantity is 6 + 2 = 8. P.A.M. is (10×20 + 2×26) / 12 = 21, so the
        ' averages are weighted by the quantity ordered. P.A.T. rest is 6×20 + 2×26 = 172, the
        ' quantity ordered is 12, P.A.T. is 252, P.V.M. is (10×40 + 2×52) / 12 = 42, and P.V.T. is
        ' 504.
        Assert.Equal({"8 21 172 12 252 42 504"}, shown.ToArray())
    End Sub
    ''' <summary>
    ''' Client-order distribution (cmd_StockComClientRepart): a client order shipped by the depot is
    ''' counted for its shop, and its chart opens over the grid.
    ''' </summary>
    <Fact>
    Public Sub ClientOrderDistributionCountsTheDepotsClientOrdersAndDrawsItsChart()
        ' The client is created through AddFournMag with 3 as its second argument, while the
        ' supplier gets 1.
        Dim client As Integer = TestDb.AddFournMag("CLIENT REPART", 3)
        Dim fourn As Integer = TestDb.AddFournMag("FOURN REPART", 1)
        Dim art As Long = AddModel("CASQUETTE", fourn, 0D)(0)
        ' An order of shop A, number CC1, addressed to the client rather than to the supplier.
        Dim idCom As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Commande (idMag, idFourn, numero, dateCom, tempo) VALUES ({0}, {1}, 'CC1', '2026-04-02', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, client)))
        ' 5 ordered and 1 delivered.
        TestDb.Sql(String.Format("INSERT INTO LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES ({0}, {1}, 5, 1, 10, 25)", idCom, art))
        ' With shop A as the depot, the order counts for that shop's row.
        Syvoza.slCommun.defs.gIdDepot = TestDb.ShopA

        Dim found As Tuple(Of Decimal, Decimal) = Nothing
        Dim chartShown As Boolean
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStockComClient)(
                Sub(f)
                    ProdFilter(f).idFourn = fourn
                    Dim dates As Object = UiScript.Ctl(Of Control)(f, "ucDateSel")
                    dates.InitValues(#1/1/2026#, #12/31/2026#)
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        If CStr(fg(r, 1)) = "MAGASIN A" Then found = Tuple.Create(CDec(fg(r, 2)), CDec(fg(r, 3)))
                    Next
                    ' The chart opens over the grid and is answered by the frmGraph step before
                    ' this form is closed.
                    UiScript.Click(f, "btGraph")
                    f.Close()
                End Sub).OnForm(Of Syvoza.slCommun.frmGraph)(
                Sub(g)
                    chartShown = True
                    g.Close()
                End Sub)
            Using frm As New frmRepartStockComClient
                frm.ShowDialog(False)
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using

        Assert.NotNull(found)
        Assert.Equal(5D, found.Item1)
        ' 5 ordered less 1 delivered.
        Assert.Equal(4D, found.Item2)
        Assert.True(chartShown)
    End Sub
    ''' <summary>
    ''' Threshold entry per model (frmSeuilSaisie, then its colour/size grid): a threshold typed in the
    ''' all-shops cell of the first size is saved for that article in every shop (UpdateSeuilArt).
    ''' </summary>
    <Fact>
    Public Sub ThresholdTypedInTheModelGridIsSavedForTheArticleInEveryShop()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN GRILLE", 1)
        Dim ids = AddModel("JUPE", fourn, 1D, 2D)
        Using ui As New UiScript
            ui.OnForm(Of frmSeuilSaisie)(
                Sub(f)
                    ' btSaisie, not btModif, opens the colour/size grid frmSeuilConsult.
                    UiScript.Type(f, "tbCode", CStr(ids(1)))
                    UiScript.Click(f, "btSaisie")
                    f.Close()
                End Sub).OnForm(Of frmSeuilConsult)(
                Sub(f)
                    ' Row 2: the colour, column 2: the first size.
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgDetail")
                    fg.Select(2, 2)
                    ' StartEditing, then setting the editor's text, then FinishEditing follows the
                    ' path of a typed value, so the grid's own handling of the edited cell runs.
                    fg.StartEditing(2, 2)
                    fg.Editor.Text = "6"
                    fg.FinishEditing()
                    UiScript.Click(f, "btOK")
                End Sub)
            Using frm As New frmSeuilSaisie
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        ' The first size belongs to ids(0), so both of its shop rows must hold 6.
        Assert.Equal(2, CInt(TestDb.Sql("SELECT COUNT(*) FROM StockMag WHERE alarm1 = 6 AND idArt = " & ids(0))))
        ' The second article, whose code was typed, keeps 0 everywhere, because only the edited
        ' cell is saved.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM StockMag WHERE alarm1 <> 0 AND idArt = " & ids(1))))
    End Sub
    ''' <summary>
    ''' Retrocession from the threshold check: shop A under its threshold is refilled from shop B
    ''' (btRetrocession, then slBons' retrocession options, barcode entry and note).
    ''' </summary>
    <Fact>
    Public Sub ThresholdCheckMakesARetrocessionFromAnotherShop()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN RETRO", 1)
        Dim art As Long = AddModel("ECHARPE", fourn, 1D)(0)
        ' Threshold 5 in shop A against stock 1 leaves 4 missing.
        TestDb.Sql(String.Format("UPDATE StockMag SET alarm1 = 5 WHERE idArt = {0} AND idMag = {1}", art, TestDb.ShopA))
        ' Shop B gets 9, which is enough to cover the 4.
        TestDb.Sql(String.Format("UPDATE StockMag SET quantite = 9 WHERE idArt = {0} AND idMag = {1}", art, TestDb.ShopB))
        Syvoza.slCommun.defs.gMagSelector.MonoSelection = TestDb.ShopA

        Using ui As New UiScript
            ui.OnForm(Of frmSeuilSelectLevel)(
                Sub(f)
                    UiScript.Ctl(Of RadioButton)(f, "rbNiveau1").Checked = True
                    UiScript.Click(f, "btOK")
                End Sub).OnForm(Of frmSeuilRech)(
                Sub(f)
                    ProdFilter(f).idFourn = fourn
                    UiScript.Click(f, "btSearch")
                    ' btRetrocession opens frmReassortRetro, frmSaisieCB and frmDetailBLInterne,
                    ' each answered by the steps below in the order they open.
                    UiScript.Click(f, "btRetrocession")
                    f.Close()
                End Sub).OnForm(Of Syvoza.slBons.frmReassortRetro)(
                Sub(f) UiScript.Click(f, "btOK")).OnForm(Of Syvoza.slBons.frmSaisieCB)(
                Sub(f)
                    ' Shop B is chosen as the shop that gives the goods.
                    UiScript.Ctl(Of ComboBox)(f, "cbMag").SelectedValue = TestDb.ShopB
                    UiScript.Click(f, "btOK")
                End Sub).OnForm(Of Syvoza.slBons.frmDetailBLInterne)(
                Sub(f) UiScript.Click(f, "btOK"))
            Using frm As New frmSeuilRech
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using

        ' The note is looked up as type 3 with shop B in idMag and shop A in idFourn, the giving
        ' and the receiving shop.
        Dim idBL As Object = TestDb.Sql(String.Format("SELECT MAX(b.id) FROM LivraisonRetour b INNER JOIN LigneLivr l ON l.idLivr = b.id WHERE b.type = 3 AND b.idMag = {0} AND b.idFourn = {1} AND l.idArt = {2}", TestDb.ShopB, TestDb.ShopA, art))
        Assert.IsNotType(Of DBNull)(idBL)
        ' Threshold 5 less stock 1.
        Assert.Equal(4D, CDec(TestDb.Sql("SELECT quantite FROM LigneLivr WHERE idLivr = " & CStr(idBL))))
    End Sub

    ''' <summary>
    ''' Threshold check counting the quantities on order: of two articles under threshold 4 with stock 1,
    ''' the one with 5 on order is covered (gap 2), so the supplier order holds only the other one.
    ''' </summary>
    <Fact>
    Public Sub SupplierOrderFromTheCheckLeavesOutTheArticleAlreadyCoveredByItsOrders()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN COUVERT", 1)
        Dim ids = AddModel("BLOUSON", fourn, 1D, 1D)
        ' Threshold 4 is set on both articles in shop A, each with stock 1.
        TestDb.Sql(String.Format("UPDATE StockMag SET alarm1 = 4 WHERE idMag = {0} AND idArt IN ({1}, {2})", TestDb.ShopA, ids(0), ids(1)))
        Dim idOld As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Commande (idMag, idFourn, numero, dateCom, tempo) VALUES ({0}, {1}, 'BC9', '2026-03-02', 0); SELECT CAST(SCOPE_IDENTITY() AS int)", TestDb.ShopA, fourn)))
        ' 5 of the second article are on order and not delivered: stock 1 plus 5 makes 6, which is
        ' 2 over the threshold.
        TestDb.Sql(String.Format("INSERT INTO LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES ({0}, {1}, 5, 0, 10, 25)", idOld, ids(1)))
        Syvoza.slCommun.defs.gMagSelector.MonoSelection = TestDb.ShopA

        Using ui As New UiScript
            ui.OnForm(Of frmSeuilSelectLevel)(
                Sub(f)
                    UiScript.Ctl(Of RadioButton)(f, "rbNiveau1").Checked = True
                    UiScript.Click(f, "btOK")
                End Sub).OnForm(Of frmSeuilRech)(
                Sub(f)
                    ProdFilter(f).idFourn = fourn
                    ' chkStockCom makes the check count the quantities on order.
                    UiScript.Ctl(Of CheckBox)(f, "chkStockCom").Checked = True
                    UiScript.Click(f, "btSearch")
                    UiScript.Click(f, "btCommandeFournisseur")
                    f.Close()
                End Sub).OnForm(Of Syvoza.slBons.frmSaisieCB)(
                Sub(f)
                    UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = fourn
                    UiScript.Click(f, "btOK")
                End Sub)
            Using frm As New frmSeuilRech
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using

        ' The new order is the latest for this supplier in shop A, leaving out the order that
        ' already existed.
        Dim idCom As Object = TestDb.Sql(String.Format("SELECT MAX(id) FROM Commande WHERE idMag = {0} AND id <> {1} AND idFourn = {2}", TestDb.ShopA, idOld, fourn))
        Assert.IsNotType(Of DBNull)(idCom)
        ' First article: threshold 4 less stock 1.
        Assert.Equal(3D, CDec(TestDb.Sql("SELECT quantite FROM LigneCommande WHERE idCom = " & CStr(idCom) & " AND idArt = " & ids(0))))
        ' The second article has no line, because its existing order already covers the threshold.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM LigneCommande WHERE idCom = " & CStr(idCom) & " AND idArt = " & ids(1))))
    End Sub
End Class
