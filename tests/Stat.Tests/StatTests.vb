Imports C1.Win.C1FlexGrid
Imports Syvoza.Detail.dtStat
Imports Syvoza.slCommun

''' <summary>
''' The statistics and fiscal-closing screens of the back office, each opened as its ribbon command
''' opens it (001 frmDetail.Ribbon.vb) and run as a user would, over sales inserted in a fresh
''' database.
''' </summary>
Public Class StatTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this runs before every test and
    ''' the helpers below can rely on TestDb.StartBackOffice having run.
    ''' </summary>
    Public Sub New()
        TestDb.StartBackOffice()
    End Sub

    ''' <summary>
    ''' Appends SCOPE_IDENTITY to the same batch, so the call returns the identity the INSERT just
    ''' generated. It is only meaningful for an INSERT into a table with an identity column, and
    ''' CInt fails if the batch returns nothing.
    ''' </summary>
    Private Shared Function Id(statement As String) As Integer
        Return CInt(TestDb.Sql(statement & "; SELECT CAST(SCOPE_IDENTITY() AS int)"))
    End Function

    ''' <summary>
    ''' Each model gets its own supplier from TestDb.AddFournMag, so a search filtered on that
    ''' supplier sees only this model's sales.
    ''' </summary>
    Private Shared Function AddModel(name As String, pa As Decimal, pv As Decimal) As Integer
        Dim fourn As Integer = TestDb.AddFournMag("FOURN " & name, 1)
        Return Id(String.Format("INSERT INTO Model (nom, idFourn, visible, PA, PV) VALUES ('{0}', {1}, 1, {2}, {3})", name, fourn, pa, pv))
    End Function

    ''' <summary>
    ''' Writes straight into StatVente, the table the sales statistics read. The tests treat
    ''' turnover as qty times unitPrice, for example 2 × 30 = 60.
    ''' </summary>
    Private Shared Sub AddSale(idMag As Integer, idMod As Integer, day As String, qty As Integer, unitPrice As Integer)
        TestDb.Sql(String.Format("INSERT INTO StatVente (idMag, idMod, [date], quantite, prixVente) VALUES ({0}, {1}, '{2}', {3}, {4})", idMag, idMod, day, qty, unitPrice))
    End Sub

    ''' <summary>The data rows of the result grid by the label of column labelCol (total rows left out).</summary>
    Private Shared Function Rows(fg As C1FlexGrid, labelCol As Integer) As Dictionary(Of String, Object())
        Dim d As New Dictionary(Of String, Object())
        For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            ' Node rows are the grid's subtotal and total rows, and rows without a label cannot be
            ' keys, so both are skipped. A repeated label overwrites the earlier row.
            If fg.Rows(r).IsNode OrElse fg(r, labelCol) Is Nothing Then Continue For
            ' Copies every column of the row by position, so tests read each figure by its column
            ' index.
            d(CStr(fg(r, labelCol))) = Enumerable.Range(0, fg.Cols.Count).Select(Function(c) fg(r, c)).ToArray()
        Next
        Return d
    End Function

    ''' <summary>Opens the form as the command does, searches over the period and returns the rows.</summary>
    Private Shared Function Search(Of T As frmStatBase)(show As Func(Of T, DialogResult), debut As Date, fin As Date, labelCol As Integer,
                                                      Optional prepare As Action(Of T) = Nothing, Optional after As Action(Of T) = Nothing) As Dictionary(Of String, Object())
        ' Set inside the script, so it stays Nothing if the form never reaches the search.
        Dim found As Dictionary(Of String, Object()) = Nothing
        Using ui As New UiScript
            ' The script runs when a form of type T is shown. The after action runs before Close,
            ' so it still sees the loaded grid.
            ui.OnForm(Of T)(
                Sub(f)
                    UiScript.Ctl(Of ucDateRange)(f, "ucDateSel").InitValues(debut, fin)
                    ' Runs before btSearch so that the filter choices take part in the search.
                    If prepare IsNot Nothing Then prepare(f)
                    UiScript.Click(f, "btSearch")
                    found = Rows(UiScript.Ctl(Of C1FlexGrid)(f, "fgResult"), labelCol)
                    If after IsNot Nothing Then after(f)
                    ' Closing the form returns control from the modal show call below.
                    f.Close()
                End Sub)
            ' T needs a parameterless constructor for Activator.CreateInstance.
            Dim frm As T = Activator.CreateInstance(Of T)()
            Using frm
                ' show picks the ShowDialog overload the command uses, for example one taking a
                ' statistic type. It blocks until the script closes the form.
                show(frm)
            End Using
            ' UiScript keeps any error raised inside the script, and rethrowing it here makes the
            ' test fail instead of losing the error in the dialog.
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        Return found
    End Function

    <Fact>
    Public Sub SalesStatisticsByStoreShowTheFiguresOfThePeriod()
        Dim idMod As Integer = AddModel("CHEMISE", 10D, 30D)
        ' Shop A: 2 units at 30, giving a turnover of 60 in the period.
        AddSale(TestDb.ShopA, idMod, "2026-03-02 10:00", 2, 30)
        AddSale(TestDb.ShopB, idMod, "2026-03-10 16:00", 1, 24)
        AddSale(TestDb.ShopB, idMod, "2026-02-20 11:00", 5, 30)   ' before the period

        ' As cmd_StatVConsultation: ShowStatRecherche(Ventes), grouped by store, this supplier only.
        Dim idFourn As Integer = CInt(TestDb.Sql("SELECT idFourn FROM Model WHERE id = " & idMod))
        ' Column 0 holds the store name, which becomes the key of each row.
        Dim found = Search(Of frmStatRecherche)(Function(f) f.ShowDialog(defs.TypeStatEnum.Ventes), #3/1/2026#, #3/31/2026#, 0,
                                                Sub(f)
                                                    UiScript.Ctl(Of ComboBox)(f, "cbOption").SelectedValue = 5
                                                    UiScript.Ctl(Of ComboBox)(f, "cbFiltre").SelectedValue = idFourn
                                                End Sub)

        ' The sale outside the period is ignored, so only the two stores that sold in the period
        ' get rows.
        Assert.Equal(2, found.Count)
        ' Skip(1) drops the label. The first two figures are the quantity 2 and the turnover 2 ×
        ' 30 = 60.
        Assert.Equal({2.0, 60.0, 20.0, 60.0, 3.0}, found("MAGASIN A").Skip(1).Select(Function(v) CDbl(v)).ToArray())
        ' Shop B sold one unit at 24 instead of the model's 30, and its turnover is taken from
        ' that actual price.
        Assert.Equal({1.0, 24.0}, found("MAGASIN B").Skip(1).Take(2).Select(Function(v) CDbl(v)).ToArray())

        ' As cmd_StatCompBaseV: the same period of the year before beside it, and the evolution.
        AddSale(TestDb.ShopA, idMod, "2025-03-15 10:00", 1, 40)
        ' Same filter as above. The sale added a year earlier counts only on the comparison side.
        Dim compared = Search(Of frmStatRecherche)(Function(f) f.ShowDialog(defs.TypeStatEnum.ComparaisonCa), #3/1/2026#, #3/31/2026#, 0,
                                                   Sub(f)
                                                       UiScript.Ctl(Of ComboBox)(f, "cbOption").SelectedValue = 5
                                                       UiScript.Ctl(Of ComboBox)(f, "cbFiltre").SelectedValue = idFourn
                                                   End Sub)
        ' Shop A has 2 units and 60 now against 1 unit and 40 a year before, and the evolution 0.5
        ' equals (60 − 40) / 40.
        Assert.Equal({2.0, 60.0, 1.0, 40.0, 0.5}, compared("MAGASIN A").Skip(1).Select(Function(v) CDbl(v)).ToArray())
        ' Shop B sold nothing in the earlier period, so its earlier turnover in column 3 is 0.
        Assert.Equal(0.0, CDbl(compared("MAGASIN B")(3)))
    End Sub

    <Fact>
    Public Sub HitParadeRanksTheFirstModelsByQuantity()
        ' All three models have the same prices, so only the quantities decide the ranking.
        Dim a As Integer = AddModel("HP_A", 5D, 10D)
        Dim b As Integer = AddModel("HP_B", 5D, 10D)
        Dim c As Integer = AddModel("HP_C", 5D, 10D)
        AddSale(TestDb.ShopA, a, "2030-05-02 10:00", 3, 10)
        AddSale(TestDb.ShopB, b, "2030-05-03 10:00", 7, 10)
        ' HP_C has the largest amount but the smallest quantity, so ranking by quantity pushes it
        ' below the limit.
        AddSale(TestDb.ShopA, c, "2030-05-04 10:00", 1, 100)

        ' nudNombre keeps the first 2 models. The label is in column 1 because column 0 holds the
        ' rank.
        Dim found = Search(Of frmHitParade)(Function(f) f.ShowDialog(defs.TypeStatEnum.Ventes), #5/1/2030#, #5/31/2030#, 1,
                                            Sub(f) UiScript.Ctl(Of NumericUpDown)(f, "nudNombre").Value = 2)

        ' Grid order puts HP_B (7 units) above HP_A (3 units), and HP_C (1 unit) is cut off by the
        ' limit of two.
        Assert.Equal({"HP_B", "HP_A"}, found.Keys.ToArray())
        Assert.Equal(1, CInt(found("HP_B")(0)))
        Assert.Equal(2, CInt(found("HP_A")(0)))
        ' Column 3 holds HP_B's quantity, 7.
        Assert.Equal(7.0, CDbl(found("HP_B")(3)))
    End Sub

    <Fact>
    Public Sub TurnoverPerSellerSharesTheTotal()
        ' Sellers are labelled in the grid as name, then first name.
        Dim v1 As Integer = Id("INSERT INTO Vendeur (nom, prenom) VALUES ('DURAND', 'Léa')")
        Dim v2 As Integer = Id("INSERT INTO Vendeur (nom, prenom) VALUES ('MARTIN', 'Paul')")
        ' The first seller has two rows in different shops, 4 + 2 articles and 300 + 100 sold, and
        ' the screen sums them.
        TestDb.Sql(String.Format("INSERT INTO StatVendeur (idMag, idVendeur, [date], nbrArticle, totVente) VALUES ({0}, {1}, '2031-04-02 00:00', 4, 300)", TestDb.ShopA, v1))
        TestDb.Sql(String.Format("INSERT INTO StatVendeur (idMag, idVendeur, [date], nbrArticle, totVente) VALUES ({0}, {1}, '2031-04-03 00:00', 2, 100)", TestDb.ShopB, v1))
        TestDb.Sql(String.Format("INSERT INTO StatVendeur (idMag, idVendeur, [date], nbrArticle, totVente) VALUES ({0}, {1}, '2031-04-03 00:00', 5, 100)", TestDb.ShopA, v2))

        Dim found = Search(Of frmSyntCAVendeur)(Function(f) f.ShowDialog(), #4/1/2031#, #4/30/2031#, 0)

        Dim durand = found("DURAND Léa")
        ' The first seller's totals over both shops are 6 articles and 400.
        Assert.Equal({6.0, 400.0}, {CDbl(durand(1)), CDbl(durand(2))})
        ' Share of the whole: 400 / (400 + 100) = 0.8, compared to six decimals.
        Assert.Equal(0.8, CDbl(durand(3)), 6)
        ' Average per article: 400 / 6, compared to two decimals.
        Assert.Equal(400.0 / 6, CDbl(durand(4)), 2)
        ' The other seller's share is 100 / 500 = 0.2.
        Assert.Equal(0.2, CDbl(found("MARTIN Paul")(3)), 6)
    End Sub

    ''' <summary>Store synthesis (cmd_StatCASyntVente): two tickets of shop A counted, its cancelled one left out.</summary>
    <Fact>
    Public Sub StoreSynthesisLeavesCancelledTicketsOut()
        ' One till session of shop A, which all three tickets belong to.
        Dim caisse As Integer = Id(String.Format("INSERT INTO Caisse (idMag, [date]) VALUES ({0}, '2032-06-01')", TestDb.ShopA))
        ' Amount, ticket option, quantity sold.
        For Each t In {"100, 0, 2", "45, NULL, 1", "45, 2, 1"}
            Dim v = t.Split(","c)
            ' optionTicket values 0 and NULL are counted. The ticket with 2 is the one the grid
            ' must leave out.
            Dim ticket As Integer = Id(String.Format("INSERT INTO Ticket (idCaisse, montant, optionTicket, heure) VALUES ({0}, {1}, {2}, '2032-06-01 10:00')", caisse, v(0), v(1)))
            TestDb.Sql(String.Format("INSERT INTO TicketLigne (idTicket, quantite, pVente) VALUES ({0}, {1}, 1)", ticket, v(2)))
        Next

        Dim found = Search(Of frmCASyntVente)(Function(f) f.ShowDialog(), #6/1/2032#, #6/30/2032#, 0)

        ' 2 tickets, 2 + 1 = 3 articles, 100 + 45 = 145, an average ticket of 145 / 2 = 72.5, and
        ' 3 / 2 = 1.5 articles per ticket.
        Assert.Equal({2.0, 3.0, 145.0, 72.5, 1.5}, found("MAGASIN A").Skip(1).Select(Function(v) CDbl(v)).ToArray())
    End Sub

    <Fact>
    Public Sub ObjectivesEnteredAreComparedWithTurnover()
        ' Inside the period: 150 and 60. The third row falls a year before the period's last month
        ' and supplies the previous-year figure.
        TestDb.Sql(String.Format("INSERT INTO StatMag (idMag, [date], totVente) VALUES ({0}, '2032-02-10 00:00', 150)", TestDb.ShopA))
        TestDb.Sql(String.Format("INSERT INTO StatMag (idMag, [date], totVente) VALUES ({0}, '2032-03-10 00:00', 60)", TestDb.ShopA))
        TestDb.Sql(String.Format("INSERT INTO StatMag (idMag, [date], totVente) VALUES ({0}, '2031-03-12 00:00', 80)", TestDb.ShopA))

        ' Entry: the months of the period for MAGASIN A, the objective of March typed in the grid.
        Dim entered = Search(Of frmSaisieObj)(Function(f) f.ShowDialog(), #1/1/2032#, #3/31/2032#, 0,
                                              Sub(f) UiScript.Ctl(Of ComboBox)(f, "cbFiltre").SelectedValue = TestDb.ShopA,
                                              Sub(f)
                                                  ' Column 3 holds the first day of each month, and
                                                  ' column 1 takes the objective.
                                                  Dim fg = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                                                  For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                                                      If CDate(fg(r, 3)) = #2/1/2032# Then fg(r, 1) = 100D
                                                      If CDate(fg(r, 3)) = #3/1/2032# Then fg(r, 1) = 120D
                                                  Next
                                                  ' The objectives must be saved before the form
                                                  ' closes, or frmCompareObjCA would not find them in
                                                  ' the database.
                                                  f.SaveObjectifs()
                                              End Sub)
        ' Three months in the period give three rows, labelled with "MMMM yyyy" in the current
        ' culture.
        Assert.Equal(3, entered.Count)
        Assert.Equal(80.0, CDbl(entered(#3/1/2032#.ToString("MMMM yyyy"))(2)))   ' turnover of March the year before

        Dim found = Search(Of frmCompareObjCA)(Function(f) f.ShowDialog(), #1/1/2032#, #3/31/2032#, 0)
        ' Objectives 100 + 120 = 220 against turnover 150 + 60 = 210, a gap of 210 − 220 = −10.
        Assert.Equal({220.0, 210.0, -10.0}, found("MAGASIN A").Skip(1).Take(3).Select(Function(x) CDbl(x)).ToArray())
        ' Achievement ratio: 210 / 220.
        Assert.Equal(210.0 / 220.0, CDbl(found("MAGASIN A")(4)), 6)
    End Sub

    <Fact>
    Public Sub FiscalClosingIsMadeOnceAndViewedWithItsFingerprint()
        Dim idCaisse As Integer = Id(String.Format("INSERT INTO Caisse (idMag, [date]) VALUES ({0}, '2020-06-01 09:00')", TestDb.ShopB))
        ' Only this ticket gets a line. The ticket of 30 has none.
        Dim idTicket As Integer = Id(String.Format("INSERT INTO Ticket (idCaisse, idVendeur, montant, heure) VALUES ({0}, 0, 120, '2020-06-01 10:00')", idCaisse))
        TestDb.Sql(String.Format("INSERT INTO TicketLigne (idTicket, idArticle, quantite, pVente, TVA) VALUES ({0}, 0, 1, 120, 20)", idTicket))
        TestDb.Sql(String.Format("INSERT INTO Ticket (idCaisse, idVendeur, montant, heure) VALUES ({0}, 0, 30, '2020-06-02 10:00')", idCaisse))

        ' -1 shows whether the after action ever called Cloturer.
        Dim closed As Integer = -1
        ' Cloturer runs after the search, with the grid loaded. The label is in column 1.
        Dim toClose = Search(Of frmClotureFiscale)(Function(f) f.ShowDialog(), #1/1/2020#, #12/31/2020#, 1, Nothing,
                                                   Sub(f) closed = f.Cloturer())
        ' The figures 1 and 2 match the one session and the two tickets inserted.
        Assert.Equal({1, 2}, {CInt(toClose("MAGASIN B")(2)), CInt(toClose("MAGASIN B")(3))})
        ' Column 5 is false because the period has not been closed yet.
        Assert.False(CBool(toClose("MAGASIN B")(5)))
        Assert.True(closed >= 1)
        ' Closing validates the session's CaisseCloture row.
        Assert.Equal(True, CBool(TestDb.Sql("SELECT isValidated FROM CaisseCloture WHERE idCaisse = " & idCaisse)))

        ' The same period again: already closed, nothing more to close.
        Dim again = Search(Of frmClotureFiscale)(Function(f) f.ShowDialog(), #1/1/2020#, #12/31/2020#, 1, Nothing,
                                                 Sub(f) closed = f.Cloturer())
        ' Reopened, the period shows as closed, and a second Cloturer finds nothing to close.
        Assert.True(CBool(again("MAGASIN B")(5)))
        Assert.Equal(0, closed)

        Dim viewed = Search(Of frmVisualisationFiscale)(Function(f) f.ShowDialog(), #1/1/2020#, #12/31/2020#, 0)
        Dim row = viewed("MAGASIN B")
        ' 2 tickets, and 120 + 30 = 150 in both amount columns.
        Assert.Equal({2.0, 150.0, 150.0}, {CDbl(row(4)), CDbl(row(5)), CDbl(row(6))})
        ' Column 7 holds the stored fingerprint, 64 characters long.
        Assert.Equal(64, CStr(row(7)).Length)
        ' Column 8 is true while the fingerprint matches the stored figures.
        Assert.True(CBool(row(8)))

        ' A figure changed behind the program's back breaks the fingerprint.
        TestDb.Sql(String.Format("UPDATE ClotureFiscale SET montantTTC = 149 WHERE idMag = {0}", TestDb.ShopB))
        ' The screen checks again on each search, so the altered amount no longer matches its
        ' fingerprint.
        viewed = Search(Of frmVisualisationFiscale)(Function(f) f.ShowDialog(), #1/1/2020#, #12/31/2020#, 0)
        Assert.False(CBool(viewed("MAGASIN B")(8)))
    End Sub

    <Fact>
    Public Sub PreviousExerciseNotClosedIsReportedUntilClosed()
        ' cmd_CaisseRech's check: the exercise before the current one (ending on DateCloture).
        ClotureMgr.Init()
        ' FinExercice is read after Init. One year back gives the end of the previous exercise.
        Dim fin As Date = ClotureMgr.FinExercice.AddYears(-1)
        ' debut is the day after the end of the exercise before, so debut through fin spans one
        ' year.
        Dim debut As Date = fin.AddYears(-1).AddDays(1)
        ' A session and a ticket ten days into that exercise leave it with sales that are not
        ' closed.
        Dim idCaisse As Integer = Id(String.Format("INSERT INTO Caisse (idMag, [date]) VALUES ({0}, '{1:yyyy-MM-dd} 09:00')", TestDb.ShopA, debut.AddDays(10)))
        TestDb.Sql(String.Format("INSERT INTO Ticket (idCaisse, idVendeur, montant, heure) VALUES ({0}, 0, 50, '{1:yyyy-MM-dd} 10:00')", idCaisse, debut.AddDays(10)))

        ' The returned text names each store with unclosed sales in that exercise.
        Assert.Contains("MAGASIN A", ClotureMgr.CheckPreviousCloture())
        ' Closing shop A over exactly those bounds clears the report.
        ClotureMgr.Cloture(TestDb.ShopA, debut, fin)
        Assert.Equal("", ClotureMgr.CheckPreviousCloture())
        Assert.False(ClotureMgr.DetectPeriodeChange())
    End Sub

End Class
