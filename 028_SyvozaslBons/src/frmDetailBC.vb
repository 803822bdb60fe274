Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect.defs

''' <summary>
''' Supplier order detail: the ordered lines (DSDetailBC, view LigneDetailBC) with ordered and
''' delivered quantities; OK saves the header (date, observations).
''' </summary>
Public Class frmDetailBC
    Inherits frmDetailBon

    ''' <summary>
    ''' WithEvents so that DSDetailBC_BeforeFill restricts each of its fills.
    ''' </summary>
    Protected WithEvents DSDetailBC As C1.Data.C1DataSet

    ''' <summary>
    ''' These indexes must follow the order of ColList in New, one column per member.
    ''' </summary>
    Public Enum colDefBC
        id = 0
        code
        modele
        designation
        couleur
        taille
        quantite
        qttLivree
        prixAchat
        totalPA
        prixVente
    End Enum

    Public Sub New()
        MyBase.New()
        ' Built in the constructor so it exists before FillGrid; the order's header is read
        ' through dvBon's DetailBC view.
        DSDetailBC = New C1.Data.C1DataSet With {.DataLibrary = "slDataLibrary", .DataSetDef = "DSDetailBC", .SchemaClassName = "Syvoza.slDataLibrary.DataClass", .Name = "DSDetailBC"}
        dvBon.TableViewName = "DetailBC"
        typeBonText = "Bon de commande fournisseur"
        typeDeBon = TypeBon.Commande
        totalLabelCol = colDefBC.designation
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc("id", GetType(Long)) With {.Visible = False},
            New cGridColDesc("Code", GetType(String)),
            New cGridColDesc("Modèle", GetType(String)),
            New cGridColDesc("Désignation", GetType(String)),
            New cGridColDesc("Couleur", GetType(String)),
            New cGridColDesc("Taille", GetType(String)),
            New cGridColDesc("Commandé", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Livré", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Prix achat", GetType(Decimal), "N2"),
            New cGridColDesc("Total achat", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Prix vente", GetType(Decimal), "N2")}
    End Sub

    Protected Overrides Sub InitializeDialog()
        lblTSource.Text = "Magasin"
        ' modeDeBon is already set by the constructor of frmDetailBCInterne when this runs.
        lblTDest.Text = If(modeDeBon = ModeBon.Interne, "Dépôt", "Fournisseur")
        MyBase.InitializeDialog()
    End Sub

    Private Sub DSDetailBC_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSDetailBC.BeforeFill
        ' Each fill of DSDetailBC is limited to the lines of the order IdBon.
        e.Filter.Add(New C1.Data.FilterCondition(DSDetailBC, "LigneDetailBC", "idCom = " & CStr(IdBon)))
    End Sub

    Protected Overrides Function FillGrid() As Integer
        DSDetailBC.Fill()
        Dim t As New C1.Data.C1DataView With {.DataSet = DSDetailBC, .TableViewName = "LigneDetailBC"}
        ' The order's discount applies to each line's total, as on the entry screen.
        Dim coef = 1D
        ' The stored discount is a percent: 10 gives coef 0.9, so 4 × 12.50 shows a total of 45; a
        ' null discount or no header row leaves coef at 1.
        If dvBon.Count <> 0 AndAlso dvBon(0)("remise") IsNot DBNull.Value Then coef = 1 - CDec(dvBon(0)("remise")) / 100
        For i = 0 To t.Count - 1
            Dim l = t(i)
            Dim r = AddRow()
            r(colDefBC.id) = l("id")
            r(colDefBC.code) = l("code")
            r(colDefBC.modele) = l("modele")
            r(colDefBC.designation) = l("designation")
            r(colDefBC.couleur) = l("couleur")
            r(colDefBC.taille) = l("taille")
            r(colDefBC.quantite) = l("quantite")
            r(colDefBC.qttLivree) = l("qttLivree")
            r(colDefBC.prixAchat) = l("prixAchat")
            r(colDefBC.totalPA) = CDec(l("quantite")) * CDec(l("prixAchat")) * coef
            r(colDefBC.prixVente) = l("prixVente")
            ' initialQtt sums the ordered quantities and initialTotal the discounted totals;
            ' WriteLog logs these loaded figures.
            initialQtt += CDbl(l("quantite"))
            initialTotal += CDbl(r(colDefBC.totalPA))
        Next
        Return t.Count
    End Function

    Protected Overrides Function GetNumBon() As String
        ' Internal orders draw from the CommandeInterne sequence and others from Commande, per
        ' store idSource.
        Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(If(modeDeBon = ModeBon.Interne, TypeNumerotationBon.CommandeInterne, TypeNumerotationBon.Commande), idSource))
    End Function

    Protected Overrides Sub WriteLog()
        Syvoza.slCommun.Utils.LogOperation(idSource, String.Format("Modification {0} N°{1}", typeBonText, tbNum.Text), initialTotal, initialQtt, TypeOperation.BC, IdBon, False, False)
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return typeBonText
    End Function

End Class

''' <summary>Internal order (store to depot).</summary>
Public Class frmDetailBCInterne
    Inherits frmDetailBC

    ''' <summary>
    ''' modeDeBon is set here, before InitializeDialog and GetNumBon read it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        modeDeBon = ModeBon.Interne
        typeBonText = "Commande interne"
        typeDeBon = TypeBon.CommandeRetro
    End Sub

End Class
