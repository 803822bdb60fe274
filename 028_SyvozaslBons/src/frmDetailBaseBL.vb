Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect.defs

''' <summary>
''' Base of the delivery/return note details (supplier, internal, client): the lines of the note
''' (DSDetailBL, view LigneDetailBL) in the grid, purchase/sale totals, margin and gain.
''' </summary>
Public Class frmDetailBaseBL

    Protected coefRemiseMarge As Double = 1
    ''' <summary>Set when the discount or the margin was changed on the screen.</summary>
    Protected coefChanged As Boolean
    ''' <summary>Print options of the note (gross purchase prices...); Nothing = defaults.</summary>
    Protected PrintOpt As cBLPrintOpt

    ''' <summary>
    ''' printPABrut defaults to False; PrintOpt itself may stay Nothing.
    ''' </summary>
    Public Class cBLPrintOpt
        Public printPABrut As Boolean
    End Class
    ''' <summary>Column of the resale price and of the sender's purchase price (-1 = none).</summary>
    Protected colPVM As Integer = -1
    Protected colPAExp As Integer = -1

    ''' <summary>
    ''' These indexes must follow the order of ColList in New; livre is a hidden column that
    ''' FillGrid leaves empty.
    ''' </summary>
    Public Enum colDefBL
        id = 0
        code
        livre
        fourn
        modele
        designation
        couleur
        taille
        quantite
        prixAchat
        remise
        totalPA
        prixAchatExp
        prixVente
        pr1
        pr2
        totalPV
        marge
    End Enum

    Public Sub New()
        InitializeComponent()
        dvBon.TableViewName = "DetailBL"
        typeBonText = "Bon de livraison"
        ' The label of the totals row goes in the designation column.
        totalLabelCol = colDefBL.designation
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc("id", GetType(Long)) With {.Visible = False},
            New cGridColDesc("Code", GetType(String)),
            New cGridColDesc("Livré", GetType(Boolean)) With {.Visible = False},
            New cGridColDesc("Fournisseur", GetType(String)),
            New cGridColDesc("Modèle", GetType(String)),
            New cGridColDesc("Désignation", GetType(String)),
            New cGridColDesc("Couleur", GetType(String)),
            New cGridColDesc("Taille", GetType(String)),
            New cGridColDesc("Quantité", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Prix achat", GetType(Decimal), "N2"),
            New cGridColDesc("Remise %", GetType(Decimal), "N2"),
            New cGridColDesc("Total achat", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("PA expéditeur", GetType(Decimal), "N2"),
            New cGridColDesc("Prix vente", GetType(Decimal), "N2"),
            New cGridColDesc("PR1", GetType(Decimal), "N2"),
            New cGridColDesc("PR2", GetType(Decimal), "N2"),
            New cGridColDesc("Total vente", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Marge", GetType(Decimal), "N2")}
    End Sub

    Private Sub DSDetailBL_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSDetailBL.BeforeFill
        ' The view name comes from dvDetailBL, so the filter applies to the same view FillGrid
        ' reads.
        e.Filter.Add(New C1.Data.FilterCondition(DSDetailBL, dvDetailBL.TableViewName, "idLivr = " & CStr(IdBon)))
    End Sub

    Protected Overrides Function FillGrid() As Integer
        DSDetailBL.Fill()
        Dim totPA, totPV As Double
        Dim remise As Double = 0
        ' The header's discount, in percent, applies to every line; a null discount or no header
        ' row gives 0.
        If dvBon.Count <> 0 AndAlso dvBon(0)("remise") IsNot DBNull.Value Then remise = CDbl(dvBon(0)("remise"))
        For i = 0 To dvDetailBL.Count - 1
            Dim l = dvDetailBL(i)
            Dim r = AddRow()
            Dim qte = CDec(l("quantite")), pa = CDec(l("prixAchat")), pv = CDec(l("prixVente"))
            r(colDefBL.id) = l("id")
            r(colDefBL.code) = l("code")
            r(colDefBL.fourn) = l("fourn")
            r(colDefBL.modele) = l("modele")
            r(colDefBL.designation) = l("designation")
            r(colDefBL.couleur) = l("couleur")
            r(colDefBL.taille) = l("taille")
            r(colDefBL.quantite) = qte
            r(colDefBL.prixAchat) = pa
            r(colDefBL.remise) = remise
            ' Example: 3 × 20 with a 10 % discount gives 3 × 20 × 0.9 = 54.
            r(colDefBL.totalPA) = qte * pa * CDec(1 - remise / 100)
            r(colDefBL.prixAchatExp) = l("prixAchatExp")
            r(colDefBL.prixVente) = pv
            r(colDefBL.pr1) = l("pr1")
            r(colDefBL.pr2) = l("pr2")
            ' The sale total carries no discount.
            r(colDefBL.totalPV) = qte * pv
            ' The line margin compares the gross prices, before discount: pv 50 on pa 20 gives
            ' 2.5; a zero purchase price gives 0.
            r(colDefBL.marge) = If(pa <> 0, pv / pa, 0D)
            totPA += CDbl(r(colDefBL.totalPA))
            totPV += CDbl(r(colDefBL.totalPV))
            initialQtt += qte
        Next
        ' initialTotal is the discounted purchase total and totalPV the sale total; PostFillGrid
        ' derives the gain and global margin from them.
        initialTotal = totPA
        totalPV = totPV
        Return dvDetailBL.Count
    End Function

    Private totalPV As Double

    Protected Overrides Sub PostFillGrid()
        MyBase.PostFillGrid()
        ' Example: sales 150 on a discounted purchase of 54 give a gain of 96 and a global margin
        ' of about 2.78; unlike the line margins, this one includes the discount.
        lblGainGlobal.Value = totalPV - initialTotal
        lblMargeGlobale.Value = If(initialTotal <> 0, totalPV / initialTotal, 0)
    End Sub

    Protected Overrides Sub UpdateStocks()
        MyBase.UpdateStocks()
    End Sub

    Protected Overrides Sub UpdateStats()
        MyBase.UpdateStats()
    End Sub

    Protected Overrides Function SaveDataChanges() As Boolean
        If dvBon.Count <> 0 Then
            ' Pushes pending bound edits into the header row before its number is checked.
            Me.BindingContext(dvBon).EndCurrentEdit()
            ' Only a note created by barcode entry and still without a number gets one, from the
            ' subclass's GetNumBon.
            If modeSaisieCB AndAlso (dvBon(0)("numero") Is DBNull.Value OrElse CStr(dvBon(0)("numero")).Length = 0) Then
                dvBon(0)("numero") = GetNumBon()
            End If
            ' tempo is cleared whenever a header row exists, barcode entry or not.
            dvBon(0)("tempo") = False
        End If
        ' The base writes DSBon and logs the validation.
        Return MyBase.SaveDataChanges()
    End Function

    Protected Overrides Function GetTextReportHeader() As String
        Return typeBonText
    End Function

End Class

''' <summary>Supplier delivery or return note: a delivery adds to the store's stock.</summary>
Public Class frmDetailBL
    Inherits frmDetailBaseBL

    Protected Overrides Sub InitializeDialog()
        If dvBon.Count <> 0 Then
            ' Set before MyBase.InitializeDialog so the title uses this text; any type other than
            ' Retour is shown as a delivery.
            Select Case CType(CInt(dvBon(0)("type")), TypeBonLivraison)
                Case TypeBonLivraison.Retour
                    typeBonText = "Bon de retour fournisseur" : typeDeBon = TypeBon.Retour
                Case Else
                    typeBonText = "Bon de livraison fournisseur" : typeDeBon = TypeBon.Livraison
            End Select
        End If
        lblTSource.Text = "Magasin"
        lblTDest.Text = "Fournisseur"
        MyBase.InitializeDialog()
    End Sub

    Protected Overrides Function GetNumBon() As String
        ' A supplier's delivery keeps the number of the supplier's own note; returns are numbered here.
        If typeDeBon <> TypeBon.Retour AndAlso tbNum.Text.Length <> 0 Then Return tbNum.Text
        ' Reached by returns and by deliveries with an empty number; both draw from the Retour
        ' sequence of store idSource.
        Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Retour, idSource))
    End Function

    Protected Overrides Sub UpdateStocks()
        MyBase.UpdateStocks()
        ' A return passes True then False as its first two flags, a delivery False then True.
        cToolsBon.DoAddStockFromBL(IdBon, typeDeBon = TypeBon.Retour, typeDeBon <> TypeBon.Retour, False, False)
    End Sub

End Class

''' <summary>Internal transfer note between two stores: stock leaves the sender and reaches the receiver.</summary>
Public Class frmDetailBLInterne
    Inherits frmDetailBaseBL

    Protected Overrides Sub InitializeDialog()
        ' Set before the base reads them for the labels and the title.
        typeBonText = "Bon de rétrocession"
        typeDeBon = TypeBon.Retro
        modeDeBon = ModeBon.Interne
        lblTSource.Text = "Expéditeur"
        lblTDest.Text = "Destinataire"
        MyBase.InitializeDialog()
    End Sub

    ''' <summary>False when the transfer is priced to leave the receiver's average purchase price as it is (TypeRetro.SansChangerPAMDestinataire).</summary>
    Public Property UpdatePADest As Boolean = True

    Protected Overrides Function GetNumBon() As String
        ' Transfers are numbered in the Retrocession sequence of the sending store idSource.
        Return CStr(Syvoza.slCommun.Utils.CalculateNumBon(TypeNumerotationBon.Retrocession, idSource))
    End Function

    Protected Overrides Sub UpdateStocks()
        MyBase.UpdateStocks()
        ' The receiving store's average purchase price takes the note's prices, as a supplier delivery's store does.
        cToolsBon.DoAddStockFromBL(IdBon, True, UpdatePADest, False, True)
    End Sub

End Class
