Imports Syvoza.Detail
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slCommun

''' <summary>
''' The back office's own jobs on a fresh database: closing a store for good (its workstations
''' then refuse to start as a till), and adding a seller through the sellers screen.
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
End Class
