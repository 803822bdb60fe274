Imports Syvoza.slBase
Imports Syvoza.slBons

''' <summary>The model file of the back office (Detail.MDI.vb cmd_FicheModel), driven as a user would.</summary>
Public Class ModelesTests

    Private Shared Function Id(insert As String) As Integer
        Return CInt(TestDb.Sql(insert & "; SELECT CAST(SCOPE_IDENTITY() AS int)"))
    End Function

    <Fact>
    Public Sub ModelCreatedFromTheModelFileGetsAnArticlePerSizeAndColour()
        TestDb.StartBackOffice()
        ' The mono-article categories, read as frmDetail reads them at start.
        Syvoza.slCommun.defs.gCategMonoArtMgr.RefreshCategMonoArt()
        Dim fourn = TestDb.AddFournMag("FOURN MODELES", 1)
        ' A category with a grid of two sizes and a range of two colours, and a criterion.
        Dim idCat = Id("INSERT INTO Categorie (nom) VALUES ('ROBES')")
        Dim idSCat = Id("INSERT INTO SousCategorie (nom, idCat) VALUES ('ROBES LONGUES', " & idCat & ")")
        Dim idGri = Id("INSERT INTO Grille (nom) VALUES ('S-M')")
        TestDb.Sql(String.Format("INSERT INTO Cat_Gri (idCat, idGri) VALUES ({0}, {1})", idCat, idGri))
        For Each t In {"S", "M"}
            TestDb.Sql(String.Format("INSERT INTO Gri_Tail (idGri, idTail, rang) VALUES ({0}, {1}, 0)", idGri, Id("INSERT INTO Taille (nom) VALUES ('" & t & "')")))
        Next
        Dim idGam = Id("INSERT INTO Gamme (nom) VALUES ('UNIS')")
        TestDb.Sql(String.Format("INSERT INTO Cat_Gam (idCat, idGam) VALUES ({0}, {1})", idCat, idGam))
        For Each c In {"ROUGE", "NOIR"}
            TestDb.Sql(String.Format("INSERT INTO gam_coul (idGam, idCoul) VALUES ({0}, {1})", idGam, Id("INSERT INTO couleur (nom) VALUES ('" & c & "')")))
        Next
        Id("INSERT INTO Critere (nom) VALUES ('Soie')")
        gAccessRights.ChangePassword(AccessLevel.L1, "modeles")
        gAccessRights.SetAccess(AccessLevel.L1, UserAccess.CreationModele, True)
        Assert.True(gAccessRights.ChangeLevel("modeles"))

        Using ui As New UiScript()
            ui.OnForm(Of frmModeles)(Sub(f)
                                         UiScript.Click(f, "btNouveau")
                                         f.Close()
                                     End Sub)
            ui.OnForm(Of frmFicheModele)(Sub(f)
                                             UiScript.Ctl(Of ComboBox)(f, "cbCat").SelectedValue = idCat
                                             UiScript.Ctl(Of ComboBox)(f, "cbSCat").SelectedValue = idSCat
                                             UiScript.Ctl(Of ComboBox)(f, "cbGri").SelectedValue = idGri
                                             UiScript.Ctl(Of ComboBox)(f, "cbFourn").SelectedValue = fourn
                                             UiScript.Type(f, "tbRef", "R-100")
                                             UiScript.Ctl(Of C1.Win.C1Input.C1NumericEdit)(f, "tbPA").Value = 12D
                                             UiScript.Ctl(Of C1.Win.C1Input.C1NumericEdit)(f, "tbPV").Value = 30D
                                             Dim crit = UiScript.Ctl(Of CheckedListBox)(f, "clbCrit")
                                             crit.SetItemChecked(crit.FindStringExact("Soie"), True)
                                             ' The name left empty is refused.
                                             UiScript.Click(f, "btOK")
                                         End Sub)
            ui.OnMessage(DialogResult.OK, Sub()
                                              Dim f = Application.OpenForms.OfType(Of frmFicheModele).Single()
                                              UiScript.Type(f, "tbNom", "ROBE ETE")
                                              UiScript.Click(f, "btOK")
                                          End Sub)
            Using frm As New frmModeles
                frm.ShowDialog()
            End Using
            Assert.Contains("Nom", ui.Messages.Single())
        End Using

        Dim idMod = CInt(TestDb.Sql("SELECT id FROM Model WHERE nom = 'ROBE ETE' AND reference = 'R-100' AND PA = 12 AND PV = 30 AND idFourn = " & fourn & " AND idSCat = " & idSCat & " AND idGri1 = " & idGri))
        Assert.Equal("Soie", Syvoza.slCommun.Utils.GetModCrit(idMod))
        Assert.Equal(4, CInt(TestDb.Sql("SELECT COUNT(DISTINCT idCoul * 1000 + idTail) FROM Article WHERE idTail <> 0 AND idCoul <> 0 AND idMod = " & idMod)))
        Assert.Equal(4, CInt(TestDb.Sql("SELECT COUNT(DISTINCT codeB_EAN) FROM Article WHERE LEN(codeB_EAN) = 13 AND idMod = " & idMod)))
        For Each agg In {"MIN", "MAX"}
            Assert.True(Syvoza.slTools.cTools.CheckEAN(CStr(TestDb.Sql("SELECT " & agg & "(codeB_EAN) FROM Article WHERE idMod = " & idMod))))
        Next
        ' Each article is in the stock of the shops, at the sale price.
        Assert.Equal(4 * CInt(TestDb.Sql("SELECT COUNT(*) FROM FournMag WHERE type = 2")), CInt(TestDb.Sql("SELECT COUNT(*) FROM StockMag s INNER JOIN Article a ON a.id = s.idArt WHERE s.prixVente = 30 AND a.idMod = " & idMod)))
    End Sub

    <Fact>
    Public Sub ModelOnTheFirstRowOfTheListOpensItsOwnFile()
        TestDb.StartBackOffice()
        Dim fourn = TestDb.AddFournMag("FOURN LISTE", 1)
        For Each nom In {"LISTE UN", "LISTE DEUX"}
            Id(String.Format("INSERT INTO Model (nom, idFourn, visible, PA, PV) VALUES ('{0}', {1}, 1, 4, 10)", nom, fourn))
        Next
        ' A user allowed to open model files.
        gAccessRights.ChangePassword(AccessLevel.L1, "modeles")
        gAccessRights.SetAccess(AccessLevel.L1, UserAccess.CreationModele, True)
        Assert.True(gAccessRights.ChangeLevel("modeles"))
        Dim listed As String = Nothing, opened As String = Nothing
        Using ui As New UiScript()
            ui.OnForm(Of frmModeles)(Sub(f)
                                         UiScript.Type(f, "tbObs", "LISTE")
                                         UiScript.Click(f, "btSearch")
                                         ' The first row clicked, then Enter.
                                         Dim fg = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                         fg.Select(fg.Rows.Fixed, 2)
                                         listed = CStr(fg(fg.Rows.Fixed, 2))
                                         fg.GetType.GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fg, {New KeyEventArgs(Keys.Enter)})
                                         f.Close()
                                     End Sub)
            ui.OnForm(Of frmFicheModele)(Sub(f)
                                             opened = UiScript.Ctl(Of TextBox)(f, "tbNom").Text
                                             UiScript.Click(f, "btAnnuler")
                                         End Sub)
            Using frm As New frmModeles
                frm.ShowDialog()
            End Using
        End Using
        Assert.StartsWith("LISTE", listed)
        Assert.Equal(listed, opened)
    End Sub

End Class
