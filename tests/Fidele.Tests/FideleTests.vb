Imports Syvoza.slFidele
Imports Syvoza.slCommun

''' <summary>
''' The loyalty jobs of the back office, through the program's own screens and classes, on a
''' fresh database: create and find a card, merge two cards, import vouchers from a CSV file,
''' send an SMS campaign (stopped by the program's own check), normalise mobile numbers.
''' </summary>
Public Class FideleTests

    ''' <summary>
    ''' Id of the shop returned by TestDb.StartBackOffice; the helpers write it as idMag of every
    ''' card and purchase, and the card-form test expects a new card to carry it too.
    ''' </summary>
    Private ReadOnly shop As Integer

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test: the back office
    ''' is started and ShareFidelInMags is put back to False, so the one test that turns it on
    ''' cannot carry it into the next.
    ''' </summary>
    Public Sub New()
        shop = TestDb.StartBackOffice()
        Syvoza.slCommun.defs.gGlobalOptions.ShareFidelInMags = False
    End Sub

    ''' <summary>
    ''' Inserts a card straight into CarteFidel, bypassing the forms, and returns the new id read
    ''' back with SCOPE_IDENTITY cast to int. A missing mobile is written as SQL NULL rather than as
    ''' a quoted string. The postcode is always 75001, and mobileNorm is not written, so only the
    ''' program's own code fills it.
    ''' </summary>
    Private Function AddCard(nom As String, prenom As String, adr As String, Optional mobile As String = Nothing) As Integer
        ' dateCreation is a smalldatetime: given to the minute, as SQL Server stores it.
        Return CInt(TestDb.Sql(String.Format("INSERT INTO CarteFidel (idMag, nom, prenom, adr, cp, mobile, dateCreation) VALUES ({0}, '{1}', '{2}', '{3}', '75001', {4}, '{5:yyyy-MM-dd HH:mm}'); SELECT CAST(SCOPE_IDENTITY() AS int)",
                                             shop, nom, prenom, adr, If(mobile Is Nothing, "NULL", "'" & mobile & "'"), Now)))
    End Function

    ''' <summary>
    ''' Inserts one purchase line for a card on article 1 in this shop, with montant as both pVente
    ''' and pVendu. InvariantCulture keeps the decimal point a dot, so 20.5 is written as 20.5 and
    ''' not as "20,5", which SQL would read as two values. The flag utilise becomes 1 or 0.
    ''' </summary>
    Private Sub AddPurchase(card As Integer, day As Date, qte As Integer, montant As Decimal, Optional utilise As Boolean = False)
        TestDb.Sql(String.Format(Globalization.CultureInfo.InvariantCulture,
                                 "INSERT INTO CarteFidelDetail (idCarteFidel, dateAchat, idArt, description, quantite, idMag, pVente, pVendu, utilise) VALUES ({0}, '{1:yyyy-MM-dd}', 1, 'ARTICLE', {2}, {3}, {4}, {4}, {5})",
                                 card, day, qte, shop, montant, If(utilise, 1, 0)))
    End Sub

    ' ---- create and find a card (back office: Nouvelle carte, Recherche carte)

    <Fact>
    Public Sub CardCreatedInTheCardFormIsFoundBySearchingItsNumber()
        Dim created As Integer
        ' The screen steps are queued before ShowDialog is called, because the modal call does not
        ' return until the dialog closes.
        Using ui As New UiScript()
            ' The workstation sees one shop: the card is created there without asking.
            ui.OnForm(Of frmClient)(Sub(f)
                                        UiScript.Type(f, "tbNom", "DURAND")
                                        UiScript.Type(f, "tbPrenom", "Alice")
                                        UiScript.Type(f, "tbAdresse", "3 rue des Lilas")
                                        UiScript.Type(f, "tbCodePostal", "69001")
                                        ' The mobile is typed with spaces. The check on mobileNorm
                                        ' below expects the stored normal form with the spaces
                                        ' removed: "06 11 22 33 44" gives "0611223344".
                                        UiScript.Type(f, "tbTelMobile", "06 11 22 33 44")
                                        ' OK must close the dialog with DialogResult.OK, which the
                                        ' assertion on ShowDialog checks.
                                        UiScript.Click(f, "btOK")
                                    End Sub)
            Using frm As New frmClient
                Assert.Equal(DialogResult.OK, frm.ShowDialog())
                ' idClient is read after the dialog has closed but before the Using block disposes
                ' the form.
                created = frm.idClient
            End Using
        End Using
        Assert.True(created > 0)
        Assert.Equal("DURAND", TestDb.Sql("SELECT nom FROM CarteFidel WHERE id = " & created))
        ' The card lands in the test's shop without a shop being picked.
        Assert.Equal(shop, CInt(TestDb.Sql("SELECT idMag FROM CarteFidel WHERE id = " & created)))
        Assert.Equal("0611223344", TestDb.Sql("SELECT mobileNorm FROM CarteFidel WHERE id = " & created))

        ' Filled by the handler on frmFidelInfo through the closure, then checked once every
        ' dialog has closed.
        Dim shownCard As String = Nothing
        Using ui As New UiScript()
            ui.OnForm(Of frmRechFidel)(Sub(f)
                                           ' The number field is a C1TextBox, so its Value is set
                                           ' directly rather than typed.
                                           UiScript.Ctl(Of C1.Win.C1Input.C1TextBox)(f, "tbNum").Value = created
                                           UiScript.Click(f, "btOK")
                                       End Sub) _
              .OnForm(Of frmFidelInfo)(Sub(f)
                                           ' The info form's title and the surname box are joined,
                                           ' so that the number and the name can each be looked
                                           ' for in one string.
                                           shownCard = f.Text & " " & UiScript.Ctl(Of TextBox)(f, "tbNom").Text
                                           UiScript.Click(f, "btOK")
                                       End Sub)
            ' In this test RechFidel runs the search dialog and then the info dialog, both
            ' scripted above. It returns True and exposes the chosen card through CurrentFidelId
            ' and CurrentFidelName.
            Using mgr As New cFidelMgr
                Assert.True(mgr.RechFidel())
                Assert.Equal(created, mgr.CurrentFidelId)
                Assert.Contains("DURAND", mgr.CurrentFidelName)
            End Using
            Assert.True(ui.Done)
        End Using
        Assert.Contains(CStr(created), shownCard)
        Assert.Contains("DURAND", shownCard)
    End Sub

    <Fact>
    Public Sub SearchByNameWithOneMatchShowsThatCard()
        ' Only one card exists, so the partial name "LEBL" has a single match, and the info form
        ' follows the search directly with no list to choose from.
        Dim id As Integer = AddCard("LEBLANC", "Marc", "8 avenue Foch")
        Using ui As New UiScript()
            ui.OnForm(Of frmRechFidel)(Sub(f)
                                           UiScript.Type(f, "tbNom", "LEBL")
                                           UiScript.Click(f, "btOK")
                                       End Sub) _
              .OnForm(Of frmFidelInfo)(Sub(f) UiScript.Click(f, "btOK"))
            Using mgr As New cFidelMgr
                Assert.True(mgr.RechFidel())
                Assert.Equal(id, mgr.CurrentFidelId)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickOnTheHistoryGridOutsideItsRowsDoesNothing()
        ' The card has no purchases, so the fgDetail grid holds only its header row.
        Dim id As Integer = AddCard("FAURE", "Anne", "3 quai Bas")
        Using ui As New UiScript()
            ui.OnForm(Of frmRechFidel)(Sub(f)
                                           UiScript.Ctl(Of C1.Win.C1Input.C1TextBox)(f, "tbNum").Value = id
                                           UiScript.Click(f, "btOK")
                                       End Sub) _
              .OnForm(Of frmFidelInfo)(Sub(f)
                                           ' No purchase: below the header the grid has no row.
                                           Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgDetail")
                                           ' The cursor is placed 10 pixels from the grid's left
                                           ' edge and halfway down its height. That point lies
                                           ' below the header, where there is no data row, when
                                           ' the double-click is raised.
                                           Cursor.Position = fg.PointToScreen(New Drawing.Point(10, fg.Height \ 2))
                                           ' OnDoubleClick is protected, so it is reached by
                                           ' reflection with the NonPublic and Instance flags. The
                                           ' double-click is raised as the grid would raise it.
                                           fg.GetType.GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fg, {EventArgs.Empty})
                                           UiScript.Click(f, "btOK")
                                       End Sub)
            Using mgr As New cFidelMgr
                ' The test passes as long as the double-click throws nothing and the card search
                ' still completes with True.
                Assert.True(mgr.RechFidel())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UnknownCardNumberIsReportedAndTheSearchCanBeCancelled()
        Using ui As New UiScript()
            ui.OnForm(Of frmRechFidel)(Sub(f)
                                           ' The number is not in the fresh database, so the
                                           ' search finds nothing.
                                           UiScript.Ctl(Of C1.Win.C1Input.C1TextBox)(f, "tbNum").Value = 987654
                                           UiScript.Click(f, "btOK")
                                       End Sub) _
              .OnMessage(DialogResult.OK) _
              .OnForm(Of frmRechFidel)(Sub(f) UiScript.Click(f, "btCancel"))
            Using mgr As New cFidelMgr
                ' After Cancel, RechFidel returns False and CurrentFidelId stays at 0.
                Assert.False(mgr.RechFidel())
                Assert.Equal(0, mgr.CurrentFidelId)
            End Using
            ' Single also makes the test fail if more or fewer than one message box was shown.
            Assert.Contains("Aucune carte de fidélité ne correspond", ui.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub SameNameAndAddressTwiceIsRefusedAndTheFormStaysOpen()
        ' The existing card has the same surname, first name and address that the form is about to
        ' be given.
        AddCard("PETIT", "Luc", "1 place du Marché")
        Using ui As New UiScript()
            ' The workstation sees one shop: the card is created there without asking.
            ui.OnForm(Of frmClient)(Sub(f)
                                        UiScript.Type(f, "tbNom", "PETIT")
                                        UiScript.Type(f, "tbPrenom", "Luc")
                                        UiScript.Type(f, "tbAdresse", "1 place du Marché")
                                        ' Clicking OK shows the refusal message, which the
                                        ' OnMessage step answers. The Cancel click is posted with
                                        ' BeginInvoke, so it runs from the message loop after this
                                        ' handler returns, while the form is still open.
                                        UiScript.Click(f, "btOK")
                                        ' The refusal keeps the card form open; the user gives up.
                                        f.BeginInvoke(New MethodInvoker(Sub() UiScript.Click(f, "btCancel")))
                                    End Sub) _
              .OnMessage(DialogResult.OK)
            Using frm As New frmClient
                ' The dialog ends through Cancel, not OK, which shows the refusal kept it open.
                Assert.Equal(DialogResult.Cancel, frm.ShowDialog())
            End Using
            Assert.Single(ui.Messages)
        End Using
        ' Still exactly one PETIT card: the duplicate was not inserted.
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM CarteFidel WHERE nom = 'PETIT'")))
    End Sub

    <Fact>
    Public Sub ChildEditedInACancelledCardIsSavedAndTheCardsFieldsAreNot()
        Dim id As Integer = AddCard("MARTIN", "Sophie", "12 rue Verte")
        ' The card gets one child row, which becomes row 0 of the children grid.
        TestDb.Sql("INSERT INTO CarteFidelEnfant (idFidel, prenom, dateNaissance) VALUES (" & id & ", 'Tom', '01/02/2015')")
        Using ui As New UiScript()
            ui.OnForm(Of frmClient)(Sub(f)
                                        ' The surname change is later dropped by Cancel; the final
                                        ' check expects MARTIN unchanged.
                                        UiScript.Type(f, "tbNom", "MARTINEZ")
                                        Dim g = UiScript.Ctl(Of DataGridView)(f, "dgvEnfants")
                                        ' The first child's prenom cell is made current, the edit
                                        ' is opened with its text selected, the editing control's
                                        ' text is replaced, and EndEdit commits the value to the
                                        ' cell.
                                        g.CurrentCell = g.Rows(0).Cells("prenom")
                                        g.BeginEdit(True)
                                        g.EditingControl.Text = "Théo"
                                        g.EndEdit()
                                        UiScript.Click(f, "btCancel")
                                    End Sub)
            Using frm As New frmClient
                ' The ShowDialog overload taking an id opens the existing card instead of a blank
                ' one.
                Assert.Equal(DialogResult.Cancel, frm.ShowDialog(id))
            End Using
        End Using
        ' The child's new first name reached the database even though the card was cancelled.
        Assert.Equal("Théo", TestDb.Sql("SELECT prenom FROM CarteFidelEnfant WHERE idFidel = " & id))
        Assert.Equal("MARTIN", TestDb.Sql("SELECT nom FROM CarteFidel WHERE id = " & id))
    End Sub

    ' ---- loyalty formula applied when a card is shown (frmFidelInfo through cFidelMgr)

    <Fact>
    Public Sub ShownCardCountsOnlyCurrentPurchasesAndDiscountsTheSaleOnceTheFormulaIsReached()
        ' Formula "1 article bought within 1 month gives 10 %" shared by all shops, 3 articles needed.
        Syvoza.slCommun.defs.gGlobalOptions.ShareFidelInMags = True
        Syvoza.slCommun.defs.gGlobalOptions.FormuleFidel = "1|3|1|0,1"
        ' Finally puts ShareFidelInMags back to False even when an assertion throws.
        Try
            Dim id As Integer = AddCard("MOREAU", "Eve", "5 rue Haute")
            AddPurchase(id, Now.Date.AddDays(-3), 1, 20D)              ' counts
            AddPurchase(id, Now.Date.AddDays(-2), 1, 30D)              ' counts
            AddPurchase(id, Now.Date.AddDays(-1), 1, 99D, True)        ' already used for a discount
            AddPurchase(id, Now.Date.AddMonths(-3), 1, 40D)            ' out of the period

            ' One sale line worth 50 is handed to the manager. It counts towards the formula along
            ' with the card's purchases and takes the discount.
            Dim sale As New SortedList From {{1, New ligneVente(10, "PULL", 1, 50, 50, 0, "")}}
            Using ui As New UiScript()
                ui.OnForm(Of frmRechFidel)(Sub(f)
                                               UiScript.Ctl(Of C1.Win.C1Input.C1TextBox)(f, "tbNum").Value = id
                                               UiScript.Click(f, "btOK")
                                           End Sub) _
                  .OnForm(Of frmFidelInfo)(Sub(f) UiScript.Click(f, "btOK"))
                Using mgr As New cFidelMgr
                    ' The sale is given before the search, so the discount can be applied to its
                    ' line while the card is shown.
                    mgr.SetData(sale)
                    Assert.True(mgr.RechFidel())
                    ' Two purchases are usable, the ones from three and two days ago. One is out
                    ' of the period, the three-month-old one. The purchase already used is in
                    ' neither list.
                    Assert.Equal(2, mgr.lstUtilisables.Count)
                    Assert.Equal(1, mgr.lstDepasses.Count)
                    ' 3 articles reached: 10 % of 20 + 30 + 50, taken on this sale's line.
                    Assert.Equal(10.0, mgr.RemiseFidelite, 2)
                End Using
            End Using
            ' The sale list is read again after the manager is disposed, to see what was written
            ' on its line.
            Dim line As ligneVente = CType(sale(1), ligneVente)
            ' 10 % of 20 + 30 + 50 = 100 gives 10, so the line's price goes from 50 to 40. It is
            ' also flagged as used, so it won't count towards the next discount.
            Assert.Equal(40.0, line.pVendu, 2)
            Assert.True(line.utilise)
        Finally
            Syvoza.slCommun.defs.gGlobalOptions.ShareFidelInMags = False
        End Try
    End Sub

    ' ---- merge two cards (back office: Fusion de cartes)

    Private Shared Sub PickRow(f As Form, gridName As String, cardId As Integer)
        ' Row 0 is the header, so the scan starts at row 1. Column 0 holds the card id, and the
        ' match is selected from column 1. A card missing from the list throws, so a filter
        ' problem stops the test before anything is merged.
        Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, gridName)
        For r As Integer = 1 To fg.Rows.Count - 1
            If CInt(fg(r, 0)) = cardId Then
                fg.Select(r, 1)
                Return
            End If
        Next
        Throw New InvalidOperationException("card " & cardId & " not listed in " & gridName)
    End Sub

    <Fact>
    Public Sub MergedCardGivesItsPurchasesAndTotalsToTheKeptCardAndIsDeleted()
        ' Only the dropped card has a mobile; after the merge the kept card is expected to carry
        ' it.
        Dim dropped As Integer = AddCard("BERNARD", "Paul", "2 rue Basse", "0699887766")
        Dim kept As Integer = AddCard("BERNARD", "Paul", "2 rue Basse bis")
        ' The totals are set so the merge can be checked by sums: 3 + 2 = 5 passes and 100 + 50 =
        ' 150.
        TestDb.Sql("UPDATE CarteFidel SET nbrPassages = 3, totMontant = 100 WHERE id = " & dropped)
        TestDb.Sql("UPDATE CarteFidel SET nbrPassages = 2, totMontant = 50 WHERE id = " & kept)
        AddPurchase(dropped, Now.Date, 2, 60D)
        ' One ticket and one purchase point at the dropped card; both are expected to move to the
        ' kept card.
        TestDb.Sql("INSERT INTO Ticket (idCaisse, idVendeur, montant, idFidel) VALUES (0, 0, 60, " & dropped & ")")

        Using ui As New UiScript()
            ui.OnForm(Of frmMergeFidel)(Sub(f)
                                            ' Filtering on BERNARD lists both cards in both grids.
                                            UiScript.Type(f, "tbFilter", "BERNARD")
                                            UiScript.Click(f, "btFilter")
                                            ' The card picked in fgFidel is merged away and
                                            ' deleted; the card picked in fgFidel2 is kept.
                                            PickRow(f, "fgFidel", dropped)
                                            PickRow(f, "fgFidel2", kept)
                                            UiScript.Click(f, "btMerge")
                                            UiScript.Click(f, "btClose")
                                        End Sub)
            Using frm As New frmMergeFidel
                frm.ShowDialog()
            End Using
            ' The merge ran through without showing any message box.
            Assert.Empty(ui.Messages)
        End Using

        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM CarteFidel WHERE id = " & dropped)))
        Assert.Equal(5, CInt(TestDb.Sql("SELECT nbrPassages FROM CarteFidel WHERE id = " & kept)))
        Assert.Equal(150D, CDec(TestDb.Sql("SELECT totMontant FROM CarteFidel WHERE id = " & kept)))
        Assert.Equal("0699887766", TestDb.Sql("SELECT mobile FROM CarteFidel WHERE id = " & kept))
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM CarteFidelDetail WHERE idCarteFidel = " & kept)))
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM Ticket WHERE idFidel = " & kept)))
    End Sub

    <Fact>
    Public Sub MergingACardWithItselfIsRefused()
        Dim id As Integer = AddCard("SEUL", "Jean", "9 rue Unique")
        ' The form is built before the script, so the OnMessage step can close this very instance
        ' by reference once the refusal is answered.
        Using frm As New frmMergeFidel, ui As New UiScript()
            ui.OnForm(Of frmMergeFidel)(Sub(f)
                                            UiScript.Type(f, "tbFilter", "SEUL")
                                            UiScript.Click(f, "btFilter")
                                            PickRow(f, "fgFidel", id)
                                            ' The same card is picked on both sides.
                                            PickRow(f, "fgFidel2", id)
                                            UiScript.Click(f, "btMerge")
                                        End Sub) _
              .OnMessage(DialogResult.OK, Sub() UiScript.Click(frm, "btClose"))
            frm.ShowDialog()
            Assert.Contains("deux clients différents", ui.Messages.Single())
        End Using
        ' The card still exists after the refused merge.
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM CarteFidel WHERE id = " & id)))
    End Sub

    ' ---- vouchers imported from a CSV file (back office: Import bons d'achat)

    Private Shared Function CsvFile(ParamArray lines() As String) As String
        ' A GUID in "N" format, 32 hex digits with no dashes, gives every call its own file in the
        ' temp folder.
        Dim file As String = Path.Combine(Path.GetTempPath(), "bons-" & Guid.NewGuid.ToString("N") & ".csv")
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    <Fact>
    Public Sub VouchersImportedFromCsvAreStoredWithTheirCardAndCode()
        Dim card As Integer = AddCard("GIRARD", "Léa", "4 rue Neuve")
        ' code;card;label;amount;percent;expiry (yyyyMMdd);minimum purchase
        Dim file As String = CsvFile("code;carte;libelle;montant;pourcentage;expiration;minimum",
                                     "BA0001;" & card & ";Bon anniversaire;15;;20301231;50",
                                     ";" & card & ";Remise fidélité;;20;;0")
        ' This file starts with a header line and is imported with True. The imports in the next
        ' test pass no second argument and have no header. Nothing is returned on success.
        Dim importRes As String = cBonAchatMgr.Import(file, True)
        Assert.Null(importRes)

        ' Both data lines were stored against the card.
        Dim rows = TestDb.Sql("SELECT COUNT(*) FROM BonAchat WHERE idFidelite = " & card)
        Assert.Equal(2, CInt(rows))
        ' The amount, the minimum purchase of 50 and the expiry 20301231 come back as 15, 50 and
        ' 31 December 2030.
        Assert.Equal(15D, CDec(TestDb.Sql("SELECT montant FROM BonAchat WHERE codeBon = 'BA0001'")))
        Assert.Equal(50D, CDec(TestDb.Sql("SELECT montantMin FROM BonAchat WHERE codeBon = 'BA0001'")))
        Assert.Equal(New Date(2030, 12, 31), CDate(TestDb.Sql("SELECT dateExpiration FROM BonAchat WHERE codeBon = 'BA0001'")))
        ' The percentage is stored as a fraction, and a voucher without a code gets one built from its id.
        Assert.Equal(0.2D, CDec(TestDb.Sql("SELECT pourcent FROM BonAchat WHERE label = 'Remise fidélité'")))
        ' The second line had an empty code, yet a code is stored for it.
        Dim code As String = CStr(TestDb.Sql("SELECT codeBon FROM BonAchat WHERE label = 'Remise fidélité'"))
        Assert.False(String.IsNullOrEmpty(code))
        ' Both vouchers count as usable: one expires in 2030 and the other has no expiry.
        Assert.Equal(2, cBonAchatMgr.FidelBonsUtilisables(card).Count)
        Assert.True(cBonAchatMgr.FidelHasBons(card))
    End Sub

    <Fact>
    Public Sub ImportStopsAtTheFirstBadLineAndStoresNothing()
        ' The table is counted first, so the end of the test can check how many rows the three
        ' imports added in total.
        Dim before As Integer = CInt(TestDb.Sql("SELECT COUNT(*) FROM BonAchat"))
        Dim res As String = cBonAchatMgr.Import(CsvFile("OK1;0;Bon;10;;;0", "KO;0;Bon;10;;"))
        Assert.Contains("ligne 2", res)
        Assert.Contains("6 éléments", res)

        ' The amount and the percentage are both empty, and the line is refused.
        res = cBonAchatMgr.Import(CsvFile("NOAMOUNT;0;Bon;;;;0"))
        Assert.Contains("montant ou un pourcentage", res)

        ' The first import of code DOUBLE succeeds; importing the same line again is refused as an
        ' existing code.
        Assert.Null(cBonAchatMgr.Import(CsvFile("DOUBLE;0;Bon;10;;;0")))
        res = cBonAchatMgr.Import(CsvFile("DOUBLE;0;Bon;10;;;0"))
        Assert.Contains("existe déjà avec le code DOUBLE", res)

        Assert.Equal(before + 1, CInt(TestDb.Sql("SELECT COUNT(*) FROM BonAchat")))
    End Sub

    ' ---- automatic voucher rules (back office: Bons d'achat automatiques)

    <Fact>
    Public Sub ClosingTheArticleListOfARuleDeletesTheRuleOnlyOnceConfirmed()
        ' One automatic rule on article 1 for this shop, at 15 percent, labelled Printemps, with
        ' offer and validity both running from today to 30 days ahead.
        TestDb.Sql(String.Format("INSERT INTO BonAchatAutomatique (idArt, idMag, offreDebut, offreFin, pourcentage, validiteDebut, validiteFin, label) VALUES (1, {0}, '{1:yyyy-MM-dd}', '{2:yyyy-MM-dd}', 15, '{1:yyyy-MM-dd}', '{2:yyyy-MM-dd}', 'Printemps')",
                                 shop, Now.Date, Now.Date.AddDays(30)))
        ' The form is created before the script, so the OnMessage step can close it directly.
        Using frm As New frmRechBonAchatAuto, ui As New UiScript()
            ui.OnForm(Of frmRechBonAchatAuto)(Sub(f)
                                                  UiScript.Click(f, "btSearch")
                                                  Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                  ' The loop waits up to 20 seconds for a data row to
                                                  ' appear below the fixed rows. It pumps the message
                                                  ' loop with DoEvents and sleeps 50 ms between
                                                  ' checks.
                                                  Dim until As Date = Date.Now.AddSeconds(20)
                                                  While fg.Rows.Count <= fg.Rows.Fixed AndAlso Date.Now < until
                                                      Application.DoEvents()
                                                      Threading.Thread.Sleep(50)
                                                  End While
                                                  ' The first data row sits at the index equal to the
                                                  ' number of fixed rows.
                                                  fg.Select(fg.Rows.Fixed, 1)
                                                  ' Enter is raised through the grid's protected
                                                  ' OnKeyDown by reflection. It opens the rule's
                                                  ' article list, which the next step cancels. The
                                                  ' question that follows is answered No, and the
                                                  ' search form is then closed.
                                                  fg.GetType.GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fg, {New KeyEventArgs(Keys.Enter)})
                                              End Sub) _
              .OnForm(Of Syvoza.slTools.frmList)(Sub(f) f.DialogResult = DialogResult.Cancel) _
              .OnMessage(DialogResult.No, Sub() frm.Close())
            frm.ShowDialog()
            Assert.True(ui.Done)
        End Using
        ' The rule is still there, because the deletion was not confirmed.
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM BonAchatAutomatique WHERE label = 'Printemps'")))
    End Sub

    ' ---- SMS campaign (the SMS account code comes from the maker's server, out of reach)

    <Fact>
    Public Sub SmsCampaignStopsAtTheProgramsOwnAccountCheck()
        ' A fresh outbox path is put in the environment variable before anything is sent, so the
        ' final check can tell that nothing was written there.
        Dim outbox As String = Path.Combine(Path.GetTempPath(), "fidele-outbox-" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("ESENDEX_OUTBOX", outbox)
        Dim card As Integer = AddCard("ROUX", "Inès", "6 rue du Port", "0622334455")
        TestDb.Sql(String.Format("INSERT INTO BonAchat (codeBon, idFidelite, label, montant, dateCreation, dateExpiration) VALUES ('SMS1', {0}, 'Bon SMS', 10, '{1:yyyy-MM-dd}', '{2:yyyy-MM-dd}')", card, Now.Date.AddDays(-2), Now.Date.AddDays(30)))
        TestDb.Sql("INSERT INTO SMSModele (nom, contenu) VALUES ('Promo', 'Bonjour, -10 % ce week-end')")
        ' As the back office does at start-up: no company code, so no SMS account code.
        Syvoza.slFidele.defs.gSMSCode = Syvoza.slBase.cSyvozaConnector.GetSMSCode()
        ' Without a company code the SMS account code comes back empty.
        Assert.Equal("", Syvoza.slFidele.defs.gSMSCode)

        ' Voucher search (back office command), then "Envoyer SMS" to the customers found: the
        ' template dialog doesn't offer sending.
        Dim sendEnabled As Boolean = True
        Dim noAccountShown As Boolean = False
        Dim found As Integer = 0
        ' The voucher search is opened in Stat mode, the mode the send-SMS path is run from here.
        Using frm As New frmRechBonAchatFidel With {.SelectionMode = frmRechBonAchatFidel.mode.Stat}, ui As New UiScript()
            ui.OnForm(Of frmRechBonAchatFidel)(Sub(f)
                                                   UiScript.Click(f, "btSearch")
                                                   Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                   Dim until As Date = Date.Now.AddSeconds(20)
                                                   While fg.Rows.Count <= fg.Rows.Fixed AndAlso Date.Now < until
                                                       Application.DoEvents()
                                                       Threading.Thread.Sleep(50)
                                                   End While
                                                   ' Data rows are counted without the fixed ones; the
                                                   ' card's voucher must be among them.
                                                   found = fg.Rows.Count - fg.Rows.Fixed
                                                   UiScript.Click(f, "btSendSMS")
                                               End Sub) _
              .OnForm(Of frmSMSModelList)(Sub(f)
                                              ' The send button's state and the no-account label's
                                              ' visibility are read before Cancel closes the
                                              ' template list.
                                              sendEnabled = UiScript.Ctl(Of Button)(f, "btSend").Enabled
                                              noAccountShown = UiScript.Ctl(Of Label)(f, "lblNoAccount").Visible
                                              UiScript.Click(f, "btCancel")
                                          End Sub)
            frm.ShowDialog()
            Assert.True(ui.Done)
        End Using
        Assert.True(found >= 1)
        Assert.False(sendEnabled)
        Assert.True(noAccountShown)

        ' A single SMS is refused the same way, and nothing reaches the outbox.
        Assert.Equal("Code SMS vide. Contactez Syvoza", cSMS.SendSMS("0611223344", "test"))
        ' The outbox directory was never created.
        Assert.False(Directory.Exists(outbox))
        ' No SMS batch was recorded.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM SMSBatch")))
    End Sub

    ' ---- mobile numbers clean-up (back office: Normaliser les mobiles)

    <Fact>
    Public Sub NormalizeMobileFillsTheNormalFormOfCardsCreatedSinceTheDate()
        Dim oldCard As Integer = AddCard("ANCIEN", "Max", "7 rue Vieille", "06.12.34.56.78")
        ' The first card is backdated to 2001, before the date given to NormalizeMobile.
        TestDb.Sql("UPDATE CarteFidel SET dateCreation = '2001-01-01' WHERE id = " & oldCard)
        Dim newCard As Integer = AddCard("NOUVEAU", "Zoé", "7 rue Neuve", "06 12 34 56 79")
        ' Nothing is returned when the normalisation succeeds.
        Assert.Null(cFidelMgr.NormalizeMobile(New Date(2020, 1, 1)))
        ' The card created today gets its mobile without spaces: "06 12 34 56 79" gives
        ' "0612345679".
        Assert.Equal("0612345679", TestDb.Sql("SELECT mobileNorm FROM CarteFidel WHERE id = " & newCard))
        ' The card from 2001 is left with a NULL mobileNorm.
        Assert.Equal(DBNull.Value, TestDb.Sql("SELECT mobileNorm FROM CarteFidel WHERE id = " & oldCard))
    End Sub

    ' ---- extended card search (back office: Fidélité, Recherche étendue)

    ''' <summary>
    ''' Opens the extended card search as the ribbon does and tells whether the observations column
    ''' is shown, after pressing F6 when asked.
    ''' </summary>
    Private Shared Function ObservationsShown(pressF6 As Boolean) As Boolean
        Dim shown As Boolean
        Using ui As New UiScript()
            ui.OnForm(Of Syvoza.Detail.frmFidelRecherche)(Sub(f)
                                                              Dim grid = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                              ' F6 is raised through the form's protected
                                                              ' OnKeyDown by reflection, before the column is
                                                              ' read.
                                                              If pressF6 Then f.GetType.GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.F6)})
                                                              ' The observations column is found by its index in
                                                              ' colDef.
                                                              shown = grid.Cols(Syvoza.Detail.frmFidelRecherche.colDef.obs).Visible
                                                              ' Closing the form ends the ShowDialog below.
                                                              f.Close()
                                                          End Sub)
            Using frm As New Syvoza.Detail.frmFidelRecherche
                frm.ShowDialog()
            End Using
            Assert.True(ui.Done)
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub ObservationsColumnShownWithF6IsShownAgainAtTheNextSearch()
        ' Hidden on first opening, shown once F6 is pressed, and still shown on a later opening
        ' without F6, so the choice carries over from one opening of the form to the next.
        Assert.False(ObservationsShown(False))
        Assert.True(ObservationsShown(True))
        Assert.True(ObservationsShown(False))
    End Sub

End Class
