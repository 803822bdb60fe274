Imports C1.Win.C1FlexGrid
Imports Syvoza.slReport
Imports Syvoza.slCommun

''' <summary>
''' The distribution reports of the back office, each opened as its ribbon command opens it
''' (frmDetail.5.vb cmd_StatVRepartition, Detail.MDI.vb cmd_StockRepart / cmd_StockComRepart /
''' cmd_StockComClientRepartProduit) and run as a user would, over rows inserted in a fresh
''' database.
''' </summary>
Public Class ReportTests

    Public Sub New()
        TestDb.StartBackOffice()
    End Sub

    Private Shared Function Id(statement As String) As Integer
        Return CInt(TestDb.Sql(statement & "; SELECT CAST(SCOPE_IDENTITY() AS int)"))
    End Function

    ''' <summary>A category (VAT 20 %) with one model of a new supplier and one article; returns {idCat, idMod, idArt, idFourn}.</summary>
    Private Shared Function AddModel(name As String, pa As Decimal, pv As Decimal) As Integer()
        Dim fourn As Integer = TestDb.AddFournMag("FOURN " & name, 1)
        Dim idCat As Integer = Id("INSERT INTO Categorie (nom, IdTva) VALUES ('CAT " & name & "', 1)")
        Dim idSCat As Integer = Id("INSERT INTO SousCategorie (nom, idCat) VALUES ('SCAT " & name & "', " & idCat & ")")
        Dim idMod As Integer = Id(String.Format("INSERT INTO Model (nom, idSCat, idFourn, visible, PA, PV) VALUES ('{0}', {1}, {2}, 1, {3}, {4})", name, idSCat, fourn, pa, pv))
        Dim idArt As Integer = Id(String.Format("INSERT INTO Article (idMod, idCoul, idTail, visible, dernierPA) VALUES ({0}, 0, 0, 1, {1})", idMod, pa))
        Return {idCat, idMod, idArt, fourn}
    End Function

    Private Shared Sub AddSale(idMag As Integer, m As Integer(), day As String, qty As Integer, unitPrice As Integer)
        TestDb.Sql(String.Format("INSERT INTO StatVente (idMag, idMod, idArt, [date], quantite, prixVente) VALUES ({0}, {1}, {2}, '{3}', {4}, {5})", idMag, m(1), m(2), day, qty, unitPrice))
    End Sub

    ''' <summary>The data rows of the result grid: label -> {quantity, amount}, and the total row.</summary>
    Private Shared Function Rows(fg As C1FlexGrid, qtyCol As Integer, amountCol As Integer) As Dictionary(Of String, Double())
        Dim d As New Dictionary(Of String, Double())
        For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            If fg(r, 1) Is Nothing Then Continue For
            Dim key As String = If(fg.Rows(r).IsNode, "TOTAL", CStr(fg(r, 1)))
            d(key) = {CDbl(fg(r, qtyCol)), CDbl(fg(r, amountCol))}
        Next
        Return d
    End Function

    <Fact>
    Public Sub SalesByStoreForOneCategoryShowTheFiguresOfThePeriodAndPrintToPdf()
        Dim pull = AddModel("PULL", 10D, 30D)
        Dim veste = AddModel("VESTE", 40D, 100D)
        AddSale(TestDb.ShopA, pull, "20260302 10:00", 2, 30)
        AddSale(TestDb.ShopB, pull, "20260310 16:00", 1, 24)
        AddSale(TestDb.ShopA, veste, "20260305 11:00", 1, 100) ' another category
        AddSale(TestDb.ShopB, pull, "20260220 11:00", 5, 30)   ' before the period
        ' No printer here: the workstation's option sends prints to the preview, which enables Print.
        Syvoza.slBase.defs.MyPoste.DispPrintPrev = True
        Dim pdf As String = Path.Combine(Path.GetTempPath(), "report-" & Guid.NewGuid.ToString("N") & ".pdf")

        Dim found As Dictionary(Of String, Double()) = Nothing
        Dim shares As New List(Of Double)
        Using ui As New UiScript
            ui.OnForm(Of frmRepartStat)(
                Sub(f)
                    UiScript.Ctl(Of ComboBox)(f, "cbEtat").SelectedValue = 11 ' Magasin/Catégorie
                    UiScript.Ctl(Of ComboBox)(f, "cbCategorie").SelectedValue = pull(0)
                    UiScript.Ctl(Of ucDateRange)(f, "ucDRPeriode").InitValues(#3/1/2026#, #3/31/2026#)
                    UiScript.Click(f, "btSearch")
                    Dim fg = UiScript.Ctl(Of C1FlexGrid)(f, "fgResult")
                    found = Rows(fg, 2, 4)
                    For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                        If Not fg.Rows(r).IsNode AndAlso fg(r, 1) IsNot Nothing Then shares.Add(CDbl(fg(r, 5)))
                    Next
                    f.PrintMode = Syvoza.slBaseGrid.defs.AutoPrintMode.Pdf
                    f.OutputFile = pdf
                    UiScript.Click(f, "btPrint")
                    f.Close()
                End Sub)
            Using frm As New frmRepartStat
                frm.ShowDialog(defs.TypeStatEnum.STAT_VENTE)
            End Using
        End Using

        Assert.Equal({2.0, 60.0}, found("MAGASIN A"))
        Assert.Equal({1.0, 24.0}, found("MAGASIN B"))
        Assert.Equal(2, found.Count - If(found.ContainsKey("TOTAL"), 1, 0))
        Assert.Equal(60.0 / 84.0, shares.Max(), 6)
        Dim text As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf))
        Assert.StartsWith("%PDF", text)
        File.Delete(pdf)
    End Sub

End Class
