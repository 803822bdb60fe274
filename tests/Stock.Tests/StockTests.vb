Imports C1.Win.C1FlexGrid
Imports Syvoza.slStock
Imports Syvoza.slStVt

''' <summary>
''' The stock jobs of the back office, each opened as its ribbon command opens it (Detail.MDI.vb,
''' frmDetail.Ribbon.vb) and driven as a user would: the stock search, an inventory prepared,
''' counted, compared and applied to the stock, and the messages between workstations.
''' </summary>
Public Class StockTests

    Public Sub New()
        TestDb.StartBackOffice()
    End Sub

    ''' <summary>A model of a new supplier with one article per given stock: {stock in A, stock in B}.</summary>
    Private Shared Function AddModel(name As String, ParamArray stocks()() As Decimal) As List(Of Long)
        Dim fourn As Integer = TestDb.AddFournMag("FOURN " & name, 1)
        Dim idCat As Integer = CInt(TestDb.Sql("INSERT INTO Categorie (nom) VALUES ('CAT " & name & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idSCat As Integer = CInt(TestDb.Sql("INSERT INTO SousCategorie (nom, idCat) VALUES ('SCAT " & name & "', " & idCat & "); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idCoul As Integer = CInt(TestDb.Sql("INSERT INTO couleur (nom) VALUES ('NOIR'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idMod As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Model (nom, idSCat, idFourn, visible) VALUES ('{0}', {1}, {2}, 1); SELECT CAST(SCOPE_IDENTITY() AS int)", name, idSCat, fourn)))
        Dim ids As New List(Of Long)
        For Each s In stocks
            Dim idTail As Integer = CInt(TestDb.Sql("INSERT INTO Taille (nom) VALUES ('T" & (ids.Count + 1) & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
            Dim idArt As Long = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod, idCoul, idTail, visible) VALUES ({0}, {1}, {2}, 1); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod, idCoul, idTail)))
            TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente) VALUES ({0}, {1}, {2}, 10, 25)", idArt, TestDb.ShopA, s(0).ToString(Globalization.CultureInfo.InvariantCulture)))
            TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente) VALUES ({0}, {1}, {2}, 10, 25)", idArt, TestDb.ShopB, s(1).ToString(Globalization.CultureInfo.InvariantCulture)))
            ids.Add(idArt)
        Next
        Return ids
    End Function

    Private Shared Function Stock(idArt As Long, idMag As Integer) As Decimal
        Return CDec(TestDb.Sql(String.Format("SELECT quantite FROM StockMag WHERE idArt = {0} AND idMag = {1}", idArt, idMag)))
    End Function

    ''' <summary>
    ''' Runs the back office's article stock search (cmd_StockConsultDetail) without totals and
    ''' returns, for the articles of the model, the stock column of each row.
    ''' </summary>
    Private Shared Function SearchArticles(modelName As String) As Dictionary(Of Long, Decimal)
        Dim found As New Dictionary(Of Long, Decimal)
        Using ui As New UiScript
            ui.OnForm(Of frmArticleRecherche)(
                Sub(f)
                    UiScript.Ctl(Of ComboBox)(f, "cbCumul").SelectedValue = 2 ' per article
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        If Not fg.Rows(r).IsNode AndAlso CStr(fg(r, 7)) = modelName Then found(CLng(fg(r, 1))) = CDec(fg(r, 15))
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmArticleRecherche
                frm.ShowDialog()
            End Using
        End Using
        Return found
    End Function

    <Fact>
    Public Sub StockSearchListsTheArticlesWithTheStockOfTheSelectedShops()
        Dim ids = AddModel("PULL", {5D, 3D}, {0D, 2D})

        Dim all = SearchArticles("PULL")
        Assert.Equal(8D, all(ids(0)))
        Assert.Equal(2D, all(ids(1)))

        ' One shop: its own stock, and the article it has none of is left out.
        Syvoza.slCommun.defs.gMagSelector.MonoSelection = TestDb.ShopA
        Dim shopA = SearchArticles("PULL")
        Assert.Equal(5D, shopA(ids(0)))
        Assert.False(shopA.ContainsKey(ids(1)))
    End Sub

    <Fact>
    Public Sub HiddenArticlesAreLeftOutOfTheStockSearch()
        Dim ids = AddModel("VESTE", {1D, 1D}, {4D, 0D})
        TestDb.Sql("UPDATE Article SET visible = 0 WHERE id = " & ids(1))

        Dim all = SearchArticles("VESTE")
        Assert.True(all.ContainsKey(ids(0)))
        Assert.False(all.ContainsKey(ids(1)))
    End Sub

    ''' <summary>Picks a shop in the single shop list the inventory screens open.</summary>
    Private Shared Sub PickShop(ui As UiScript, idMag As Integer)
        ui.OnForm(Of Syvoza.slCommun.frmMagList)(
            Sub(f)
                Dim list As Object = UiScript.Ctl(Of Control)(f, "cbList")
                list.SelectedValue = idMag
                UiScript.Click(f, "btOK")
            End Sub)
    End Sub

    ''' <summary>Ticks one shop in the shop selection the back office opens for several shops.</summary>
    Private Shared Sub TickShop(ui As UiScript, name As String)
        ui.OnForm(Of Syvoza.slCommun.frmMultiMagList)(
            Sub(f)
                Dim list As CheckedListBox = UiScript.Ctl(Of CheckedListBox)(f, "lstItems")
                For i As Integer = 0 To list.Items.Count - 1
                    list.SetItemChecked(i, list.GetItemText(list.Items(i)) = name)
                Next
                UiScript.Click(f, "btOK")
            End Sub)
    End Sub

    <Fact>
    Public Sub InventoryIsPreparedCountedComparedAndAppliedToTheStock()
        Dim ids = AddModel("JEAN", {10D, 0D}, {4D, 0D})

        ' The manager is logged in, as frmDetail asks at start: his level holds the stock update
        ' right.
        Syvoza.slBase.defs.gAccessRights.ChangePassword(Syvoza.slBase.AccessLevel.L1, "gerant")
        Syvoza.slBase.defs.gAccessRights.SetAccess(Syvoza.slBase.AccessLevel.L1, Syvoza.slBase.UserAccess.SyvozaManager, True)
        Assert.True(Syvoza.slBase.defs.gAccessRights.ChangeLevel("gerant"))

        ' Preparation (cmd_StockInventPrepare): current stock of shop A.
        Using ui As New UiScript
            TickShop(ui, "MAGASIN A")
            ui.OnForm(Of frmPrepareInvent)(
                Sub(f)
                    UiScript.Ctl(Of RadioButton)(f, "rbStockActuel").Checked = True
                    UiScript.Click(f, "btOK")
                End Sub) _
              .OnMessage(DialogResult.Yes) _
              .OnMessage(DialogResult.OK)
            Using frm As New frmPrepareInvent
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        Assert.Equal(10D, CDec(TestDb.Sql(String.Format("SELECT stoTheo FROM InventStock WHERE idMag = {0} AND idArt = {1}", TestDb.ShopA, ids(0)))))

        ' Count (cmd_StockInventSaisie): the first article scanned 7 times over two lines, the
        ' second one counted 4; the compare button saves the count and opens the comparison, whose
        ' stock update applies the gaps.
        Using ui As New UiScript
            ui.OnForm(Of frmInventType)(Sub(f) UiScript.Click(f, "btOK"))
            PickShop(ui, TestDb.ShopA)
            ui.OnForm(Of frmInvent)(
                Sub(f)
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgSaisie")
                    For Each line In {Tuple.Create(ids(0), 5D), Tuple.Create(ids(0), 2D), Tuple.Create(ids(1), 4D)}
                        Dim r As Integer = fg.Rows.Count - 1
                        fg.StartEditing(r, 0)
                        fg.Editor.Text = CStr(line.Item1)
                        fg.FinishEditing(False)
                        fg.StartEditing(r, 1)
                        fg.Editor.Text = CStr(line.Item2)
                        fg.FinishEditing(False)
                    Next
                    UiScript.Click(f, "btCompare")
                    f.Close()
                End Sub)
            ui.OnForm(Of frmInventComp)(
                Sub(f)
                    UiScript.Click(f, "btSearch")
                    UiScript.Click(f, "btUpdateStock")
                    f.Close()
                End Sub) _
              .OnMessage(DialogResult.OK) _
              .OnMessage(DialogResult.No)
            Using frm As New frmInvent
                frm.ShowDialog(True, False)
            End Using
            Assert.True(ui.Done)
        End Using
        Assert.Equal(7D, CDec(TestDb.Sql(String.Format("SELECT stoInv FROM InventStock WHERE idMag = {0} AND idArt = {1}", TestDb.ShopA, ids(0)))))

        Assert.Equal(7D, Stock(ids(0), TestDb.ShopA))
        Assert.Equal(4D, Stock(ids(1), TestDb.ShopA))
        Assert.Equal(3D, CDec(TestDb.Sql("SELECT d.ecart FROM InventLogDetail d INNER JOIN InventLog l ON l.id = d.idLog WHERE d.idArt = " & ids(0))))
    End Sub

    <Fact>
    Public Sub AnInstantCountThatFailsOnTheServerLeavesTheStockAsItWas()
        Dim ids = AddModel("BLOUSON", {6D, 0D})
        ' An instant count mails its report, so it needs the workstation's mail settings.
        Syvoza.slBase.defs.MyPoste.MailSender = "magasin@example.com"
        Syvoza.slBase.defs.MyPoste.SMTPServer = "127.0.0.1"
        ' The gap log out of reach: the server fails the stock update of the counted article.
        TestDb.Sql("EXEC sp_rename 'InventLogDetail', 'InventLogDetailAside'")
        Dim failure As Exception = Nothing
        Try
            ' Stocks, Inventaire immédiat (cmd_StockInventInstantane): 4 counted, stock update.
            Using ui As New UiScript
                PickShop(ui, TestDb.ShopA)
                ui.OnForm(Of frmInvent)(
                    Sub(f)
                        Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgSaisie")
                        fg.StartEditing(1, 0)
                        fg.Editor.Text = CStr(ids(0))
                        fg.FinishEditing(False)
                        fg.StartEditing(1, 1)
                        fg.Editor.Text = "4"
                        fg.FinishEditing(False)
                        failure = Record.Exception(Sub() UiScript.Click(f, "btOK"))
                        f.Close()
                    End Sub) _
                  .OnMessage(DialogResult.No) ' Mono asks to close without saving as the button sets DialogResult, before its Click
                Using frm As New frmInvent
                    frm.ShowDialog(True, True)
                End Using
                Assert.True(ui.Done)
            End Using
            Assert.IsType(Of Syvoza.slTools.cTools.SyvozaException)(failure)
            Assert.False(Syvoza.slConnect.defs.gTxMgr.HasTransactionInProgress())
            Assert.Equal(6D, Stock(ids(0), TestDb.ShopA))
        Finally
            Syvoza.slConnect.defs.gTxMgr.RollbackTransaction()
            TestDb.Sql("EXEC sp_rename 'InventLogDetailAside', 'InventLogDetail'")
        End Try
    End Sub

    <Fact>
    Public Sub CountingAShopWithoutPreparedInventoryIsRefused()
        Dim result As DialogResult
        Using ui As New UiScript
            ui.OnForm(Of frmInventType)(Sub(f) UiScript.Click(f, "btOK"))
            PickShop(ui, TestDb.ShopB)
            ui.OnMessage(DialogResult.OK)
            Using frm As New frmInvent
                result = frm.ShowDialog(True, False)
            End Using
            Assert.True(ui.Done)
            Assert.Contains("pas été préparé", ui.Messages(0))
        End Using
        Assert.Equal(DialogResult.Abort, result)
    End Sub

    <Fact>
    Public Sub TheFullProductFilterLeavesOutTheModelDiversOfId0()
        ' Admin's Initialisation adds the category and the visible model DIVERS, both of id 0.
        TestDb.Sql("EXEC Import_InitCategTables; EXEC Import_InitModelTables")
        Dim models As New List(Of Object)
        Syvoza.slBase.defs.MyPoste.LoadSimpleProductFilter = False
        Try
            ' Stocks, Inventaire, Edition (cmd_StockInventEdit).
            Using ui As New UiScript
                ui.OnForm(Of frmInventStock)(
                    Sub(f)
                        Dim cb As ComboBox = UiScript.Ctl(Of ComboBox)(f, "cbMod")
                        For Each item In cb.Items
                            models.Add(cb.GetItemText(item))
                        Next
                        f.Close()
                    End Sub)
                Using frm As New frmInventStock
                    frm.ShowDialog()
                End Using
                Assert.True(ui.Done)
            End Using
        Finally
            Syvoza.slBase.defs.MyPoste.LoadSimpleProductFilter = True
        End Try
        ' The blank first row stands for no model; DIVERS, of the same id 0, would filter nothing.
        Assert.Equal(" ", models(0))
        Assert.DoesNotContain("DIVERS", models)
    End Sub

    <Fact>
    Public Sub MessageSentFromOneWorkstationShowsInTheOthersInbox()
        Dim till As Integer = CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Caisse 2'); SELECT CAST(SCOPE_IDENTITY() AS int)"))

        ' From the back office's inbox (frmDetail.OpenMessages): a new message to the other
        ' workstation.
        Using ui As New UiScript
            ui.OnForm(Of frmMessage)(
                Sub(f)
                    UiScript.Click(f, "btNew")
                    f.Close()
                End Sub) _
              .OnForm(Of Syvoza.slCommun.frmMessageCreate)(
                Sub(f)
                    UiScript.Type(f, "tbTitle", "Inventaire")
                    UiScript.Type(f, "tbMessage", "Compter le rayon jeans")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgPostes")
                    For r As Integer = 1 To fg.Rows.Count - 1
                        If CInt(fg(r, "id")) = till Then fg(r, "sel") = True
                    Next
                    UiScript.Click(f, "btSend")
                End Sub) _
              .OnMessage(DialogResult.No)
            Using frm As New frmMessage
                frm.ShowDialog()
            End Using
        End Using

        ' The other workstation's inbox lists it, from the back office.
        TestDb.UsePoste(till)
        Dim titles As New List(Of String)
        Using ui As New UiScript
            ui.OnForm(Of frmMessage)(
                Sub(f)
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        titles.Add(CStr(fg(r, 8)))
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmMessage
                frm.ShowDialog()
            End Using
        End Using
        Assert.Contains("Inventaire", titles)
        Assert.Equal(TestDb.PosteDetail, CInt(TestDb.Sql("SELECT idPosteSend FROM Message WHERE idPosteDest = " & till)))
    End Sub

    ' ---- an article found by its barcode (the till's Stocks menu)

    ''' <summary>
    ''' A model with a size grid (M, L) and one article per size, in shop A, with the barcodes
    ''' given; returns the articles' ids.
    ''' </summary>
    Private Shared Function AddSizedModel(name As String, ParamArray eans() As String) As List(Of Long)
        Dim idGri As Integer = CInt(TestDb.Sql("INSERT INTO Grille (nom) VALUES ('" & name & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idCat As Integer = CInt(TestDb.Sql("INSERT INTO Categorie (nom) VALUES ('CAT " & name & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idSCat As Integer = CInt(TestDb.Sql("INSERT INTO SousCategorie (nom, idCat) VALUES ('SCAT " & name & "', " & idCat & "); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idCoul As Integer = CInt(TestDb.Sql("INSERT INTO couleur (nom) VALUES ('NOIR'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idGam As Integer = CInt(TestDb.Sql("INSERT INTO Gamme (nom) VALUES ('" & name & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        TestDb.Sql(String.Format("INSERT INTO gam_coul (idGam, idCoul) VALUES ({0}, {1}); INSERT INTO Cat_Gam (idCat, idGam) VALUES ({2}, {0})", idGam, idCoul, idCat))
        Dim idMod As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Model (nom, idSCat, idFourn, idGri1, visible) VALUES ('{0}', {1}, {2}, {3}, 1); SELECT CAST(SCOPE_IDENTITY() AS int)", name, idSCat, TestDb.AddFournMag("FOURN " & name, 1), idGri)))
        Dim ids As New List(Of Long)
        For Each ean In eans
            Dim idTail As Integer = CInt(TestDb.Sql("INSERT INTO Taille (nom) VALUES ('" & If(ids.Count = 0, "M", "L") & "'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
            TestDb.Sql(String.Format("INSERT INTO Gri_Tail (idGri, idTail, rang) VALUES ({0}, {1}, {2})", idGri, idTail, ids.Count + 1))
            Dim idArt As Long = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod, idCoul, idTail, codeB_EAN, visible) VALUES ({0}, {1}, {2}, '{3}', 1); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod, idCoul, idTail, ean)))
            TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente) VALUES ({0}, {1}, {2}, 10, 25)", idArt, TestDb.ShopA, 7 - 4 * ids.Count))
            ids.Add(idArt)
        Next
        Return ids
    End Function

    <Fact>
    Public Sub ABarcodeTypedInTheSearchIntervalFindsItsArticle()
        Dim ids = AddSizedModel("GILET", "3001000000123", "3001000000130")
        Dim found As New List(Of Long)
        Using ui As New UiScript
            ui.OnForm(Of frmArticleRecherche)(
                Sub(f)
                    UiScript.Ctl(Of ComboBox)(f, "cbCumul").SelectedValue = 2 ' per article
                    UiScript.Ctl(Of CheckBox)(f, "chkIntervalle").Checked = True
                    ' The first bound typed as the EAN the till scans, the last left as it opens.
                    UiScript.Type(f, "tbFirstCB", "3001000000130")
                    UiScript.Click(f, "btSearch")
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        If Not fg.Rows(r).IsNode AndAlso CStr(fg(r, 7)) = "GILET" Then found.Add(CLng(fg(r, 1)))
                    Next
                    f.Close()
                End Sub)
            Using frm As New frmArticleRecherche
                frm.ShowDialog()
            End Using
        End Using
        Assert.Equal({ids(1)}, found)
    End Sub

    ''' <summary>The part of a control that its window shows, in screen coordinates.</summary>
    Private Shared Function ShownPart(c As Control) As Drawing.Rectangle
        Dim r As Drawing.Rectangle = c.RectangleToScreen(c.ClientRectangle)
        Dim p As Control = c.Parent
        While p IsNot Nothing
            r.Intersect(p.RectangleToScreen(p.ClientRectangle))
            p = p.Parent
        End While
        Return r
    End Function

    <Fact>
    Public Sub TheStockConsultationShowsTheArticlesStockGridWholeInItsWindow()
        Dim ids = AddSizedModel("CABAN", "3001000000147", "3001000000154")
        Dim shown, needed As Drawing.Size
        Dim cells As New List(Of String)
        Using ui As New UiScript
            ui.OnForm(Of frmStockConsult)(
                Sub(f)
                    Dim fg As C1FlexGrid = UiScript.Ctl(Of C1FlexGrid)(f, "fgDetail")
                    shown = ShownPart(fg).Size
                    needed = New Drawing.Size(Enumerable.Range(0, fg.Cols.Count).Sum(Function(c) fg.Cols(c).WidthDisplay),
                                              Enumerable.Range(0, fg.Rows.Count).Sum(Function(r) fg.Rows(r).HeightDisplay))
                    For c As Integer = 0 To fg.Cols.Count - 1
                        cells.Add(CStr(fg(2, c)))
                    Next
                    f.Close()
                End Sub)
            ' Stocks, Consultation article: the article of the code typed.
            Syvoza.slStock.Utils.DisplayStockArt(ids(0))
            Assert.True(ui.Done)
        End Using
        ' Shop A's row: its total, then M and L.
        Assert.Equal({"MAGASIN A", "10", "7", "3"}, cells)
        Assert.True(shown.Width >= needed.Width AndAlso shown.Height >= needed.Height, String.Format("grid shown {0}, needs {1}", shown, needed))
    End Sub

End Class
