Imports C1.Win.C1FlexGrid
Imports Syvoza.slReport
Imports Syvoza.slCommun

''' <summary>
''' The distribution reports of the back office, each opened as its ribbon command opens it
''' (frmDetail.Ribbon.vb cmd_StatVRepartition, Detail.MDI.vb cmd_StockRepart / cmd_StockComRepart /
''' cmd_StockComClientRepartProduit) and run as a user would, over rows inserted in a fresh
''' database.
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' The back office is started before each test, and every row inserted below goes to the
    ''' database it uses.
    ''' </summary>
    Public Sub New()
        TestDb.StartBackOffice()
    End Sub

    Private Shared Function Id(statement As String) As Integer
        ' The insert and the SCOPE_IDENTITY select run in one batch. The insert returns no result
        ' set, so ExecuteScalar gets the new id from the select.
        Return CInt(TestDb.Sql(statement & "; SELECT CAST(SCOPE_IDENTITY() AS int)"))
    End Function

    ''' <summary>A category (VAT 20 %) with one model of a new supplier and one article; returns {idCat, idMod, idArt, idFourn}.</summary>
    Private Shared Function AddModel(name As String, pa As Decimal, pv As Decimal) As Integer()
        ' Each model gets its own supplier of type 1, named FOURN plus the model name. Reports by
        ' supplier label their rows with that name.
        Dim fourn As Integer = TestDb.AddFournMag("FOURN " & name, 1)
        Dim idCat As Integer = Id("INSERT INTO Categorie (nom, IdTva) VALUES ('CAT " & name & "', 1)")
        Dim idSCat As Integer = Id("INSERT INTO SousCategorie (nom, idCat) VALUES ('SCAT " & name & "', " & idCat & ")")
        ' Whole-number prices such as 10D format as 10, so no decimal separator reaches the SQL.
        Dim idMod As Integer = Id(String.Format("INSERT INTO Model (nom, idSCat, idFourn, visible, PA, PV) VALUES ('{0}', {1}, {2}, 1, {3}, {4})", name, idSCat, fourn, pa, pv))
        ' Colour and size 0. The model's purchase price becomes the article's last purchase price.
        Dim idArt As Integer = Id(String.Format("INSERT INTO Article (idMod, idCoul, idTail, visible, dernierPA) VALUES ({0}, 0, 0, 1, {1})", idMod, pa))
        Return {idCat, idMod, idArt, fourn}
    End Function

    Private Shared Sub AddSale(idMag As Integer, m As Integer(), day As String, qty As Integer, unitPrice As Integer)
        ' m is AddModel's array, where index 1 is the model and index 2 the article. day is
        ' yyyyMMdd HH:mm text, which SQL Server reads the same in any language.
        TestDb.Sql(String.Format("INSERT INTO StatVente (idMag, idMod, idArt, [date], quantite, prixVente) VALUES ({0}, {1}, {2}, '{3}', {4}, {5})", idMag, m(1), m(2), day, qty, unitPrice))
    End Sub

    ''' <summary>The data rows of the result grid: label -> {quantity, amount}, and the total row.</summary>
    Private Shared Function Rows(fg As C1FlexGrid, qtyCol As Integer, amountCol As Integer) As Dictionary(Of String, Double())
        ' Skips rows with an empty label. Node rows are stored under TOTAL, so if there are
        ' several, the last one wins.
        Dim d As New Dictionary(Of String, Double())
        For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            If fg(r, 1) Is Nothing Then Continue For
            Dim key As String = If(fg.Rows(r).IsNode, "TOTAL", CStr(fg(r, 1)))
            ' A label that appears again later overwrites the earlier entry.
            d(key) = {CDbl(fg(r, qtyCol)), CDbl(fg(r, amountCol))}
        Next
        Return d
    End Function

    <Fact>
    Public Sub SalesByStoreForOneCategoryShowTheFiguresOfThePeriodAndPrintToPdf()
        ' Only the PULL category in March 2026 counts. The VESTE sale is in another category, and
        ' the five February PULL sales fall before the period.
        Dim pull = AddModel("PULL", 10D, 30D)
        Dim veste = AddModel("VESTE", 40D, 100D)
        AddSale(TestDb.ShopA, pull, "20260302 10:00", 2, 30)
        AddSale(TestDb.ShopB, pull, "20260310 16:00", 1, 24)
        AddSale(TestDb.ShopA, veste, "20260305 11:00", 1, 100) ' another category
        AddSale(TestDb.ShopB, pull, "20260220 11:00", 5, 30)   ' before the period
        ' No printer here: the workstation's option sends prints to the preview, which enables Print.
        Syvoza.slBase.defs.MyPoste.DispPrintPrev = True
        ' A unique PDF path per run. The file is checked and then deleted at the end.
        Dim pdf As String = Path.Combine(Path.GetTempPath(), "report-" & Guid.NewGuid.ToString("N") & ".pdf")

        Dim found As Dictionary(Of String, Double()) = Nothing
        Dim shares As New List(Of Double)
        Using ui As New UiScript
            ' OnForm is registered before ShowDialog below. The handler works on the shown form
            ' and closes it, and results leave through the captured found and shares.
            ui.OnForm(Of frmRepartStat)(
                Sub(f)
                    ' The category combo takes PULL's category id, the first element of AddModel's
                    ' array.
                    UiScript.Ctl(Of ComboBox)(f, "cbEtat").SelectedValue = 11 ' Magasin/Catégorie
                    UiScript.Ctl(Of ComboBox)(f, "cbCategorie").SelectedValue = pull(0)
                    UiScript.Ctl(Of ucDateRange)(f, "ucDRPeriode").InitValues(#3/1/2026#, #3/31/2026#)
                    UiScript.Click(f, "btSearch")
                    Dim fg = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    ' Column 2 holds the quantity and column 4 the amount in this report.
                    found = Rows(fg, 2, 4)
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        ' Column 5 of each store row is its share of the amount, checked below
                        ' against 60 of 84.
                        If Not fg.Rows(r).IsNode AndAlso fg(r, 1) IsNot Nothing Then shares.Add(CDbl(fg(r, 5)))
                    Next
                    ' PDF mode with an output file makes btPrint write the report to that path.
                    f.PrintMode = Syvoza.slBaseGrid.defs.AutoPrintMode.Pdf
                    f.OutputFile = pdf
                    UiScript.Click(f, "btPrint")
                    f.Close()
                End Sub)
            Using frm As New frmRepartStat
                frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
            End Using
        End Using

        ' Shop A is 2 × 30 = 60 and shop B is 1 × 24 = 24. Neither includes the February or VESTE
        ' sales.
        Assert.Equal({2.0, 60.0}, found("MAGASIN A"))
        Assert.Equal({1.0, 24.0}, found("MAGASIN B"))
        ' Exactly two store rows, leaving out the total row when there is one.
        Assert.Equal(2, found.Count - If(found.ContainsKey("TOTAL"), 1, 0))
        ' Shop A's share is 60 / 84, about 0.714286, compared to six decimals.
        Assert.Equal(60.0 / 84.0, shares.Max(), 6)
        ' Decoding the bytes as ASCII is enough to check the %PDF header at the start of the file.
        Dim text As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf))
        Assert.StartsWith("%PDF", text)
        File.Delete(pdf)
    End Sub

    Private Shared Sub AddStock(idMag As Integer, m As Integer(), qty As Integer, pam As Integer, pv As Integer)
        ' pam and pv fill the stock row's average purchase price and sale price.
        TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy, prixVente) VALUES ({0}, {1}, {2}, {3}, {4})", m(2), idMag, qty, pam, pv))
    End Sub

    ''' <summary>An order of idFourn (a supplier, or a customer for a customer order) with one line.</summary>
    Private Shared Sub AddOrder(idMag As Integer, idFourn As Integer, day As String, m As Integer(), qty As Integer, delivered As Integer, pa As Integer, pv As Integer)
        ' Each call makes its own order dated day, then one line with qty ordered and delivered
        ' already received.
        Dim idCom As Integer = Id(String.Format("INSERT INTO Commande (idMag, idFourn, dateCom) VALUES ({0}, {1}, '{2}')", idMag, idFourn, day))
        TestDb.Sql(String.Format("INSERT INTO LigneCommande (idCom, idArt, quantite, qttLivree, prixAchat, prixVente) VALUES ({0}, {1}, {2}, {3}, {4}, {5})", idCom, m(2), qty, delivered, pa, pv))
    End Sub

    ''' <summary>Opens a distribution form with show, runs act on it once shown, and closes it.</summary>
    Private Shared Sub RunForm(Of T As Form)(show As Action, act As Action(Of T), Optional ui As UiScript = Nothing)
        ' A UiScript passed in belongs to the caller, so only one created here is disposed.
        Dim own As Boolean = ui Is Nothing
        If own Then ui = New UiScript
        ' The action runs on the form once it is shown, and closing the form lets ShowDialog
        ' inside show return.
        ui.OnForm(Of T)(Sub(f)
                            act(f)
                            f.Close()
                        End Sub)
        Try
            ' The Finally disposes an owned UiScript even when show throws.
            show()
        Finally
            If own Then ui.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' An idCat of -1 leaves the category combo as it is. A fromDate equal to Date's default leaves
    ''' the period unchanged, and toDate is then ignored.
    ''' </summary>
    Private Shared Sub Search(f As Form, etat As Integer, Optional idCat As Integer = -1, Optional fromDate As Date = Nothing, Optional toDate As Date = Nothing)
        UiScript.Ctl(Of ComboBox)(f, "cbEtat").SelectedValue = etat
        If idCat <> -1 Then UiScript.Ctl(Of ComboBox)(f, "cbCategorie").SelectedValue = idCat
        If fromDate <> Nothing Then UiScript.Ctl(Of ucDateRange)(f, "ucDRPeriode").InitValues(fromDate, toDate)
        UiScript.Click(f, "btSearch")
    End Sub

    <Fact>
    Public Sub SalesChartShowsTheAmountOfEachRow()
        ' Only JUPE's category is searched, so the chart shows JUPE's 1 × 50 and has no ROBE
        ' point.
        Dim jupe = AddModel("JUPE", 10D, 50D)
        Dim robe = AddModel("ROBE", 20D, 80D)
        AddSale(TestDb.ShopA, jupe, "20250402 10:00", 1, 50)
        AddSale(TestDb.ShopA, robe, "20250403 10:00", 2, 80)
        Dim points As New Dictionary(Of String, Double)
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStat)(Sub(f)
                                            Search(f, 9, jupe(0), #4/1/2025#, #4/30/2025#) ' Modèle/Catégorie
                                            UiScript.Click(f, "btGraph") ' the chart is read below
                                            f.Close()
                                        End Sub)
            ' btGraph opens frmGraph, which this handler reads and closes before the report form
            ' is closed.
            ui.OnForm(Of frmGraph)(Sub(g)
                                       Dim chart = UiScript.Ctl(Of C1.Win.C1Chart.C1Chart)(g, "theChart")
                                       ' Points of every group and series are gathered by their X
                                       ' label. A label seen twice keeps its last Y.
                                       For Each grp As C1.Win.C1Chart.ChartGroup In chart.ChartGroups
                                           For Each sr As C1.Win.C1Chart.ChartDataSeries In grp.ChartData.SeriesList
                                               For i As Integer = 0 To sr.Y.Length - 1
                                                   points(CStr(sr.X(i))) = CDbl(sr.Y(i))
                                               Next
                                           Next
                                       Next
                                       g.Close()
                                   End Sub)
            Using frm As New frmRepartStat
                frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
            End Using
        End Using
        Assert.Equal(50.0, points("JUPE"))
        Assert.False(points.ContainsKey("ROBE")) ' another category
    End Sub

    <Fact>
    Public Sub ComparingWithAnotherPeriodFillsTheComparisonColumnsOfTheSameRows()
        ' SHORT sells 3 in shop A and 1 in shop B in June 2024. In June 2023 it sells 1 at 20, in
        ' shop A only.
        Dim short1 = AddModel("SHORT", 5D, 20D)
        AddSale(TestDb.ShopA, short1, "20240610 10:00", 3, 20)
        AddSale(TestDb.ShopB, short1, "20240611 10:00", 1, 20)
        AddSale(TestDb.ShopA, short1, "20230612 10:00", 1, 20)
        Dim found As Dictionary(Of String, Double()) = Nothing
        RunForm(Of frmRepartStat)(Sub()
                                      Using frm As New frmRepartStat
                                          frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
                                      End Using
                                  End Sub,
                                  Sub(f)
                                      Search(f, 11, short1(0), #6/1/2024#, #6/30/2024#)
                                      UiScript.Ctl(Of ucDateRange)(f, "ucDRCompare").InitValues(#6/1/2023#, #6/30/2023#)
                                      ' btComparePeriod adds the compared period's figures on the
                                      ' same store rows: its quantity in column 8 and its amount
                                      ' in column 9.
                                      UiScript.Click(f, "btComparePeriod")
                                      Dim fg = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                                      found = New Dictionary(Of String, Double())
                                      For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                                          If Not fg.Rows(r).IsNode AndAlso fg(r, 1) IsNot Nothing Then
                                              found(CStr(fg(r, 1))) = {CDbl(fg(r, 2)), CDbl(fg(r, 8)), CDbl(fg(r, 9))}
                                          End If
                                      Next
                                  End Sub)
        ' {quantity, compared period's quantity, compared period's amount}
        Assert.Equal(3.0, found("MAGASIN A")(0))
        Assert.Equal(1.0, found("MAGASIN A")(1))
        Assert.Equal(20.0, found("MAGASIN A")(2))
        Assert.Equal(0.0, found("MAGASIN B")(1)) ' nothing sold there the year before
    End Sub

    <Fact>
    Public Sub OneSalespersonOfTheStoreCanBeChosenAndOnlyHisSalesAreCounted()
        Dim ceinture = AddModel("CEINTURE", 5D, 15D)
        ' Three active salespeople of shop A. Each of the three sales below is then given to one
        ' of them.
        Dim martin As Integer = Id("INSERT INTO Vendeur (nom, prenom, idMag, actif) VALUES ('MARTIN', 'Paul', " & TestDb.ShopA & ", 1)")
        Dim durand As Integer = Id("INSERT INTO Vendeur (nom, prenom, idMag, actif) VALUES ('DURAND', 'Anne', " & TestDb.ShopA & ", 1)")
        Dim absent As Integer = Id("INSERT INTO Vendeur (nom, prenom, idMag, actif) VALUES ('ABSENT', 'Luc', " & TestDb.ShopA & ", 1)")
        AddSale(TestDb.ShopA, ceinture, "20211004 10:00", 2, 15)
        AddSale(TestDb.ShopA, ceinture, "20211005 10:00", 3, 15)
        ' ABSENT's only sale is in September, outside the October period.
        AddSale(TestDb.ShopA, ceinture, "20210910 10:00", 1, 15)
        TestDb.Sql("UPDATE StatVente SET idVendeur = " & martin & " WHERE [date] = '20211004 10:00'")
        TestDb.Sql("UPDATE StatVente SET idVendeur = " & durand & " WHERE [date] = '20211005 10:00'")
        TestDb.Sql("UPDATE StatVente SET idVendeur = " & absent & " WHERE [date] = '20210910 10:00'")
        ' Only shop A is selected, so the salesperson list comes from that shop.
        Syvoza.slCommun.defs.gMagSelector.MonoSelection = TestDb.ShopA
        Dim offered As List(Of String) = Nothing
        Dim found As Dictionary(Of String, Double()) = Nothing
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStat)(Sub(f)
                                            UiScript.Ctl(Of ComboBox)(f, "cbEtat").SelectedValue = 9 ' Modèle/Catégorie
                                            UiScript.Ctl(Of ComboBox)(f, "cbCategorie").SelectedValue = ceinture(0)
                                            UiScript.Ctl(Of ucDateRange)(f, "ucDRPeriode").InitValues(#10/1/2021#, #10/31/2021#)
                                            ' btVendeur opens frmList, and its handler picks
                                            ' MARTIN Paul before the search runs.
                                            UiScript.Click(f, "btVendeur") ' the list of the salespeople is answered below
                                            UiScript.Click(f, "btSearch")
                                            found = Rows(UiScript.Ctl(Of C1FlexGrid)(f, "fgResult"), 2, 4)
                                            f.Close()
                                        End Sub)
            ui.OnForm(Of Syvoza.slTools.frmList)(Sub(l)
                                                     Dim lst = UiScript.Ctl(Of ListBox)(l, "lstItems")
                                                     ' The items are read as displayed. The test expects
                                                     ' TOUS, then DURAND and MARTIN, without ABSENT.
                                                     offered = lst.Items.Cast(Of Object).Select(Function(o) lst.GetItemText(o)).ToList()
                                                     lst.SelectedIndex = offered.IndexOf("MARTIN Paul")
                                                     UiScript.Click(l, "btOK")
                                                 End Sub)
            Using frm As New frmRepartStat
                frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
            End Using
        End Using
        Assert.Equal({"TOUS", "DURAND Anne", "MARTIN Paul"}, offered.ToArray())
        ' Only MARTIN's sale counts, 2 × 15 = 30. DURAND's 3 sales are left out.
        Assert.Equal({2.0, 30.0}, found("CEINTURE"))
    End Sub

    <Fact>
    Public Sub ChoosingACriterionKeepsOnlyTheModelsThatHaveIt()
        Dim hiver = AddModel("BONNET", 4D, 12D)
        Dim idCat As Integer = hiver(0)
        ' CASQUETTE copies BONNET's sub-category and supplier, so the two models share a category
        ' and only their criterion tells them apart.
        Dim ete As Integer = Id("INSERT INTO Model (nom, idSCat, idFourn, visible, PA, PV) SELECT 'CASQUETTE', idSCat, idFourn, 1, 4, 12 FROM Model WHERE id = " & hiver(1))
        Dim eteArt As Integer = Id("INSERT INTO Article (idMod, idCoul, idTail, visible) VALUES (" & ete & ", 0, 0, 1)")
        Dim critHiver As Integer = Id("INSERT INTO Critere (nom) VALUES ('CRIT HIVER')")
        Dim critEte As Integer = Id("INSERT INTO Critere (nom) VALUES ('CRIT ETE')")
        TestDb.Sql(String.Format("INSERT INTO Mod_Crit (idMod, idCrit) VALUES ({0}, {1}); INSERT INTO Mod_Crit (idMod, idCrit) VALUES ({2}, {3})", hiver(1), critHiver, ete, critEte))
        AddSale(TestDb.ShopA, hiver, "20191105 10:00", 2, 12)
        ' The array is built by hand in AddModel's layout: category, model, then article.
        AddSale(TestDb.ShopA, {idCat, ete, eteArt}, "20191106 10:00", 5, 12)
        Dim found As Dictionary(Of String, Double()) = Nothing
        Dim title As String = Nothing
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStat)(Sub(f)
                                            ' btChangeCrit opens frmMultiCritList, whose handler
                                            ' ticks CRIT HIVER. lblCrit then shows the chosen
                                            ' criterion.
                                            UiScript.Click(f, "btChangeCrit") ' the criteria are chosen below
                                            title = UiScript.Ctl(Of Label)(f, "lblCrit").Text
                                            Search(f, 9, idCat, #11/1/2019#, #11/30/2019#) ' Modèle/Catégorie
                                            found = Rows(UiScript.Ctl(Of C1FlexGrid)(f, "fgResult"), 2, 4)
                                            f.Close()
                                        End Sub)
            ui.OnForm(Of frmMultiCritList)(Sub(l)
                                               Dim lst = UiScript.Ctl(Of CheckedListBox)(l, "lstItems")
                                               For i As Integer = 0 To lst.Items.Count - 1
                                                   If lst.GetItemText(lst.Items(i)) = "CRIT HIVER" Then lst.SetItemChecked(i, True)
                                               Next
                                               UiScript.Click(l, "btOK")
                                           End Sub)
            Using frm As New frmRepartStat
                frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
            End Using
        End Using
        Assert.Equal("CRIT HIVER", title)
        ' Only BONNET has CRIT HIVER, so 2 × 12 = 24. CASQUETTE's 5 sales are dropped.
        Assert.Equal({2.0, 24.0}, found("BONNET"))
        Assert.False(found.ContainsKey("CASQUETTE"))
    End Sub

    <Fact>
    Public Sub HourBandsGroupTheHoursOfTheDay()
        Dim gant = AddModel("GANT", 5D, 10D)
        ' The sales are 1 at 09:15, 2 at 11:30, 1 at 11:45 and 4 at 17:00, over two days.
        AddSale(TestDb.ShopA, gant, "20220105 09:15", 1, 10)
        AddSale(TestDb.ShopA, gant, "20220105 11:30", 2, 10)
        AddSale(TestDb.ShopA, gant, "20220106 11:45", 1, 10)
        AddSale(TestDb.ShopA, gant, "20220106 17:00", 4, 10)
        Dim found As Dictionary(Of String, Double()) = Nothing
        RunForm(Of frmRepartStat)(Sub()
                                      Using frm As New frmRepartStat
                                          frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
                                      End Using
                                  End Sub,
                                  Sub(f)
                                      UiScript.Ctl(Of ComboBox)(f, "cbEtat").SelectedValue = 13 ' Heure
                                      ' The band checkbox is ticked before the search. Search sets
                                      ' state 13 again and leaves the category as it is.
                                      UiScript.Ctl(Of CheckBox)(f, "chkUseBornes").Checked = True
                                      Search(f, 13, , #1/5/2022#, #1/6/2022#)
                                      found = Rows(UiScript.Ctl(Of C1FlexGrid)(f, "fgResult"), 2, 4)
                                  End Sub)
        ' Default bands 0-10, 10-12, 12-14, 14-16, 16-18, 18-24.
        Assert.Equal({1.0, 10.0}, found("0 <= H < 10"))
        ' 11:30 and 11:45 add up to 2 + 1 = 3 units worth 30. 17:00 gives 4 worth 40. The empty
        ' 12-14 band gets no row at all.
        Assert.Equal({3.0, 30.0}, found("10 <= H < 12"))
        Assert.Equal({4.0, 40.0}, found("16 <= H < 18"))
        Assert.False(found.ContainsKey("12 <= H < 14"))
    End Sub

    <Fact>
    Public Sub SavedPriceBandsStillCountADearSaleInTheLastBand()
        ' A sale price of 200000 sits far above ordinary prices, to reach the top band.
        Dim piano = AddModel("PIANO", 100000D, 200000D)
        AddSale(TestDb.ShopA, piano, "20190612 10:00", 1, 200000)
        Dim found As Dictionary(Of String, Double()) = Nothing
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStat)(Sub(f)
                                            UiScript.Ctl(Of ComboBox)(f, "cbEtat").SelectedValue = 4 ' Prix de vente
                                            ' btBornes opens frmRepartBornes, and the chained
                                            ' handler validates the saved bands unchanged. OnForm
                                            ' returns the UiScript, so the handlers chain.
                                            UiScript.Click(f, "btBornes") ' the bands as they stand, validated
                                            Search(f, 4, , #6/12/2019#, #6/12/2019#)
                                            found = Rows(UiScript.Ctl(Of C1FlexGrid)(f, "fgResult"), 2, 4)
                                            f.Close()
                                        End Sub) _
              .OnForm(Of frmRepartBornes)(Sub(b) UiScript.Click(b, "btValid"))
            Using frm As New frmRepartStat
                frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
            End Using
        End Using
        ' The top band runs from 50 to 10000000, so the sale of 200000 counts there.
        Assert.Equal({1.0, 200000.0}, found("50 <= P < 10000000"))
    End Sub

    <Fact>
    Public Sub StoreBreakdownWithoutACategoryIsRefused()
        Dim messages As List(Of String) = Nothing
        Dim noResult As Boolean
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStat)(Sub(f)
                                            ' State 11 needs a real category, so category 0 is
                                            ' refused. btPrint stays disabled because no result
                                            ' was produced.
                                            Search(f, 11, 0, #1/1/2021#, #1/31/2021#)
                                            noResult = UiScript.Ctl(Of Button)(f, "btPrint").Enabled = False
                                            f.Close()
                                        End Sub)
            ' Message boxes are answered OK and their texts gathered in Messages, which must
            ' mention catégorie.
            ui.OnMessage(DialogResult.OK)
            messages = ui.Messages
            Using frm As New frmRepartStat
                frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
            End Using
        End Using
        Assert.Contains("catégorie", String.Join(" ", messages))
        Assert.True(noResult)
    End Sub

    <Fact>
    Public Sub PurchaseDistributionByCategoryCountsThePurchasesOfThePeriod()
        Dim botte = AddModel("BOTTE", 30D, 90D)
        ' Two purchases at 30, of 10 and of 5. Only the March one is in the period.
        TestDb.Sql(String.Format("INSERT INTO StatAchat (idMag, idMod, idArt, [date], quantite, prixAchat) VALUES ({0}, {1}, {2}, '20200315', 10, 30)", TestDb.ShopA, botte(1), botte(2)))
        TestDb.Sql(String.Format("INSERT INTO StatAchat (idMag, idMod, idArt, [date], quantite, prixAchat) VALUES ({0}, {1}, {2}, '20200410', 5, 30)", TestDb.ShopA, botte(1), botte(2)))
        ' The purchase report is opened with STAT_ACHAT below.
        AddSale(TestDb.ShopA, botte, "20200320 10:00", 2, 90) ' a sale, not a purchase
        Dim found As Dictionary(Of String, Double()) = Nothing
        RunForm(Of frmRepartStat)(Sub()
                                      Using frm As New frmRepartStat
                                          frm.ShowDialog(defs.TypeStatEnum.STAT_ACHAT)
                                      End Using
                                  End Sub,
                                  Sub(f)
                                      ' The supplier combo takes BOTTE's supplier, the fourth
                                      ' element of AddModel's array.
                                      UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = botte(3)
                                      Search(f, 2, , #3/1/2020#, #3/31/2020#) ' Catégorie, for the supplier
                                      found = Rows(UiScript.Ctl(Of C1FlexGrid)(f, "fgResult"), 2, 4)
                                  End Sub)
        ' 10 × 30 = 300. The April purchase and the March sale are left out.
        Assert.Equal({10.0, 300.0}, found("CAT BOTTE"))
    End Sub

    <Fact>
    Public Sub StockDistributionBySupplierForOneCategory()
        Dim pant = AddModel("PANTALON", 10D, 30D)
        ' 5 units in shop A and 3 in shop B at average purchase price 10 give 8 units worth 80,
        ' valued at purchase price rather than the 30 sale price.
        AddStock(TestDb.ShopA, pant, 5, 10, 30)
        AddStock(TestDb.ShopB, pant, 3, 10, 30)
        Dim found As Dictionary(Of String, Double()) = Nothing
        Dim shares As New List(Of Double)
        RunForm(Of frmRepartStock)(Sub()
                                       Using frm As New frmRepartStock
                                           ' This test opens frmRepartStock with False, while the
                                           ' on-order test below opens it with True.
                                           frm.ShowDialog(False)
                                       End Using
                                   End Sub,
                                   Sub(f)
                                       Search(f, 0, pant(0)) ' Fournisseurs, one category
                                       Dim fg = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                                       found = Rows(fg, 2, 4)
                                       For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                                           If Not fg.Rows(r).IsNode AndAlso fg(r, 1) IsNot Nothing Then shares.Add(CDbl(fg(r, 3)))
                                       Next
                                   End Sub)
        Assert.Equal({8.0, 80.0}, found("FOURN PANTALON"))
        ' A single supplier row takes the whole share, 1, in column 3.
        Assert.Equal({1.0}, shares.ToArray())
    End Sub

    <Fact>
    Public Sub OnOrderDistributionShowsWhatIsStillToReceive()
        Dim chem = AddModel("CHEMISE", 10D, 25D)
        ' 10 ordered at 10 with 4 delivered gives 100 ordered, 40 received, 60 still to receive,
        ' and 6 units left. The May order falls before September.
        AddOrder(TestDb.ShopA, chem(3), "20250910", chem, 10, 4, 10, 25)
        AddOrder(TestDb.ShopA, chem(3), "20250501", chem, 7, 0, 10, 25) ' ordered before the period
        Dim row As Double() = Nothing
        RunForm(Of frmRepartStock)(Sub()
                                       Using frm As New frmRepartStock
                                           frm.ShowDialog(True)
                                       End Using
                                   End Sub,
                                   Sub(f)
                                       UiScript.Ctl(Of RadioButton)(f, "rbtARecevoir").Checked = True
                                       Search(f, 16, chem(0), #9/1/2025#, #9/30/2025#) ' Fournisseurs
                                       Dim fg = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                                       For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                                           ' Takes columns 6 through 11 of the supplier's row.
                                           If CStr(fg(r, 1)) = "FOURN CHEMISE" Then row = Enumerable.Range(6, 6).Select(Function(c) CDbl(fg(r, c))).ToArray()
                                       Next
                                   End Sub)
        ' ordered / to receive / received amounts, then quantities
        Assert.Equal({100.0, 60.0, 40.0, 10.0, 6.0, 4.0}, row)
    End Sub

    <Fact>
    Public Sub CustomerOrderDistributionByCategory()
        Dim sac = AddModel("SAC", 15D, 40D)
        ' A FournMag of type 3 serves as the customer. The supplier order of 9 on the same day
        ' must not count.
        Dim client As Integer = TestDb.AddFournMag("CLIENT SAC", 3)
        AddOrder(TestDb.ShopA, client, "20250303", sac, 4, 1, 15, 40)
        AddOrder(TestDb.ShopA, sac(3), "20250303", sac, 9, 0, 15, 40) ' a supplier order
        ' All customers are selected, so the customer's order is included.
        Syvoza.slCommun.defs.gClientSelector = New cClientSel()
        Syvoza.slCommun.defs.gClientSelector.SelectAllElem()
        Dim found As Dictionary(Of String, Double()) = Nothing
        RunForm(Of frmRepartComGC)(Sub()
                                       Using frm As New frmRepartComGC
                                           frm.ShowDialog()
                                       End Using
                                   End Sub,
                                   Sub(f)
                                       UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = sac(3)
                                       Search(f, 17, , #3/1/2025#, #3/31/2025#) ' Catégorie
                                       ' In this form, column 9 holds the quantity and column 6
                                       ' the amount.
                                       found = Rows(UiScript.Ctl(Of C1FlexGrid)(f, "fgResult"), 9, 6)
                                   End Sub)
        ' The customer order is 4 at 15 = 60. The supplier order of 9 is left out.
        Assert.Equal({4.0, 60.0}, found("CAT SAC"))
    End Sub

End Class
