Imports Syvoza.slBase
Imports Syvoza.slBons

''' <summary>
''' The supplier document jobs of the back office, opened as the ribbon commands open them
''' (Detail.MDI.vb cmd_SaisieCommandeModele, cmd_SaisieLivrBC) and driven as a user would.
''' </summary>
Public Class BonsTests

    Private Shared fourn As Integer
    Private Shared idArt As Long
    Private Const Code As String = "2000000000011"

    Public Sub New()
        TestDb.StartBackOffice()
        If fourn = 0 Then
            fourn = TestDb.AddFournMag("FOURN BONS", 1)
            Dim idMod = CInt(TestDb.Sql(String.Format("INSERT INTO Model (nom, idFourn, visible, PA, PV) VALUES ('MODELE BONS', {0}, 1, 4, 10); SELECT CAST(SCOPE_IDENTITY() AS int)", fourn)))
            idArt = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod, codeB_EAN, designation, dernierPA, visible) VALUES ({0}, '{1}', 'ARTICLE BONS', 4, 1); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod, Code)))
        End If
    End Sub

    Private Shared Function Stock() As Decimal
        Return Stock(TestDb.ShopA)
    End Function

    Private Shared Function Stock(idMag As Integer) As Decimal
        Return CDec(If(TestDb.Sql(String.Format("SELECT quantite FROM StockMag WHERE idArt = {0} AND idMag = {1}", idArt, idMag)), 0D))
    End Function

    ''' <summary>Enters a document of qte articles from shop A to shop B on the entry grid, as the ribbon command of typeBon does.</summary>
    Private Shared Sub EnterAToB(typeBon As TypeBon, qte As Decimal)
        Dim res As DialogResult
        Using ui As New UiScript()
            ui.OnForm(Of frmCommande)(Sub(f)
                                          UiScript.Ctl(Of ComboBox)(f, "cbMag").SelectedValue = TestDb.ShopA
                                          UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = TestDb.ShopB
                                          Assert.True(f.AddLigne(Code, qte, 4D))
                                          UiScript.Click(f, "btValidTout")
                                      End Sub)
            Using frm As New frmCommande
                res = frm.ShowDialog(typeBon)
            End Using
        End Using
        Assert.Equal(DialogResult.OK, res)
    End Sub

    ''' <summary>
    ''' The ids the search screen T lists (column idCol), the row of idBon checked; act (when
    ''' given) then runs on the screen and its question is answered Yes.
    ''' </summary>
    Private Shared Function Search(Of T As {frmRechBon, New})(idCol As Integer, idBon As Integer, Optional act As Action(Of T) = Nothing) As List(Of Integer)
        Dim ids As New List(Of Integer)
        Using ui As New UiScript()
            ui.OnForm(Of T)(Sub(f)
                                UiScript.Click(f, "btSearch")
                                Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                For r = fg.Rows.Fixed To fg.Rows.Count - 1
                                    If fg.Rows(r).IsNode OrElse fg(r, idCol) Is Nothing Then Continue For
                                    ids.Add(CInt(fg(r, idCol)))
                                    If ids.Last() = idBon Then fg(r, 0) = True
                                Next
                                If act Is Nothing Then f.Close() Else act(f)
                            End Sub)
            If act IsNot Nothing Then ui.OnMessage(DialogResult.Yes, Sub() Application.OpenForms.OfType(Of T).Single().Close())
            Using frm As New T
                frm.ShowDialog()
            End Using
        End Using
        Return ids
    End Function

    ''' <summary>The transfer search of cmd_ConsBLInterne.</summary>
    Private Shared Function SearchTransfers(idBL As Integer, Optional act As Action(Of frmRechBLInterne) = Nothing) As List(Of Integer)
        Return Search(Of frmRechBLInterne)(frmRechBL.colDefBL.id, idBL, act)
    End Function

    ''' <summary>Enters a supplier order of qte articles in shop A as cmd_SaisieCommandeModele does; returns its id.</summary>
    Private Shared Function EnterOrder(qte As Decimal) As Integer
        Dim res As DialogResult
        Using ui As New UiScript()
            ui.OnForm(Of frmCommande)(Sub(f)
                                          UiScript.Ctl(Of ComboBox)(f, "cbMag").SelectedValue = TestDb.ShopA
                                          UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = fourn
                                          Assert.True(f.AddLigne(Code, qte, 4D))
                                          UiScript.Click(f, "btValidTout")
                                      End Sub)
            Using frm As New frmCommande
                res = frm.ShowDialog(TypeBon.bcFournisseur)
            End Using
        End Using
        Assert.Equal(DialogResult.OK, res)
        Return CInt(TestDb.Sql("SELECT MAX(id) FROM Commande WHERE idFourn = " & fourn))
    End Function

    ''' <summary>Receives an order as cmd_SaisieLivrBC does; the delivery note's screen is answered with the button given.</summary>
    Private Shared Function Receive(idCom As Integer, button As String) As Boolean
        Dim ok As Boolean
        Using ui As New UiScript()
            ui.OnForm(Of frmDetailBL)(Sub(f) UiScript.Click(f, button))
            Using frm As New frmRechBC
                frm.SetModeSaisie()
                ok = frm.LivrerCommande(idCom)
            End Using
        End Using
        Return ok
    End Function

    <Fact>
    Public Sub SupplierOrderReceivedAsDeliveryNoteRaisesTheStock()
        Dim before = Stock()
        Dim idCom = EnterOrder(6D)
        Assert.Equal(6D, CDec(TestDb.Sql("SELECT SUM(quantite) FROM LigneCommande WHERE idCom = " & idCom)))
        Assert.Equal(before, Stock())

        Assert.True(Receive(idCom, "btOK"))

        Assert.Equal(before + 6D, Stock())
        Assert.Equal(6D, CDec(TestDb.Sql("SELECT SUM(qttLivree) FROM LigneCommande WHERE idCom = " & idCom)))
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM LivraisonRetour WHERE tempo = 1 AND idCom = " & idCom)))
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM LivraisonRetour WHERE idCom = " & idCom)))
        ' Nothing is left to deliver: a second reception makes no note.
        Using ui As New UiScript()
            ui.OnMessage(DialogResult.OK)
            Using frm As New frmRechBC
                Assert.False(frm.LivrerCommande(idCom))
            End Using
            Assert.Contains("plus rien à livrer", ui.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ReceptionClosedWithoutValidationLeavesStockAndOrderUntouched()
        Dim idCom = EnterOrder(3D)
        Dim before = Stock()

        Assert.False(Receive(idCom, "btClose"))

        Assert.Equal(before, Stock())
        Assert.Equal(0D, CDec(TestDb.Sql("SELECT SUM(qttLivree) FROM LigneCommande WHERE idCom = " & idCom)))
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM LivraisonRetour WHERE idCom = " & idCom)))
    End Sub

    <Fact>
    Public Sub DeliveryFromACodeFileRaisesTheStockAndReportsUnknownCodes()
        Dim before = Stock()
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllLines(file, {Code & ";2", "9999999999999;1", Code & ";1"})
        Dim info As String = Nothing
        Dim res As DialogResult
        Using ui As New UiScript()
            ui.OnForm(Of frmSaisieCB)(Sub(f)
                                          info = UiScript.Ctl(Of Label)(f, "lblInfo").Text
                                          UiScript.Ctl(Of ComboBox)(f, "cbMag").SelectedValue = TestDb.ShopA
                                          UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = fourn
                                          UiScript.Click(f, "btOK")
                                      End Sub)
            ui.OnForm(Of frmDetailBL)(Sub(f) UiScript.Click(f, "btOK"))
            Using frm As New frmSaisieCB
                frm.CodeFileName = file
                res = frm.ShowDialog(TypeBon.blFournisseurFromLivraison)
            End Using
        End Using
        IO.File.Delete(file)
        Assert.Equal(DialogResult.OK, res)
        Assert.Contains("1 code(s) inconnu(s)", info)
        Assert.Equal(before + 3D, Stock())
    End Sub

    <Fact>
    Public Sub InternalOrderDeliveredMovesTheStockFromOneStoreToTheOtherAndIsFoundAgain()
        ' Shop A sends what shop B ordered (cmd_SaisieCommandeRetroManuel, then cmd_SaisieRetroBCI).
        Dim beforeA = Stock(TestDb.ShopA), beforeB = Stock(TestDb.ShopB)
        EnterAToB(TypeBon.rtFournisseurFromBcI, 4D)
        Dim idCom = CInt(TestDb.Sql("SELECT MAX(id) FROM Commande WHERE idFourn = " & TestDb.ShopB))
        Assert.Equal(beforeA, Stock(TestDb.ShopA))

        Dim delivered As Boolean
        Using ui As New UiScript()
            ui.OnForm(Of frmDetailBLInterne)(Sub(f) UiScript.Click(f, "btOK"))
            Using frm As New frmRechBCInterne
                frm.SetModeSaisie()
                delivered = frm.LivrerCommande(idCom)
            End Using
        End Using

        Assert.True(delivered)
        Assert.Equal(beforeA - 4D, Stock(TestDb.ShopA))
        Assert.Equal(beforeB + 4D, Stock(TestDb.ShopB))
        ' The order is delivered in full.
        Assert.Equal(4D, CDec(TestDb.Sql("SELECT SUM(qttLivree) FROM LigneCommande WHERE idCom = " & idCom)))
        Assert.Equal(2, CInt(TestDb.Sql("SELECT etat FROM Commande WHERE id = " & idCom)))
        Dim idBL = CInt(TestDb.Sql("SELECT id FROM LivraisonRetour WHERE idCom = " & idCom))
        Assert.Equal(CInt(TypeBonLivraison.Retrocession), CInt(TestDb.Sql("SELECT type FROM LivraisonRetour WHERE id = " & idBL)))
        ' Numbered in the transfers' sequence of the sender, not with the order's number.
        Dim numero = CInt(TestDb.Sql("SELECT numero FROM LivraisonRetour WHERE id = " & idBL))
        Assert.Equal(numero + 1, CInt(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Retrocession, TestDb.ShopA)))
        Assert.Contains(idBL, SearchTransfers(idBL))
    End Sub

    <Fact>
    Public Sub TransferDeletedFromItsSearchGivesTheStockBackToBothStores()
        ' A transfer entered directly (cmd_SaisieRetroManuel) moves the stock at once.
        Dim beforeA = Stock(TestDb.ShopA), beforeB = Stock(TestDb.ShopB)
        EnterAToB(TypeBon.rtInterne, 2D)
        Dim idBL = CInt(TestDb.Sql(String.Format("SELECT MAX(id) FROM LivraisonRetour WHERE type = 3 AND idMag = {0} AND idFourn = {1}", TestDb.ShopA, TestDb.ShopB)))
        Assert.Equal(beforeA - 2D, Stock(TestDb.ShopA))
        Assert.Equal(beforeB + 2D, Stock(TestDb.ShopB))
        ' Its search shows a balance; a search that then finds nothing shows none, not the previous one.
        Using ui As New UiScript()
            ui.OnForm(Of frmRechBLInterne)(Sub(f)
                                               Dim solde = Function() CDec(UiScript.Ctl(Of C1.Win.C1Input.C1Label)(f, "lblSolde").Value)
                                               UiScript.Click(f, "btSearch")
                                               Assert.NotEqual(0D, solde())
                                               UiScript.Type(f, "tbObs", "none such")
                                               UiScript.Click(f, "btSearch")
                                               Assert.Equal(0D, solde())
                                               f.Close()
                                           End Sub)
            Using frm As New frmRechBLInterne
                frm.ShowDialog()
            End Using
        End Using

        SearchTransfers(idBL, Sub(f) UiScript.Click(f, "btDelete"))

        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM LivraisonRetour WHERE id = " & idBL)))
        Assert.Equal(beforeA, Stock(TestDb.ShopA))
        Assert.Equal(beforeB, Stock(TestDb.ShopB))
    End Sub

    <Fact>
    Public Sub OperationLoggedTodayIsListedWithTheDefaultPeriod()
        ' An operation of now, with its time of day, in the journal that cmd_ConsOperations searches
        ' (default period: the last month up to today).
        Syvoza.slCommun.Utils.LogOperation(TestDb.ShopA, "OPERATION DU JOUR", 10, 1D, TypeOperation.Divers, 987654, False, False)

        Assert.Contains(987654, Search(Of frmOperations)(6, 987654))
    End Sub

    ''' <summary>
    ''' Prints document idBon on its detail screen to a PDF file as the program prints without a
    ''' dialog (Pdf mode writes OutputFile); returns the text drawn on its pages.
    ''' </summary>
    Private Shared Function PrintedText(frm As frmDetailBon, idBon As Integer) As String
        Dim file = Path.GetTempFileName() & ".pdf"
        Try
            frm.OutputFile = file
            frm.ShowDialog(idBon, Syvoza.slBaseGrid.defs.AutoPrintMode.Pdf)
            Assert.True(IO.File.Exists(file), "no PDF written")
            Dim reader As New iTextSharp.text.pdf.PdfReader(file)
            Dim text As New System.Text.StringBuilder
            For p = 1 To reader.NumberOfPages
                text.Append(System.Text.Encoding.GetEncoding(28591).GetString(reader.GetPageContent(p)))
            Next
            reader.Close()
            Return text.ToString()
        Finally
            frm.Dispose()
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Function

    <Fact>
    Public Sub SupplierDocumentsAreFoundByTheirSearchAndPrintedToPdf()
        ' An order received as a delivery note, and a transfer from shop A to shop B.
        Dim idCom = EnterOrder(2D)
        Assert.True(Receive(idCom, "btOK"))
        Dim idBL = CInt(TestDb.Sql("SELECT id FROM LivraisonRetour WHERE idCom = " & idCom))
        EnterAToB(TypeBon.rtInterne, 1D)
        Dim idBLI = CInt(TestDb.Sql(String.Format("SELECT MAX(id) FROM LivraisonRetour WHERE type = 3 AND idMag = {0} AND idFourn = {1}", TestDb.ShopA, TestDb.ShopB)))

        ' Each listed by its search (cmd_ConsBC, cmd_ConsBL, cmd_ConsBLInterne)...
        Assert.Contains(idCom, Search(Of frmRechBC)(frmRechBC.colDefBC.id, idCom))
        Assert.Contains(idBL, Search(Of frmRechBL)(frmRechBL.colDefBL.id, idBL))
        Assert.Contains(idBLI, SearchTransfers(idBLI))

        ' ...and printed by the detail screen its zoom opens: title, number, parties and lines.
        Dim num = Function(table As String, id As Integer) CStr(TestDb.Sql(String.Format("SELECT numero FROM {0} WHERE id = {1}", table, id)))
        For Each doc In {Tuple.Create(PrintedText(New frmDetailBC, idCom), "Bon de commande fournisseur", num("Commande", idCom), "FOURN BONS"),
                         Tuple.Create(PrintedText(New frmDetailBL, idBL), "Bon de livraison fournisseur", num("LivraisonRetour", idBL), "FOURN BONS"),
                         Tuple.Create(PrintedText(New frmDetailBLInterne, idBLI), "Bon de r", num("LivraisonRetour", idBLI), "MAGASIN B")}
            Assert.Contains(doc.Item2, doc.Item1)
            Assert.Contains("N" & ChrW(176) & " " & doc.Item3, doc.Item1)
            Assert.Contains("MAGASIN A", doc.Item1)
            Assert.Contains(doc.Item4, doc.Item1)
            Assert.Contains("ARTICLE BONS", doc.Item1)
        Next
    End Sub

End Class
