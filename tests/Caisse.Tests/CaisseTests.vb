Imports Syvoza.slBase
Imports Syvoza.slCaisse

''' <summary>
''' The till's sale (030 frmVente): articles found by their barcode at the shop's price, payments,
''' the ticket printed through 019's ticket printer, the stock and the register's recap.
''' </summary>
Public Class CaisseTests

    ''' <summary>
    ''' Shared by every test of the class. Each AddArticle raises it by 17, so every article made
    ''' during a run gets its own 13-digit barcode: 2000000000017 for the first, 2000000000034 for
    ''' the second.
    ''' </summary>
    Private Shared nextEan As Long = 2000000000000

    ''' <summary>An article of a new model at this price in the till's shop, 10 in stock; returns its barcode.</summary>
    Private Shared Function AddArticle(model As String, price As Decimal) As String
        ' Each call makes its own category, sub-category, supplier and model, so articles never
        ' share a model. Each batch ends with a SELECT of SCOPE_IDENTITY, so the value returned is
        ' the id of the row just inserted.
        Dim idCat As Integer = CInt(Sql("INSERT INTO Categorie (nom, IdTva) VALUES ('PULLS', 1); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idSCat As Integer = CInt(Sql(String.Format("INSERT INTO SousCategorie (nom, idCat) VALUES ('COL V', {0}); SELECT CAST(SCOPE_IDENTITY() AS int)", idCat)))
        ' The supplier is named after the model, so two articles get two suppliers.
        Dim idFourn As Integer = AddFournMag("FOURN " & model, 1)
        ' The model is created visible, and its name is the text the ticket later prints for the
        ' article.
        Dim idMod As Integer = CInt(Sql(String.Format("INSERT INTO Model (nom, idSCat, idFourn, visible) VALUES ('{0}', {1}, {2}, 1); SELECT CAST(SCOPE_IDENTITY() AS int)", model, idSCat, idFourn)))
        nextEan += 17
        ' The barcode is the counter's digits. The tests find the article by this text, both in
        ' the till and in Stock.
        Dim ean As String = nextEan.ToString
        ' Cast to bigint because the article id is read as a Long.
        Dim idArt As Long = CLng(Sql(String.Format("INSERT INTO Article (idMod, codeB_EAN, designation, visible) VALUES ({0}, '{1}', '{2}', 1); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod, ean, model)))
        ' The invariant culture writes the price with a point (20.75). Under a French culture the
        ' comma would split the VALUES list into one column too many. Every article starts with 10
        ' in stock, so one sale leaves 9 and a return of 2 leaves 12.
        Sql(String.Format(Globalization.CultureInfo.InvariantCulture, "INSERT INTO StockMag (idArt, idMag, quantite, prixVente) VALUES ({0}, {1}, 10, {2})", idArt, Shop, price))
        Return ean
    End Function

    Private Shared Function Stock(ean As String) As Decimal
        ' Reads the quantity of the article with this barcode in the till's shop only. The tests
        ' read it before and after a sale to see the stock movement.
        Return CDec(Sql(String.Format("SELECT s.quantite FROM StockMag s INNER JOIN Article a ON a.id = s.idArt WHERE a.codeB_EAN = '{0}' AND s.idMag = {1}", ean, Shop)))
    End Function

    ''' <summary>The day's register, opened as the till opens it (procedure AddCaisse) when there is none.</summary>
    Private Shared Function OpenRegister() As Integer
        ' An id of 0 is taken as no register yet, and only then is one made. So all the tests of a
        ' run sell in the same register, which is why the recap and the statistics are compared as
        ' differences or lower bounds.
        Dim id As Integer = Syvoza.slCaisse.Utils.GetIdCaisse(Date.MinValue)
        ' The date is written as yyyyMMdd, a form SQL Server reads whatever the language. The
        ' output parameter is selected at the end so that Sql returns the new register's id.
        If id = 0 Then id = CInt(Sql(String.Format("DECLARE @id Int; EXEC AddCaisse {0}, '{1:yyyyMMdd}', 0, 0, @id OUTPUT; SELECT @id", Shop, Now.Date)))
        Return id
    End Function

    <Fact>
    Public Sub SaleOfTwoArticlesPaidHalfCashHalfCardPrintsItsTicketLowersTheStockAndShowsInTheRecap()
        StartTill()
        Dim pull As String = AddArticle("PULL LAINE", 30D)
        Dim jupe As String = AddArticle("JUPE COTON", 50D)
        Dim idCaisse As Integer = OpenRegister()
        Assert.True(idCaisse > 0)
        ' Deleted before the sale, so the File.Exists check after Valider proves that this sale
        ' wrote the ticket.
        Dim ticketFile As String = Path.Combine(Application.StartupPath, "ticket0.tmp")
        If File.Exists(ticketFile) Then File.Delete(ticketFile)
        ' The other tests sell in the same register: the recap is compared with what it was before.
        Dim nbBefore As Integer
        ' A snapshot of the recap lines keyed by their label. The count comes back through the
        ' ByRef argument, and one validated sale raises it by 1.
        Dim before As Dictionary(Of String, Decimal) = New cCaisseRecap(idCaisse).GetRecapLines(idCaisse, nbBefore).ToDictionary(Function(l) l.Key, Function(l) l.Value)

        Using script As New UiScript()
            ' The ticket printer's port (LPT1) is not there: the code reports it once the ticket is written.
            script.OnMessage(DialogResult.OK)
            ' The form is built on the shop and the register but never shown. The sale is driven
            ' through its public methods, and only the message boxes go through the script.
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(pull, 1))
                Assert.True(f.AddArticle(jupe, 1))
                ' 30 + 50 = 80. Total is compared as a Double.
                Assert.Equal(80.0, f.Total)
                Assert.True(f.AddReglement(TypeRegl.Especes, 40))
                Assert.True(f.AddReglement(TypeRegl.CarteCredit, 40))
                ' 80 - 40 - 40 = 0 left to pay, which Valider needs before it saves.
                Assert.Equal(0.0, f.Reste)
                Assert.True(f.Valider())
                ' IdTicket is set only once the ticket is saved, and stays 0 when Valider refuses
                ' or no ticket is made.
                Assert.True(f.IdTicket > 0)
            End Using
        End Using

        Assert.True(File.Exists(ticketFile))
        ' Read with the platform's default encoding. Only the two designations, which are plain
        ' ASCII, are looked for.
        Dim ticket As String = File.ReadAllText(ticketFile, Text.Encoding.Default)
        Assert.Contains("PULL LAINE", ticket)
        Assert.Contains("JUPE COTON", ticket)
        File.Delete(ticketFile)
        ' 10 in stock less the one sold.
        Assert.Equal(9D, Stock(pull))
        Assert.Equal(9D, Stock(jupe))

        Dim recap As New cCaisseRecap(idCaisse)
        Dim nbAfter As Integer
        Dim after As Dictionary(Of String, Decimal) = recap.GetRecapLines(idCaisse, nbAfter).ToDictionary(Function(l) l.Key, Function(l) l.Value)
        Assert.Equal(nbBefore + 1, nbAfter)
        ' A label missing from the first snapshot counts as 0, which is the case when this is the
        ' register's first sale of the run. 30 + 50 = 80 added by this sale.
        Assert.Equal(80D, after("Total des ventes") - If(before.ContainsKey("Total des ventes"), before("Total des ventes"), 0D))
        Assert.Equal(40D, after("Espèces") - If(before.ContainsKey("Espèces"), before("Espèces"), 0D))
        Assert.Equal(40D, after("Carte bancaire") - If(before.ContainsKey("Carte bancaire"), before("Carte bancaire"), 0D))
        ' The recap text shows the card total with two decimals in the current culture, the same
        ' way String.Format writes it here.
        Assert.Contains(String.Format("Carte bancaire : {0:N2}", after("Carte bancaire")), recap.GetRecap(False))
    End Sub

    Private Shared Function ReglTotal(idTicket As Integer, type As TypeRegl) As Decimal
        ' COALESCE turns no payment of that type into 0 instead of NULL. The payment type is
        ' stored as its integer value.
        Return CDec(Sql(String.Format("SELECT COALESCE(SUM(montant), 0) FROM TicketReglement WHERE idTicket = {0} AND idTypeRegl = {1}", idTicket, CInt(type))))
    End Function

    <Fact>
    Public Sub PaymentsMustCoverTheTotalAndOnlyCashGivesChange()
        StartTill()
        Dim pull As String = AddArticle("PULL COTON", 30D)
        Dim idCaisse As Integer = OpenRegister()
        Using script As New UiScript()
            ' Two boxes to answer: the refusal when the payments fall short, then the printer's
            ' port error after the sale.
            script.OnMessage(DialogResult.OK).OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(pull, 1))
                ' 20 by card on a total of 30.
                Assert.True(f.AddReglement(TypeRegl.CarteCredit, 20))
                ' 10 are missing: refused, nothing saved.
                Assert.False(f.Valider())
                ' A refused sale leaves no ticket id.
                Assert.Equal(0, f.IdTicket)
                ' 50 in cash for the 10 left: 40 given back, the cash payment kept at 10.
                Assert.True(f.AddReglement(TypeRegl.Especes, 50))
                Assert.True(f.Valider())
                ' The card keeps its 20. The cash payment is cut to what was due: 30 - 20 = 10,
                ' and 50 - 10 = 40 is given back.
                Assert.Equal(20D, ReglTotal(f.IdTicket, TypeRegl.CarteCredit))
                Assert.Equal(10D, ReglTotal(f.IdTicket, TypeRegl.Especes))
            End Using
            ' The ticket has a line for the change given back.
            Assert.Contains("Rendu", File.ReadAllText(Path.Combine(Application.StartupPath, "ticket0.tmp"), Text.Encoding.Default))
        End Using
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
    End Sub

    <Fact>
    Public Sub AGiftCardSoldAtTheTillPaysOnceAndOnlyUpToItsValue()
        StartTill()
        Dim jupe As String = AddArticle("JUPE LIN", 30D)
        Dim idCaisse As Integer = OpenRegister()
        Using script As New UiScript()
            ' Two refusals below, and the printer's port error after each of the two sales.
            For i As Integer = 1 To 4
                script.OnMessage(DialogResult.OK)
            Next
            ' The gift card of 25 (barcode 7770001), paid in cash.
            Using f As New frmVente(Shop, idCaisse)
                ' Sets the form up to sell the card with this number and value, so it can be paid
                ' like an article.
                f.PrepareAvAcSale(7770001, 25, "Mme MARTIN", True)
                Assert.True(f.AddReglement(TypeRegl.Especes, 25))
                Assert.True(f.Valider())
            End Using
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(jupe, 1))
                ' 30 is more than the card's 25: refused, and no payment is added.
                Assert.False(f.AddReglement(TypeRegl.CarteCadeau, 30, "7770001"))
                ' The full 25 is accepted, and 5 in cash covers the rest of the 30.
                Assert.True(f.AddReglement(TypeRegl.CarteCadeau, 25, "7770001"))
                Assert.True(f.AddReglement(TypeRegl.Especes, 5))
                Assert.True(f.Valider())
                ' The card's row records, in idTicketUtil, the ticket that spent it. This is what
                ' makes the third attempt fail.
                Assert.Equal(f.IdTicket, CInt(Sql("SELECT idTicketUtil FROM AvAc WHERE idArt = 7770001")))
            End Using
            Using f As New frmVente(Shop, idCaisse)
                ' This sale is never validated, so the stock drops only once: 10 - 1 = 9.
                Assert.True(f.AddArticle(jupe, 1))
                ' Already used.
                Assert.False(f.AddReglement(TypeRegl.CarteCadeau, 5, "7770001"))
            End Using
            Assert.Equal(9D, Stock(jupe))
        End Using
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
    End Sub

    <Fact>
    Public Sub ASaleMadeOfflineIsReplayedIntoTheRegisterAtTheNextStart()
        StartTill()
        Dim pull As String = AddArticle("GILET", 40D)
        Dim idCaisse As Integer = OpenRegister()
        ' A folder of its own, named from 8 characters of a new GUID, so the single vt*.dat file
        ' found later can only come from this sale.
        Dim dataDir As String = Path.Combine(Path.GetTempPath(), "caisse-offline-" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Using script As New UiScript()
            script.OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                ' The folder where Valider writes the sale when the database is out of reach.
                f.LocalDataFolder = dataDir
                Assert.True(f.AddArticle(pull, 1))
                Assert.True(f.AddReglement(TypeRegl.Especes, 40))
                ' The connection is lost before the sale is validated.
                Syvoza.slConnect.defs.gTxMgr.Disconnect()
                Try
                    ' Valider still returns True: the sale is kept in the local folder.
                    Assert.True(f.Valider())
                Finally
                    ' In Finally, so the connection is back for the following tests even when the
                    ' assertion above fails.
                    Assert.True(Syvoza.slConnect.defs.gTxMgr.Login("sa", "test"))
                End Try
            End Using
        End Using
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
        ' Offline nothing reached the database.
        Assert.Equal(10D, Stock(pull))
        ' Single: exactly one sale file must have been written.
        Dim vtFile As String = Directory.GetFiles(dataDir, "vt*.dat").Single
        Using f As New frmVente(Shop, idCaisse)
            ' A new form that is never shown replays the saved file into the database.
            Assert.True(f.SaveLocaDataToDB(vtFile))
        End Using
        ' The replay applies the stock movement: 10 - 1 = 9.
        Assert.Equal(9D, Stock(pull))
        ' The replayed sale appears as a ticket of 40 in the register.
        Assert.Equal(40D, CDec(Sql(String.Format("SELECT SUM(montant) FROM Ticket WHERE idCaisse = {0} AND montant = 40", idCaisse))))
        Directory.Delete(dataDir, True)
    End Sub

    <Fact>
    Public Sub ADiscountAboveTheShopMaximumNeedsTheManagersPassword()
        StartTill()
        Dim gilet As String = AddArticle("GILET LAINE", 100D)
        ' The global option is saved here and restored in Finally, since the other tests read it.
        Dim saved As String = Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise
        ' Up to 10 % freely, up to 30 % with "chef", beyond with "patron".
        Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise = "True|0,1|chef|False|0,3|patron"
        Try
            Using f As New frmVente(Shop, OpenRegister())
                Assert.True(f.AddArticle(gilet, 1))
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Yes, f.SetRemise(0, 10))
                Assert.Equal(90.0, f.Total)
                ' 20 % without a password answers Ask, and the discount is not applied.
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Ask, f.SetRemise(0, 20))
                ' A wrong password also answers Ask, and the total stays 90.
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Ask, f.SetRemise(0, 20, "", "faux"))
                Assert.Equal(90.0, f.Total)
                ' The first password allows up to 30 %, so 20 % gives 100 - 20 = 80.
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Yes, f.SetRemise(0, 20, "", "chef"))
                Assert.Equal(80.0, f.Total)
                ' 40 % is over 30 %, so the first password no longer suffices.
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Ask, f.SetRemise(0, 40, "", "chef"))
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Yes, f.SetRemise(0, 40, "", "patron"))
                ' The discount replaces the line's earlier one rather than adding to it: 100 less
                ' 40 % = 60, not 80 less 40 %.
                Assert.Equal(60.0, f.Total)
            End Using
        Finally
            Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise = saved
        End Try
    End Sub

    <Fact>
    Public Sub AReturnPaidByCreditNoteMakesTheCreditNoteThatTheListShowsAndALaterSaleUses()
        StartTill()
        Dim chemise As String = AddArticle("CHEMISE LIN", 20.75D)
        Dim idCaisse As Integer = OpenRegister()
        Dim idRetour As Integer
        Using script As New UiScript()
            ' The printer's port error after each of the two sales.
            script.OnMessage(DialogResult.OK).OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                ' A negative quantity is a return: -2 × 20.75 = -41.5.
                Assert.True(f.AddArticle(chemise, -2))
                Assert.Equal(-41.5, f.Total)
                ' The return is refunded as a credit note. The payment is negative, like the
                ' total.
                Assert.True(f.AddReglement(TypeRegl.Avoir, -41.5))
                Assert.True(f.Valider())
                idRetour = f.IdTicket
            End Using
            ' The credit note is the AvAc row linked to the return's ticket through idTicket.
            Dim idAvoir As Integer = CInt(Sql("SELECT id FROM AvAc WHERE idTicket = " & idRetour))
            ' Its amount is stored positive: 41.5.
            Assert.Equal(41.5D, CDec(Sql("SELECT montant FROM AvAc WHERE id = " & idAvoir)))
            ' A sale (a return), not a deposit ticket.
            Assert.Equal(0, CInt(Sql("SELECT optionTicket FROM Ticket WHERE id = " & idRetour)))
            ' The return puts the two back: 10 + 2 = 12.
            Assert.Equal(12D, Stock(chemise))
            Using avoirs As New frmAvAc()
                avoirs.RefreshData()
                ' The list of credit notes shows it under its id in the "N°" column, with its
                ' amount.
                Assert.Contains(avoirs.Rows.Rows.Cast(Of DataRow), Function(r) CInt(r("N°")) = idAvoir AndAlso CDec(r("Montant")) = 41.5D)
            End Using
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(chemise, 2))
                ' The credit note's number is typed as the payment's reference. It covers the 2 ×
                ' 20.75 = 41.5 exactly.
                Assert.True(f.AddReglement(TypeRegl.Avoir, 41.5, idAvoir.ToString))
                Assert.True(f.Valider())
                ' Once used, the credit note points in idTicketUtil to the sale that spent it.
                Assert.Equal(f.IdTicket, CInt(Sql("SELECT idTicketUtil FROM AvAc WHERE id = " & idAvoir)))
            End Using
        End Using
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
    End Sub

    <Fact>
    Public Sub PaidDiffereOrDevisTheSaleIsKeptAsADeferredSaleOrAQuoteThatTheTillTakesUp()
        StartTill()
        Dim veste As String = AddArticle("VESTE DIFF", 60D)
        Dim idCaisse As Integer = OpenRegister()
        ' Ticket count before the sale, to prove afterwards that none was added.
        Dim nbTickets As Integer = CInt(Sql("SELECT COUNT(*) FROM Ticket"))
        ' No message: no ticket printed (a box left open is closed by the script, which then fails).
        Using script As New UiScript()
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(veste, 2))
                ' The client's name is set before the payments. It is the key the test later uses
                ' to find the deferred sale.
                f.nomClient = "M. DURAND"
                ' Différé for the whole total: 2 × 60 = 120.
                Assert.True(f.AddReglement(TypeRegl.Differe, 120))
                Assert.True(f.Valider())
                ' A deferred sale makes no ticket, so the id stays 0.
                Assert.Equal(0, f.IdTicket)
            End Using
        End Using
        ' No ticket, no stock movement: the lines wait in the deferred sales of the shop.
        Assert.Equal(nbTickets, CInt(Sql("SELECT COUNT(*) FROM Ticket")))
        Assert.Equal(10D, Stock(veste))
        Dim vd As ECaisse.VenteDiff
        Using dc As New dcCaisseDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            ' Single: the client's name must match exactly one deferred sale.
            vd = dc.VenteDiffs.Single(Function(x) x.nomClient = "M. DURAND")
            Assert.Equal(Shop, vd.idMag)
            ' Its lines, quantity times price, add up to the 120 left unpaid.
            Assert.Equal(120D, dc.VenteDiffDetails.Where(Function(x) x.idVteDiff = vd.id).Sum(Function(x) x.qte * x.pv))
        End Using
        Using script As New UiScript()
            ' Taken up as the till's "Vente différée" does: sold in cash, then the printer's port error.
            script.OnForm(Of frmVente)(Sub(f)
                                          Assert.Equal(120.0, f.Total)
                                          f.AddReglement(TypeRegl.Especes, 120)
                                          UiScript.Click(f, "btValider")
                                      End Sub).OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                ' Once the taken-up sale is validated, the dialog returns Retry.
                Assert.Equal(DialogResult.Retry, f.ShowDialog(vd))
            End Using
        End Using
        ' The stock moves only now, when the sale is taken up: 10 - 2 = 8.
        Assert.Equal(8D, Stock(veste))
        ' Taking the deferred sale up deletes it.
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM VenteDiff WHERE id = " & vd.id)))

        ' A quote: its number (shop-id) is shown, and "Reprise de devis" finds it by that number.
        Dim numero As String
        Using script As New UiScript()
            ' The one message is the one that gives the quote's number.
            script.OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(veste, 1))
                Assert.True(f.AddReglement(TypeRegl.Devis, 60))
                Assert.True(f.Valider())
                Assert.Equal(0, f.IdTicket)
            End Using
            ' The number is the first run of digits-dash-digits in the message. The tests read its
            ' left part as the shop id and its right part as the quote id.
            numero = Text.RegularExpressions.Regex.Match(script.Messages.Single, "\d+-\d+").Value
        End Using
        Assert.Equal(Shop.ToString, numero.Split("-"c)(0))
        ' Still 8: a quote moves no stock.
        Assert.Equal(8D, Stock(veste))
        Using dc As New dcCaisseDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            ' Found by the right part of the number, as "Reprise de devis" finds it.
            Dim devi As ECaisse.Devi = dc.Devis.FirstOrDefault(Function(x) x.id = CInt(numero.Split("-"c)(1)))
            Assert.Equal(1, devi.DevisDetails.Count)
            Using script As New UiScript()
                script.OnForm(Of frmVente)(Sub(f)
                                              Assert.Equal(60.0, f.Total)
                                              ' Only the total of the quote taken up is checked.
                                              ' Closing the form leaves the quote unsold.
                                              f.Close()
                                          End Sub)
                Using f As New frmVente(Shop, idCaisse)
                    f.ShowDialog(devi)
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>An article as the cashier adds it: its code typed, "Ajouter".</summary>
    Private Shared Sub Ajouter(f As frmVente, code As String)
        ' Goes through the form's controls, so the button's own handler runs as it does for a
        ' cashier.
        UiScript.Type(f, "tbCode", code)
        UiScript.Click(f, "btAjouter")
    End Sub

    ''' <summary>A payment as the cashier adds it: its type chosen in the list, its amount and code typed, "Ajouter le règlement".</summary>
    Private Shared Sub Payer(f As frmVente, type As TypeRegl, montant As String, Optional code As String = "")
        ' The list's index is the type's position in frmVente.ReglTypes, so this holds only while
        ' the combo box lists the types in that array's order.
        UiScript.Ctl(Of ComboBox)(f, "cbTypeRegl").SelectedIndex = Array.IndexOf(frmVente.ReglTypes, type)
        UiScript.Type(f, "tbMontant", montant)
        ' The reference is typed even when it is empty, which clears whatever an earlier payment
        ' left there.
        UiScript.Type(f, "tbRef", code)
        UiScript.Click(f, "btRegl")
    End Sub

    <Fact>
    Public Sub ACreditNotePaymentRefusesTheNumberOfADeposit()
        StartTill()
        Dim echarpe As String = AddArticle("ECHARPE", 9.99D)
        Dim idCaisse As Integer = OpenRegister()
        Dim idAcompte As Integer
        Using script As New UiScript()
            ' A deposit of 20.00 on the scarf, sold in cash as "Acompte" sells it; then the printer's port error.
            script.OnForm(Of frmVente)(Sub(f)
                                          Payer(f, TypeRegl.Especes, "20.00")
                                          UiScript.Click(f, "btValider")
                                      End Sub).OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                ' ShowDialog with the article id, an amount and a name opens the deposit sale on
                ' that article. The article id is read back from its barcode.
                Assert.Equal(DialogResult.Retry, f.ShowDialog(CLng(Sql("SELECT id FROM Article WHERE codeB_EAN = '" & echarpe & "'")), 20, "Mme LEROY", False))
                ' The deposit is the AvAc row linked to the ticket that was just made.
                idAcompte = CInt(Sql("SELECT id FROM AvAc WHERE idTicket = " & f.IdTicket))
            End Using
            ' The scarf sold, the deposit's number given as a credit note: refused.
            script.OnForm(Of frmVente)(Sub(f)
                                          Ajouter(f, echarpe)
                                          Payer(f, TypeRegl.Avoir, "9.99", idAcompte.ToString)
                                          ' The deposit's number is refused as a credit note: the
                                          ' list of payments stays empty.
                                          Assert.Equal(0, UiScript.Ctl(Of ListBox)(f, "lstRegl").Items.Count)
                                          f.Close()
                                      End Sub).OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                f.ShowDialog()
            End Using
            ' The last message, the refusal, says the number was not found.
            Assert.Contains("introuvable", script.Messages.Last)
        End Using
        ' The deposit was never used: its idTicketUtil is still NULL.
        Assert.IsType(Of DBNull)(Sql("SELECT idTicketUtil FROM AvAc WHERE id = " & idAcompte))
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
    End Sub

    <Fact>
    Public Sub WhatIsPaidBesideDiffereIsADepositThatPaysItsPartWhenTheDeferredSaleIsTakenUp()
        StartTill()
        Dim pull As String = AddArticle("PULL ACOMPTE", 18.02D)
        Dim jupe As String = AddArticle("JUPE ACOMPTE", 10D)
        Dim idCaisse As Integer = OpenRegister()
        Dim idDepot, idVente As Integer
        Using script As New UiScript()
            ' 10.00 in cash, 18.02 Différé: the deposit's ticket is printed (the port error).
            script.OnForm(Of frmVente)(Sub(f)
                                          Ajouter(f, pull)
                                          Ajouter(f, jupe)
                                          Payer(f, TypeRegl.Especes, "10.00")
                                          ' 10.00 + 18.02 = 28.02, the two articles' total. The
                                          ' cash part becomes the deposit and gets a ticket of its
                                          ' own.
                                          Payer(f, TypeRegl.Differe, "18.02")
                                          UiScript.Click(f, "btValider")
                                      End Sub).OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                Assert.Equal(DialogResult.Retry, f.ShowDialog())
                ' The ticket of the deposit, paid in cash.
                idDepot = f.IdTicket
            End Using
        End Using
        Assert.Equal(10D, ReglTotal(idDepot, TypeRegl.Especes))
        Dim vd As ECaisse.VenteDiff
        Using dc As New dcCaisseDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            ' The deferred sale with the highest id, the one this test has just made.
            vd = dc.VenteDiffs.OrderByDescending(Function(x) x.id).First
        End Using
        Using script As New UiScript()
            ' Taken up: 18.02 are left, paid in cash.
            script.OnForm(Of frmVente)(Sub(f)
                                          ' The total is still 28.02, and only 18.02 is left
                                          ' because the 10 deposit already counts as paid.
                                          Assert.Equal(28.02, f.Total)
                                          Assert.Equal(18.02, f.Reste)
                                          Payer(f, TypeRegl.Especes, "18.02")
                                          UiScript.Click(f, "btValider")
                                      End Sub).OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                Assert.Equal(DialogResult.Retry, f.ShowDialog(vd))
                idVente = f.IdTicket
            End Using
        End Using
        ' The final ticket carries the deposit as an Acompte payment of 10, beside the 18.02 in
        ' cash.
        Assert.Equal(10D, ReglTotal(idVente, TypeRegl.Acompte))
        Assert.Equal(18.02D, ReglTotal(idVente, TypeRegl.Especes))
        ' The deposit's row now points to the final sale as the ticket that used it.
        Assert.Equal(idVente, CInt(Sql("SELECT idTicketUtil FROM AvAc WHERE idTicket = " & idDepot)))
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
    End Sub

    <Fact>
    Public Sub TheWorkstationsOwnDiscountLimitTakesThePlaceOfTheShopsWhenTheShopAllowsIt()
        StartTill()
        Dim gilet As String = AddArticle("GILET POSTE", 100D)
        Dim saved As String = Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise
        ' The shop: 10 % freely, the workstations may have their own limit; this one 5 %.
        Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise = "True|0,1|chef|True|0,3|patron"
        ' This workstation: 5 % freely, and up to 25 % with its own password.
        MyPoste.OptMaxRemise = "True|0,05|poste|True|0,25|gerant"
        Try
            Using f As New frmVente(Shop, OpenRegister())
                Assert.True(f.AddArticle(gilet, 1))
                ' 8 % is within the shop's 10 % but over the workstation's 5 %, so it answers Ask.
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Ask, f.SetRemise(0, 8))
                ' The workstation's first password allows it: 100 - 8 = 92.
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Yes, f.SetRemise(0, 8, "", "poste"))
                Assert.Equal(92.0, f.Total)
            End Using
            ' Without the shop's leave, the workstation's limit is not read.
            Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise = "True|0,1|chef|False|0,3|patron"
            Using f As New frmVente(Shop, OpenRegister())
                Assert.True(f.AddArticle(gilet, 1))
                ' With the fourth field False, the shop's free 10 % counts again, and 8 % passes
                ' without a password.
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Yes, f.SetRemise(0, 8))
            End Using
        Finally
            Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise = saved
            ' The workstation's limit is emptied after each run, whatever happened.
            MyPoste.OptMaxRemise = ""
        End Try
    End Sub

    <Fact>
    Public Sub AdvancedOptionsRefuseASecondDiscountLimitBelowTheFirstAndSaveNothing()
        StartTill()
        Dim saved As String = Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise
        ' The shop lets the workstations set their own limits, which "Options avancées" then shows.
        Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise = "True|0,1|chef|True|0,3|patron"
        ' Emptied first, so the check at the end shows whether the dialog saved anything.
        MyPoste.OptMaxRemise = ""
        ' The access rights are loaded only when there is no password for the administrator level
        ' yet.
        If Not gAccessRights.PassTable.ContainsKey(AccessLevel.Administrateur) Then Syvoza.slCommun.Utils.LoadAccessRights()
        Dim stillOpen As Boolean
        Try
            Using frm As New Syvoza.Caisse.frmOptionsExt(), script As New UiScript()
                ' The dialog asks for a level that has the till's rights: the administrator's password.
                script.OnForm(Of Syvoza.slTools.frmEnterName)(Sub(f)
                                                                  UiScript.Type(f, "tbName", "Admin")
                                                                  UiScript.Click(f, "btOK")
                                                              End Sub)
                script.OnForm(Of Syvoza.Caisse.frmOptionsExt)(Sub(f)
                                                                  UiScript.Type(f, "tbMaxRemise", "0,25")
                                                                  ' The second limit of 0,05 is below the first of
                                                                  ' 0,25, which is refused.
                                                                  UiScript.Type(f, "tbMaxRemise2", "0,05")
                                                                  UiScript.Click(f, "btOK")
                                                              End Sub).OnMessage(DialogResult.OK, Sub()
                                                                                                      ' Records whether the options window is still open
                                                                                                      ' when the refusal shows, then cancels it, so
                                                                                                      ' ShowDialog can return.
                                                                                                      stillOpen = frm.Visible
                                                                                                      UiScript.Click(frm, "btCancel")
                                                                                                  End Sub)
                Assert.Equal(DialogResult.Cancel, frm.ShowDialog())
                Assert.Contains("remise 2 doit être supérieur", script.Messages.Single)
            End Using
            ' The refusal left the window open.
            Assert.True(stillOpen)
            ' Nothing was saved to the workstation.
            Assert.Equal("", MyPoste.OptMaxRemise)
        Finally
            Syvoza.slCommun.defs.gGlobalOptions.OptMaxRemise = saved
            MyPoste.OptMaxRemise = ""
        End Try
    End Sub

    <Fact>
    Public Sub TheTicketsLinesAddUpToItsTotal()
        StartTill()
        Dim pull As String = AddArticle("PULL REMISE", 29.5D)
        Dim bonnet As String = AddArticle("BONNET REMISE", 36.72D)
        Dim idCaisse As Integer = OpenRegister()
        Dim idTicket As Integer
        Using script As New UiScript()
            script.OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(pull, 2))
                Assert.Equal(Syvoza.slCommun.cMaxRemise.allowRemise.Yes, f.SetRemise(0, 5))
                Assert.True(f.AddArticle(bonnet, 1))
                ' 2 x 29.50 less 2.95, and 36.72.
                Assert.Equal(92.77, f.Total)
                Assert.True(f.AddReglement(TypeRegl.Especes, 92.77))
                Assert.True(f.Valider())
                idTicket = f.IdTicket
            End Using
        End Using
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
        Assert.Equal(92.77D, CDec(Sql("SELECT montant FROM Ticket WHERE id = " & idTicket)))
        ' A line's pVente is its total after the discount (56.05), not the unit price.
        Assert.Equal(56.05D, CDec(Sql("SELECT pVente FROM TicketLigne WHERE idTicket = " & idTicket & " AND quantite = 2")))
        ' The lines add up to the ticket's amount, with no rounding gap.
        Assert.Equal(92.77D, CDec(Sql("SELECT SUM(pVente) FROM TicketLigne WHERE idTicket = " & idTicket)))
    End Sub

    <Fact>
    Public Sub TheTillScreensOfTheBackOfficeFindTheSale()
        StartTill()
        Dim bonnet As String = AddArticle("BONNET", 15D)
        Dim idCaisse As Integer = OpenRegister()
        Dim idTicket As Integer
        Using script As New UiScript()
            script.OnMessage(DialogResult.OK)
            Using f As New frmVente(Shop, idCaisse)
                Assert.True(f.AddArticle(bonnet, 2))
                ' A cheque with its number as the reference.
                Assert.True(f.AddReglement(TypeRegl.Cheque, 30, "0001234"))
                Assert.True(f.Valider())
                idTicket = f.IdTicket
            End Using
        End Using
        File.Delete(Path.Combine(Application.StartupPath, "ticket0.tmp"))
        Using stat As New frmCaisseStat()
            stat.RefreshData()
            ' Single: one row per register. At least 30 rather than exactly 30, because the other
            ' tests sell in the same register.
            Dim row As DataRow = stat.Rows.Rows.Cast(Of DataRow).Single(Function(r) CInt(r("Caisse")) = idCaisse)
            Assert.True(CDec(row("Ventes")) >= 30D)
        End Using
        Using tickets As New frmVentesPrint()
            tickets.RefreshData()
            ' The ticket list shows this ticket with its 2 × 15 = 30.
            Assert.Contains(tickets.Rows.Rows.Cast(Of DataRow), Function(r) CInt(r("Ticket")) = idTicket AndAlso CDec(r("Montant")) = 30D)
        End Using
        Using sold As New frmArticlesVendus()
            sold.RefreshData()
            ' Articles sold are listed by barcode, with the quantity and amount of this sale.
            Assert.Contains(sold.Rows.Rows.Cast(Of DataRow), Function(r) r("Code barre").ToString = bonnet AndAlso CDec(r("Qté")) = 2D AndAlso CDec(r("Montant")) = 30D)
        End Using
    End Sub

    ''' <summary>
    ''' The registers' consultation (frmCaisseStat) and the dashboard (frmCaisseTB), searched as a
    ''' user does: a register with a ticket of 100.00 and a cancelled one of 45.00 counts 1 ticket, 100.00.
    ''' </summary>
    <Fact>
    Public Sub TheRegistersTotalsLeaveTheCancelledTicketOut()
        StartTill()
        ' Eleven days back, so this register and its two tickets have a day of their own, apart
        ' from the register the other tests use.
        Dim jour As Date = Now.Date.AddDays(-11)
        ' A register made directly for that day.
        Dim idCaisse As Integer = CInt(Sql(String.Format("DECLARE @id Int; EXEC AddCaisse {0}, '{1:yyyyMMdd}', 0, 1, @id OUTPUT; SELECT @id", Shop, jour)))
        ' Each text fills the amount and optionTicket together: 100 with 0, and 45 with 2, the
        ' cancelled one.
        For Each t In {"100, 0", "45, 2"}
            ' {1} takes the text whole, so one placeholder fills two columns.
            Sql(String.Format("INSERT INTO Ticket (idCaisse, montant, optionTicket, heure) VALUES ({0}, {1}, '{2:yyyyMMdd} 10:00')", idCaisse, t, jour))
        Next
        Dim found As New List(Of String)
        ' Searches, takes the one matching row, records "tickets sales" with a point as the
        ' decimal separator, then closes the form so its ShowDialog returns.
        Dim read = Sub(f As Form, isRow As Func(Of DataGridViewRow, Boolean))
                       UiScript.Click(f, "btRechercher")
                       Dim r = UiScript.Ctl(Of DataGridView)(f, "grid").Rows.Cast(Of DataGridViewRow).Single(isRow)
                       found.Add(String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1:0.00}", r.Cells("Tickets").Value, CDec(r.Cells("Ventes").Value)))
                       f.Close()
                   End Sub
        Using ui As New UiScript()
            ui.OnForm(Of frmCaisseStat)(Sub(f) read(f, Function(r) CInt(r.Cells("Caisse").Value) = idCaisse))
            ' The dashboard's row is told apart by the day and the shop's name.
            ui.OnForm(Of frmCaisseTB)(Sub(f) read(f, Function(r) CDate(r.Cells("Date").Value) = jour AndAlso CStr(r.Cells("Magasin").Value) = "MAGASIN CAISSE"))
            Using f As New frmCaisseStat()
                f.ShowDialog()
            End Using
            Using f As New frmCaisseTB()
                f.ShowDialog()
            End Using
            ' An assertion that fails inside a handler is kept in Failure, and thrown here so that
            ' the test fails.
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        ' Both screens count 1 ticket of 100.00, leaving out the cancelled 45.
        Assert.Equal({"1 100.00", "1 100.00"}, found)
    End Sub

    <Fact>
    Public Sub OnItsFirstRunTheTillAssignsItselfAFreeWorkstationBehindTheAdministratorPassword()
        StartTill()
        ' Sorted before "Caisse 1": the first in the list of workstations.
        Dim poste As Integer = CInt(Sql(String.Format("INSERT INTO Poste (description, idMag, assigned) VALUES ('Caisse 0', {0}, 0); SELECT CAST(SCOPE_IDENTITY() AS int)", Shop)))
        ' caisse.exe in a folder of its own, where no CaisseConfig.xml names a workstation yet. The
        ' program ends itself once the workstation is saved: it runs as a process of its own, ended
        ' after 50 s by timeout even if the tests are stopped. It runs as a single instance: no other
        ' caisse.exe may run meanwhile.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "caisse-first-run-" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(dir)
        ' Everything from the till's build output except .xml and .pdb files, which also keeps out
        ' any CaisseConfig.xml.
        For Each f As String In Directory.GetFiles(Path.Combine(Root, "013_SyvozaCaisse", "src", "bin", "Debug", "net48"))
            If Not f.EndsWith(".xml") AndAlso Not f.EndsWith(".pdb") Then File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        ' timeout sends its signal after 50 s and kills the till 5 s later if it still runs. mono
        ' starts the till on the tests' server and database.
        Dim start As New ProcessStartInfo("timeout", String.Format("-k 5 50 mono caisse.exe -S {0} -d {1}", Syvoza.slConnect.defs.gDBConfigMgr.server, Syvoza.slConnect.defs.gDBConfigMgr.database)) With {.UseShellExecute = False, .WorkingDirectory = dir}
        ' Lets Mono find files whatever the case or the kind of slash in their paths.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        ' French locale, so the windows carry the French titles that are matched below.
        start.EnvironmentVariables("LC_ALL") = "fr_FR.UTF-8"
        Dim till As Process = Process.Start(start)
        Dim config As XDocument
        Try
            Using keys As New XKeys()
                ' One deadline for all three windows, within the 50 s after which timeout ends the
                ' till.
                Dim limit As Date = Date.Now.AddSeconds(45)
                ' The administrator's password ("Contrôle d'accès"), Admin on a new database.
                keys.Send(keys.WaitWindow(till, "Contr", limit), "Admin", XKeys.Enter)
                ' The options show only the list of workstations: the first chosen (Down, Up, whether one
                ' is shown chosen or none), Tab, Tab to OK.
                keys.Send(keys.WaitWindow(till, "Options", limit), "", XKeys.Down, XKeys.Up, XKeys.Tab, XKeys.Tab, XKeys.Enter)
                ' "L'application doit être relancée..."
                keys.Send(keys.WaitWindow(till, "Syvoza caisse", limit), "", XKeys.Enter)
            End Using
            ' The till has to end by itself once the workstation is saved.
            Assert.True(till.WaitForExit(15000))
            ' Read before the folder is deleted in Finally.
            config = XDocument.Load(Path.Combine(dir, "CaisseConfig.xml"))
        Finally
            ' A till left waiting is ended through timeout, which passes the signal on to it.
            If Not till.WaitForExit(1000) Then Process.Start("kill", till.Id.ToString).WaitForExit(5000)
            ' The last resort, when the signal did not end it in time.
            If Not till.WaitForExit(10000) Then till.Kill()
            Directory.Delete(dir, True)
        End Try
        ' The config's posteId field holds the workstation made above, which was the first in the
        ' list.
        Assert.Equal(poste.ToString, config.Descendants("Field").Single(Function(f) f.Attribute("name").Value = "posteId").Value)
        ' The database marks that workstation as assigned.
        Assert.Equal(1, CInt(Sql("SELECT CAST(assigned AS int) FROM Poste WHERE id = " & poste)))
    End Sub

    Private Shared Function Bouton(f As Form, name As String) As Button
        ' Searches all nested controls. Single requires exactly one button of that name.
        Return CType(f.Controls.Find(name, True).Single, Button)
    End Function

    ''' <summary>Clicks a cell of the grid and types into it, as a user does.</summary>
    Private Shared Sub TypeInCell(grid As DataGridView, row As Integer, column As String, text As String)
        ' Making the cell current is what lets BeginEdit open its editor.
        grid.CurrentCell = grid(column, row)
        ' True selects the cell's text, so the typed text replaces it.
        Assert.True(grid.BeginEdit(True))
        ' The cell is left in edit mode. Committing the value is left to what the form does next,
        ' here Valider.
        grid.EditingControl.Text = text
    End Sub

    <Fact>
    Public Sub ASellersPasswordAndANewSellerTypedInTheirGridAreSavedByValider()
        StartTill()
        ' DUPONT's password, then Valider at once.
        Using f As New frmVendeurs()
            f.Show()
            Dim grid As DataGridView = UiScript.Ctl(Of DataGridView)(f, "grid")
            ' The row is found by the seller's name, not by its position.
            TypeInCell(grid, grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("nom").Value) = "DUPONT").Index, "password", "1111")
            UiScript.Click(f, "btValider")
            Assert.Equal(DialogResult.OK, f.DialogResult)
        End Using
        Assert.Equal("1111", CStr(Sql(String.Format("SELECT [password] FROM Vendeur WHERE nom = 'DUPONT' AND idMag = {0}", Shop))))
        ' A new seller in the last row, its name left for the first name.
        Using f As New frmVendeurs()
            f.Show()
            Dim grid As DataGridView = UiScript.Ctl(Of DataGridView)(f, "grid")
            ' The grid's last row, where the new seller is typed.
            Dim last As Integer = grid.Rows.Count - 1
            TypeInCell(grid, last, "nom", "PETIT")
            TypeInCell(grid, last, "prenom", "Jean")
            UiScript.Click(f, "btValider")
        End Using
        ' The new seller is saved as active, in the till's shop.
        Assert.Equal(1, CInt(Sql(String.Format("SELECT CAST(actif AS int) FROM Vendeur WHERE nom = 'PETIT' AND prenom = 'Jean' AND idMag = {0}", Shop))))
    End Sub

    <Fact>
    Public Sub TheButtonsOfATillListStayInsideItsWindow()
        StartTill()
        Using f As New frmObsPointeuse()
            f.Show()
            For Each name As String In {"btValider", "btFermer"}
                Dim b As Button = Bouton(f, name)
                Assert.True(b.Visible)
                ' Right at least Width means Left is at least 0, and Right within the client width
                ' keeps the whole button inside horizontally.
                Assert.InRange(b.Right, b.Width, b.Parent.ClientSize.Width)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TheFormatButtonOfATicketLineInThePreferencesFormatsThatLine()
        StartTill()
        ' Préférences (013 frmOptions) as the till shows it, its Ticket tab, the first header line's Format button.
        Dim till As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(Root, "013_SyvozaCaisse", "src", "bin", "Debug", "net48", "caisse.exe"))
        Dim shown As Boolean
        ' The timer polls every 50 ms for the format dialog, which the click below opens. The
        ' handler runs while that dialog is open and stops the timer at its first sight of it.
        Using f As Form = CType(Activator.CreateInstance(till.GetType("Syvoza.Caisse.frmOptions")), Form), tm As New Timer With {.Interval = 50}
            f.Show()
            Dim page As TabPage = UiScript.Ctl(Of TabPage)(f, "dtpTicket")
            CType(page.Parent, TabControl).SelectedTab = page
            ' In the format dialog: Centré, Gras, OK.
            AddHandler tm.Tick, Sub()
                                    Dim dlg As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = "frmTicketLineFormat" AndAlso x.Visible)
                                    If dlg Is Nothing Then Return
                                    tm.Stop()
                                    shown = True
                                    Dim items = UiScript.Ctl(Of ToolStrip)(dlg, "C1ToolBar1").Items.Cast(Of ToolStripItem)
                                    items.Single(Function(i) i.Text = "Centré").PerformClick()
                                    items.Single(Function(i) i.Text = "Gras").PerformClick()
                                    UiScript.Click(dlg, "btOK")
                                End Sub
            tm.Start()
            ' The Format button of the first header line.
            UiScript.Click(f, "btFmtHeader1")
        End Using
        Assert.True(shown)
        ' The first header line's format holds the two flags OR'd together: 8 Or 2 = 10.
        Assert.Equal(8 Or 2, Syvoza.slCommun.defs.gTicketOptMgr.FmtTicket(1))
    End Sub

    <Fact>
    Public Sub TheTicketLineContentWithTheSubcategoryKeepsTheSubcategoryAlone()
        ' The line content dialog as Préférences opens it (frmTicketLineContent.ShowDialog with the
        ' line's code): Sous-catégorie alone ticked, OK.
        StartTill()
        Dim till As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(Root, "013_SyvozaCaisse", "src", "bin", "Debug", "net48", "caisse.exe"))
        Using dlg As Form = CType(Activator.CreateInstance(till.GetType("Syvoza.Caisse.frmTicketLineContent")), Form), tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    If Not dlg.Visible Then Return
                                    tm.Stop()
                                    ' "Aucun" is unticked first, then the sub-category alone is
                                    ' ticked.
                                    UiScript.Ctl(Of CheckBox)(dlg, "chkAucun").Checked = False
                                    UiScript.Ctl(Of CheckBox)(dlg, "chkScat").Checked = True
                                    UiScript.Click(dlg, "btOK")
                                End Sub
            tm.Start()
            Dim lineContent As Object = dlg
            ' Called late-bound through Object, since the type is only known by reflection. The
            ' empty code is what the dialog gets as the line's content.
            Assert.Equal(DialogResult.OK, CType(lineContent.ShowDialog(""), DialogResult))
            ' One letter a word of the preview: "Sc" would read back as Sous-catégorie and Couleur.
            Assert.Equal("S", CStr(lineContent.ConfigString))
        End Using
    End Sub

    <Fact>
    Public Sub TheInterfaceSavedByThePreferencesStartsTheTillInFrench()
        ' Préférences (013 frmOptions) saves Current; the next start (frmCaisse2) sets "en" for UK,
        ' "it" for Italy, "sr" for Montenegro, "af" for Africa_Extern, French for any other value.
        Dim others() As InterfaceLanguage = {InterfaceLanguage.UK, InterfaceLanguage.Italy, InterfaceLanguage.Montenegro, InterfaceLanguage.Africa_Extern}
        ' Current is none of the four values that start the till in another language, so it starts
        ' it in French.
        Assert.DoesNotContain(InterfaceLanguage.Current, others)
        Assert.NotEqual(InterfaceLanguage.Already_Intanciated_Depending_Of_User, InterfaceLanguage.Current)
        ' The four values differ from one another.
        Assert.Equal(others.Length, others.Distinct.Count)
    End Sub

    <Fact>
    Public Sub TheTimeClockShowsTheSellersOverTheBackgroundAndRecordsTheirClocking()
        StartTill()
        ' Sets the password of the shop's seller used for the time clock.
        Sql(String.Format("UPDATE Vendeur SET [password] = '1111' WHERE nom = 'DUPONT' AND idMag = {0}", Shop))
        ' A new manager, built after the update, so it reads the seller as it now is.
        Syvoza.slCaisse.Defs.gVendeurMgr = New cVendeurMgr()
        ' The time clock only shows when the manager says it is in use.
        Assert.True(Syvoza.slCaisse.Defs.gVendeurMgr.UsePointeuse)
        ' The till's main window (caisse.exe), as its start shows the clock (InitPointeuse).
        Dim till As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(Root, "013_SyvozaCaisse", "src", "bin", "Debug", "net48", "caisse.exe"))
        Using f As Form = CType(Activator.CreateInstance(till.GetType("Syvoza.Caisse.frmCaisse2")), Form)
            ' InitPointeuse is private, so it is called through reflection, as the till's start
            ' calls it.
            f.GetType().GetMethod("InitPointeuse", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
            Dim clock As C1.Win.C1FlexGrid.C1FlexGrid = CType(f.Controls("fgPointeuse"), C1.Win.C1FlexGrid.C1FlexGrid)
            ' Column 1 of the clock's grid holds the seller's first name and last name.
            Assert.Contains("Marie DUPONT", Enumerable.Range(0, clock.Rows.Count).Select(Function(i) CStr(clock(i, 1))))
            ' In WinForms a lower child index is drawn in front, so the clock sits over the
            ' background picture.
            Assert.True(f.Controls.GetChildIndex(clock) < f.Controls.GetChildIndex(f.Controls("BackgroundPicture")))
        End Using
        Dim idVendeur As Integer = CInt(Sql(String.Format("SELECT id FROM Vendeur WHERE nom = 'DUPONT' AND idMag = {0}", Shop)))
        Syvoza.slCaisse.Defs.gVendeurMgr.AddPointage(idVendeur, cVendeurMgr.typePointage.Arrivee)
        ' After an arrival, the seller's status in this shop is Arrivee.
        Assert.Equal(cVendeurMgr.typePointage.Arrivee, Syvoza.slCaisse.Defs.gVendeurMgr.VendeurStatusPointage(idVendeur, Shop))
        Using f As New frmObsPointeuse()
            f.Show()
            ' The list of clockings shows the arrival under the seller's last name.
            Assert.Contains(f.Rows.Rows.Cast(Of DataRow), Function(r) CStr(r("Vendeur")) = "DUPONT" AndAlso CStr(r("Pointage")) = "Arrivée")
        End Using
    End Sub

End Class
