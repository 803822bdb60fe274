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
        Return CDec(If(TestDb.Sql(String.Format("SELECT quantite FROM StockMag WHERE idArt = {0} AND idMag = {1}", idArt, TestDb.ShopA)), 0D))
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

End Class
