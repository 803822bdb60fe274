Imports Syvoza.Detail
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slCommun

''' <summary>
''' The back office's own jobs on a fresh database: closing a store for good (its workstations
''' then refuse to start as a till), adding a seller through the sellers screen, and the sellers,
''' deferred sales and discounts of the store chosen in the selector.
''' </summary>
Public Class DetailTests

    Private ReadOnly shop As Integer

    Public Sub New()
        shop = TestDb.StartBackOffice()
        ' The back office's administrator level, whose rights cover the tills and sellers.
        If Not gAccessRights.RightsTable.ContainsKey(AccessLevel.Magasin) Then Syvoza.slCommun.Utils.LoadAccessRights()
        gAccessRights.ChangePassword(AccessLevel.L1, "detail")
        gAccessRights.SetAccess(AccessLevel.L1, UserAccess.GestionCaisse, True)
        gAccessRights.ChangeLevel("detail")
    End Sub

    ''' <summary>What the till reads of its workstation when it starts (cPoste.Initialize, through slCommun's Poste).</summary>
    Private Shared Function TillSeesClosed(idPoste As Integer) As Boolean
        Using ctx As New dcCommunDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            Return ctx.Postes.Single(Function(x) x.id = idPoste).isClosed
        End Using
    End Function

    Private Shared Function AddPoste(description As String, idMag As Integer) As Integer
        Return CInt(TestDb.Sql(String.Format("INSERT INTO Poste (description, idMag) VALUES ('{0}', {1}); SELECT CAST(SCOPE_IDENTITY() AS int)", description, idMag)))
    End Function

    <Fact>
    Public Sub CloseMag_ClosesOnlyTheStoresWorkstations_WhichTheTillThenRefuses()
        Dim other As Integer = TestDb.AddFournMag("AUTRE MAGASIN", 2)
        Dim caisse1 = AddPoste("CAISSE 1", shop)
        Dim caisse2 = AddPoste("CAISSE 2", shop)
        Dim ailleurs = AddPoste("CAISSE AILLEURS", other)

        Assert.Equal(2, frmDetail.CloseMagPostes(shop))

        ' The till's start-up check (MyPoste.IsClosed) now refuses both, and only them.
        Assert.True(TillSeesClosed(caisse1))
        Assert.True(TillSeesClosed(caisse2))
        Assert.False(TillSeesClosed(ailleurs))
        ' Already closed: nothing left to close.
        Assert.Equal(0, frmDetail.CloseMagPostes(shop))
    End Sub

    <Fact>
    Public Sub Sellers_AddOne_IsSavedActiveInTheStore_AndListed()
        Dim listed As Integer = -1
        Using ui As New UiScript
            ui.OnForm(Of frmVendeursDet)(Sub(f)
                                            UiScript.Click(f, "btAddVendeur")
                                            listed = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult").Rows.Count
                                            f.Close()
                                        End Sub) _
              .OnForm(Of frmVendeurEditDet)(Sub(f)
                                               UiScript.Type(f, "tbNom", "DUPONT")
                                               UiScript.Type(f, "tbPrenom", "Marie")
                                               UiScript.Ctl(Of ComboBox)(f, "cbMag").SelectedValue = shop
                                               UiScript.Click(f, "btOK")
                                           End Sub)
            Using frm As New frmVendeursDet
                frm.ShowDialog()
            End Using
        End Using
        Assert.Equal(1, CInt(TestDb.Sql(String.Format("SELECT COUNT(*) FROM Vendeur WHERE nom = 'DUPONT' AND prenom = 'Marie' AND actif = 1 AND idMag = {0}", shop))))
        Assert.True(listed > 1)
    End Sub

    ''' <summary>
    ''' Runs body with a second store, MAGASIN NORD, seen by the workstation beside the test store and
    ''' chosen alone in the store selector; the workstation sees only the test store again afterwards.
    ''' </summary>
    Private Shared nordId As Integer

    Private Shared Sub WithNordChosen(body As Action(Of Integer))
        If nordId = 0 Then nordId = TestDb.AddFournMag("MAGASIN NORD", 2)
        TestDb.Sql(String.Format("INSERT INTO magView (idPoste, idMag) VALUES ({0}, {1})", MyPoste.PosteId, nordId))
        Try
            Syvoza.slCommun.defs.gMagSelector = New cMagSel()
            Syvoza.slCommun.defs.gMagSelector.MonoSelection = nordId
            body(nordId)
        Finally
            TestDb.Sql("DELETE FROM magView WHERE idMag = " & nordId)
            Syvoza.slCommun.defs.gMagSelector = New cMagSel()
        End Try
    End Sub

    ''' <summary>Sellers (cmd_Vendeurs) with MAGASIN NORD chosen: its seller only; "Tous les magasins": both.</summary>
    <Fact>
    Public Sub Sellers_OfTheChosenStoreAreListed()
        WithNordChosen(
            Sub(nord)
                TestDb.Sql(String.Format("INSERT INTO Vendeur (nom, idMag, actif) VALUES ('NORDIN', {0}, 1)", nord))
                TestDb.Sql(String.Format("INSERT INTO Vendeur (nom, idMag, actif) VALUES ('TESTEUR', {0}, 1)", shop))
                Dim chosen As New List(Of String), all As New List(Of String)
                Using ui As New UiScript
                    ui.OnForm(Of frmVendeursDet)(Sub(f)
                                                    Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                    UiScript.Click(f, "btSearch")
                                                    chosen.AddRange(Enumerable.Range(1, fg.Rows.Count - 1).Select(Function(r) CStr(fg(r, 1))))
                                                    UiScript.Ctl(Of CheckBox)(f, "chkMultiMag").Checked = True
                                                    UiScript.Click(f, "btSearch")
                                                    all.AddRange(Enumerable.Range(1, fg.Rows.Count - 1).Select(Function(r) CStr(fg(r, 1))))
                                                    f.Close()
                                                End Sub)
                    Using frm As New frmVendeursDet
                        frm.ShowDialog()
                    End Using
                    If ui.Failure IsNot Nothing Then Throw ui.Failure
                End Using
                Assert.Equal({"NORDIN"}, chosen.ToArray())
                Assert.Contains("NORDIN", all)
                Assert.Contains("TESTEUR", all)
            End Sub)
    End Sub

    ''' <summary>Deferred sales (cmd_CaisseVentesDiff) from the back office: those of the chosen store.</summary>
    <Fact>
    Public Sub DeferredSales_OfTheChosenStoreAreListed()
        WithNordChosen(
            Sub(nord)
                TestDb.Sql(String.Format("INSERT INTO VenteDiff (idMag, nomClient) VALUES ({0}, 'CLIENT NORD')", nord))
                TestDb.Sql(String.Format("INSERT INTO VenteDiff (idMag, nomClient) VALUES ({0}, 'CLIENT TEST')", shop))
                Dim clients As New List(Of String)
                Using ui As New UiScript
                    ui.OnForm(Of Syvoza.slCaisse.frmVentesDiff)(Sub(f)
                                                                   clients.AddRange(f.Rows.AsEnumerable().Select(Function(r) CStr(r("Client"))))
                                                                   f.Close()
                                                               End Sub)
                    Using frm As New Syvoza.slCaisse.frmVentesDiff
                        frm.ShowDialog()
                    End Using
                    If ui.Failure IsNot Nothing Then Throw ui.Failure
                End Using
                Assert.Equal({"CLIENT NORD"}, clients.ToArray())
            End Sub)
    End Sub

    ''' <summary>
    ''' Discounts (cmd_CaisseRemises) of the chosen store: 2 sold at 60 and 3 at 50 less a discount of
    ''' 30, stored as the till stores its lines (pVente the line's amount), give a turnover of 240; the
    ''' sale of the other store and the cancelled ticket are left out.
    ''' </summary>
    <Fact>
    Public Sub Discounts_TotalTheTurnoverOfTheChosenStore()
        gAccessRights.SetAccess(AccessLevel.L1, UserAccess.iCA, True)
        WithNordChosen(
            Sub(nord)
                ' Store, ticket option, then quantity, amount and discount of each line.
                For Each t In {({nord, 0, 2, 120, 0, 3, 120, 30}), ({nord, 2, 1, 99, 0}), ({shop, 0, 1, 500, 0})}
                    Dim caisse As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Caisse (idMag, [date]) VALUES ({0}, '2033-02-01'); SELECT CAST(SCOPE_IDENTITY() AS int)", t(0))))
                    Dim ticket As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Ticket (idCaisse, optionTicket, heure) VALUES ({0}, {1}, '2033-02-01 11:00'); SELECT CAST(SCOPE_IDENTITY() AS int)", caisse, t(1))))
                    For i As Integer = 2 To t.Length - 1 Step 3
                        TestDb.Sql(String.Format("INSERT INTO TicketLigne (idTicket, quantite, pVente, remise) VALUES ({0}, {1}, {2}, {3})", ticket, t(i), t(i + 1), t(i + 2)))
                    Next
                Next
                Dim totCA As String = Nothing, vendu As Decimal
                Using ui As New UiScript
                    ui.OnForm(Of frmRemises)(Sub(f)
                                                UiScript.Ctl(Of ucDateRange)(f, "ucDateSel").InitValues(#2/1/2033#, #2/1/2033#)
                                                UiScript.Click(f, "btSearch")
                                                totCA = UiScript.Ctl(Of Label)(f, "lblTotCA").Text
                                                vendu = CDec(UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")(1, 2))
                                                f.Close()
                                            End Sub)
                    Using frm As New frmRemises
                        frm.ShowDialog()
                    End Using
                    If ui.Failure IsNot Nothing Then Throw ui.Failure
                End Using
                Assert.Equal(240D.ToString("C"), totCA)
                Assert.Equal(120D, vendu)
            End Sub)
    End Sub

    ''' <summary>
    ''' Restocking (cmd_CaisseReassort) of the chosen store on 01/03: its article sold 2 at 10:30 and
    ''' 1 at 16:00 (4 left in stock, bought 15,00), a line without article, and sales left out (a
    ''' cancelled ticket, the next day, the other store). From 10:00 to 12:00 only the 2; without
    ''' the hours again, the whole day.
    ''' </summary>
    <Fact>
    Public Sub Restocking_ListsTheTillSalesOfThePeriodWithTheirStock()
        ' The workstation's options and the model image viewer, as frmDetail sets them at its start.
        Syvoza.slCommun.defs.gAdminOptMgr = New cDetailAdminOptMgr(MyPoste.PosteId)
        Syvoza.slBaseGrid.defs.gImageViewer = New Syvoza.slBaseGrid.cModelImageViewer()
        WithNordChosen(
            Sub(nord)
                Dim sc As Integer = CInt(TestDb.Sql("INSERT INTO Categorie (nom) VALUES ('ROBES'); INSERT INTO SousCategorie (nom, idCat) VALUES ('LONGUES', SCOPE_IDENTITY()); SELECT CAST(SCOPE_IDENTITY() AS int)"))
                Dim fourn As Integer = TestDb.AddFournMag("FOURN REASSORT", 1)
                Dim model As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Model (nom, idSCat, idFourn) VALUES ('ROBE R', {0}, {1}); SELECT CAST(SCOPE_IDENTITY() AS int)", sc, fourn)))
                Dim art As Long = CLng(TestDb.Sql(String.Format("INSERT INTO couleur (nom) VALUES ('ROUGE'); INSERT INTO Article (idMod, idCoul) VALUES ({0}, SCOPE_IDENTITY()); SELECT CAST(SCOPE_IDENTITY() AS bigint)", model)))
                TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite) VALUES ({0}, {1}, 4)", art, nord))
                ' Store, ticket time, ticket option, then article and quantity of each line.
                For Each t In {({nord, "2033-03-01 10:30", 0, art, 2, 0, 1}), ({nord, "2033-03-01 16:00", 0, art, 1}), ({nord, "2033-03-01 11:00", 2, art, 5}),
                               ({nord, "2033-03-02 09:00", 0, art, 9}), ({shop, "2033-03-01 10:30", 0, art, 7})}
                    Dim caisse As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Caisse (idMag, [date]) VALUES ({0}, '{1}'); SELECT CAST(SCOPE_IDENTITY() AS int)", t(0), Left(CStr(t(1)), 10))))
                    Dim ticket As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Ticket (idCaisse, optionTicket, heure) VALUES ({0}, {1}, '{2}'); SELECT CAST(SCOPE_IDENTITY() AS int)", caisse, t(2), t(1))))
                    For i As Integer = 3 To t.Length - 1 Step 2
                        TestDb.Sql(String.Format("INSERT INTO TicketLigne (idTicket, idArticle, quantite, pAchat) VALUES ({0}, {1}, {2}, 15)", ticket, t(i), t(i + 1)))
                    Next
                Next
                ' Category, quantity, stock and purchase value of each line listed.
                Dim hours As String() = Nothing, day As String() = Nothing
                ' A French shop's dates, as the period is stored (SetDateFilter takes them as text).
                Dim culture = Threading.Thread.CurrentThread.CurrentCulture
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
                Try
                    Using ui As New UiScript
                        ui.OnForm(Of frmReassort)(Sub(f)
                                                     Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                     Dim listed = Function() Enumerable.Range(fg.Rows.Fixed, fg.Rows.Count - fg.Rows.Fixed).Where(Function(r) fg(r, 5) IsNot Nothing) _
                                                                      .Select(Function(r) String.Format("{0} {1:0} {2:0} {3:0}", fg(r, 5), fg(r, 12), fg(r, 13), fg(r, 15))).OrderBy(Function(x) x).ToArray()
                                                     UiScript.Ctl(Of ucDateRange)(f, "UcDateRange1").InitValues(#3/1/2033#, #3/1/2033#)
                                                     UiScript.Ctl(Of CheckBox)(f, "chkFilterTime").Checked = True
                                                     UiScript.Ctl(Of DateTimePicker)(f, "dtFrom").Value = #3/1/2033 10:00:00 AM#
                                                     UiScript.Ctl(Of DateTimePicker)(f, "dtTo").Value = #3/1/2033 12:00:00 PM#
                                                     UiScript.Click(f, "btSearch")
                                                     hours = listed()
                                                     UiScript.Ctl(Of CheckBox)(f, "chkFilterTime").Checked = False
                                                     UiScript.Click(f, "btSearch")
                                                     day = listed()
                                                     f.Close()
                                                 End Sub)
                        Using frm As New frmReassort
                            frm.ShowDialog()
                        End Using
                        If ui.Failure IsNot Nothing Then Throw ui.Failure
                    End Using
                Finally
                    Threading.Thread.CurrentThread.CurrentCulture = culture
                End Try
                Assert.Equal({"DIVERS 1  ", "ROBES 2 4 30"}, hours)
                Assert.Equal({"DIVERS 1  ", "ROBES 3 4 45"}, day)
            End Sub)
    End Sub

    <Fact>
    Public Sub SellerEdit_WithoutName_IsRefused()
        Dim v As New ECaisse.Vendeur
        Dim result As DialogResult
        Using ui As New UiScript
            ui.OnForm(Of frmVendeurEditDet)(Sub(f) UiScript.Click(f, "btOK")) _
              .OnMessage(DialogResult.OK, Sub() UiScript.Click(Application.OpenForms.OfType(Of frmVendeurEditDet).First, "btCancel"))
            Using frm As New frmVendeurEditDet
                result = frm.ShowDialog(v)
            End Using
            Assert.Contains("nom du vendeur est obligatoire", String.Join(" ", ui.Messages))
        End Using
        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal("", v.nom)
    End Sub

    ''' <summary>
    ''' Réassort of MAGASIN NORD, which holds 20 of an article bought 12,50 at an average price of
    ''' 11,00 and sold 3 of it on 2034-04-01, the test store sending (or sender): button pressed after
    ''' the search, the pricing of frmReassortRetro (a margin in percent when given), the entry screen's
    ''' OK, then what follows it (more). Returns the article.
    ''' </summary>
    Private Function Restock(nord As Integer, button As String, marge As Decimal?, Optional more As Action(Of UiScript) = Nothing, Optional sender As Integer = 0) As Long
        ' The workstation's name, which the log rows take, as frmDetail's start reads it.
        MyPoste.posteInfo.m_posteName = "Détail"
        Syvoza.slCommun.defs.gAdminOptMgr = New cDetailAdminOptMgr(MyPoste.PosteId)
        Syvoza.slBaseGrid.defs.gImageViewer = New Syvoza.slBaseGrid.cModelImageViewer()
        Dim model As Integer = CInt(TestDb.Sql("INSERT INTO Model (nom, PA, PV) VALUES ('ROBE RETRO', 12.5, 30); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim art As Long = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod, dernierPA) VALUES ({0}, 12.5); SELECT CAST(SCOPE_IDENTITY() AS bigint)", model)))
        TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy) VALUES ({0}, {1}, 10, 12.5)", art, shop))
        TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, quantite, prixAchatMoy) VALUES ({0}, {1}, 20, 11)", art, nord))
        Dim caisse As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Caisse (idMag, [date]) VALUES ({0}, '2034-04-01'); SELECT CAST(SCOPE_IDENTITY() AS int)", nord)))
        Dim ticket As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Ticket (idCaisse, optionTicket, heure) VALUES ({0}, 0, '2034-04-01 10:30'); SELECT CAST(SCOPE_IDENTITY() AS int)", caisse)))
        TestDb.Sql(String.Format("INSERT INTO TicketLigne (idTicket, idArticle, quantite, pAchat) VALUES ({0}, {1}, 3, 12.5)", ticket, art))
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            Using ui As New UiScript
                ui.OnForm(Of frmReassort)(Sub(f)
                                             UiScript.Ctl(Of ucDateRange)(f, "UcDateRange1").InitValues(#4/1/2034#, #4/1/2034#)
                                             UiScript.Click(f, "btSearch")
                                             UiScript.Click(f, button)
                                             f.Close()
                                         End Sub) _
                  .OnForm(Of Syvoza.slBons.frmReassortRetro)(Sub(f)
                                                                If marge.HasValue Then
                                                                    UiScript.Ctl(Of RadioButton)(f, "rbMarge").Checked = True
                                                                    UiScript.Ctl(Of C1.Win.C1Input.C1NumericEdit)(f, "tbMarge").Value = marge.Value
                                                                End If
                                                                UiScript.Click(f, "btOK")
                                                            End Sub) _
                  .OnForm(Of Syvoza.slBons.frmSaisieCB)(Sub(f)
                                                           UiScript.Ctl(Of ComboBox)(f, "cbMag").SelectedValue = If(sender = 0, shop, sender)
                                                           UiScript.Click(f, "btOK")
                                                       End Sub)
                If more IsNot Nothing Then more(ui)
                Using frm As New frmReassort
                    frm.ShowDialog()
                End Using
                If ui.Failure IsNot Nothing Then Throw ui.Failure
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Return art
    End Function

    ''' <summary>Réassort, "Créer une rétrocession" with a 15 % margin: the note is priced 12,50 x 1,15, the sender's price beside it.</summary>
    <Fact>
    Public Sub Restocking_TransferWithMargin_IsPricedWithIt()
        WithNordChosen(
            Sub(nord)
                Dim art = Restock(nord, "btCreateRetro", 15D, Sub(ui) ui.OnForm(Of Syvoza.slBons.frmDetailBLInterne)(Sub(f) UiScript.Click(f, "btOK")))
                Assert.Equal(14.38D, CDec(TestDb.Sql("SELECT prixAchat FROM LigneLivr WHERE idArt = " & art)))
                Assert.Equal(12.5D, CDec(TestDb.Sql("SELECT prixAchatExp FROM LigneLivr WHERE idArt = " & art)))
            End Sub)
    End Sub

    ''' <summary>
    ''' Réassort, "Créer une rétrocession" at the sender's price: NORD's average price is weighted with
    ''' the 3 received, the sender's stays; sent by NORD itself, no stock moves and its average stays.
    ''' </summary>
    <Theory>
    <InlineData(False, 11.2, 23)>
    <InlineData(True, 11.0, 20)>
    Public Sub Restocking_Transfer_WeightsTheReceiversAveragePrice(fromItself As Boolean, average As Double, stock As Integer)
        WithNordChosen(
            Sub(nord)
                Dim art = Restock(nord, "btCreateRetro", Nothing, Sub(ui) ui.OnForm(Of Syvoza.slBons.frmDetailBLInterne)(Sub(f) UiScript.Click(f, "btOK")), If(fromItself, nord, 0))
                Assert.Equal(CDec(average), CDec(TestDb.Sql(String.Format("SELECT prixAchatMoy FROM StockMag WHERE idArt = {0} AND idMag = {1}", art, nord))))
                Assert.Equal(stock, CInt(TestDb.Sql(String.Format("SELECT quantite FROM StockMag WHERE idArt = {0} AND idMag = {1}", art, nord))))
                Assert.Equal(12.5D, CDec(TestDb.Sql(String.Format("SELECT prixAchatMoy FROM StockMag WHERE idArt = {0} AND idMag = {1}", art, shop))))
            End Sub)
    End Sub

    ''' <summary>Réassort, "Créer une commande interne": the order takes the sender's next internal order number and its log row.</summary>
    <Fact>
    Public Sub Restocking_InternalOrder_IsNumberedAndLogged()
        WithNordChosen(
            Sub(nord)
                Dim art = Restock(nord, "btCreateCommandeInterne", Nothing)
                Dim idCom = CInt(TestDb.Sql("SELECT idCom FROM LigneCommande WHERE idArt = " & art))
                Dim numero = CInt(TestDb.Sql("SELECT numero FROM Commande WHERE id = " & idCom))
                Assert.Equal(numero + 1, CInt(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.CommandeInterne, shop)))
                Assert.Equal(1, CInt(TestDb.Sql(String.Format("SELECT COUNT(*) FROM [Log] WHERE idInterne = {0} AND typeOp = {1} AND operation LIKE '%N°{2}'", idCom, CInt(TypeOperation.BC), numero))))
            End Sub)
    End Sub
    ''' <summary>Loyalty search with birthdays from 15/12 to 15/01: the cards born on 20 December and 10 January.</summary>
    <Fact>
    Public Sub FidelSearch_BirthdaysOverTheNewYear_AreListed()
        For Each c In {"NOEL|1220", "JANVIER|110", "JUIN|615"}
            TestDb.Sql(String.Format("INSERT INTO CarteFidel (idMag, nom, prenom, adr, cp, dateCreation, moisNaiss) VALUES ({0}, '{1}', 'Anne', '1 rue Haute', '75001', GETDATE(), {2})", shop, c.Split("|"c)(0), c.Split("|"c)(1)))
        Next
        Dim listed As New List(Of String)
        Using ui As New UiScript
            ui.OnForm(Of frmFidelRecherche)(Sub(f)
                                                UiScript.Ctl(Of CheckBox)(f, "chkAnniv").Checked = True
                                                UiScript.Click(f, "btSearch")
                                                Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                listed.AddRange(Enumerable.Range(1, fg.Rows.Count - 1).Select(Function(r) CStr(fg(r, frmFidelRecherche.colDef.nom))))
                                                f.Close()
                                            End Sub) _
              .OnForm(Of frmEnterDates)(Sub(f)
                                           f.StartDate = New Date(2026, 12, 15)
                                           f.EndDate = New Date(2026, 1, 15)
                                           UiScript.Click(f, "btOK")
                                       End Sub)
            Using frm As New frmFidelRecherche
                frm.ShowDialog()
            End Using
            If ui.Failure IsNot Nothing Then Throw ui.Failure
        End Using
        Assert.Contains("NOEL", listed)
        Assert.Contains("JANVIER", listed)
        Assert.DoesNotContain("JUIN", listed)
    End Sub

End Class
