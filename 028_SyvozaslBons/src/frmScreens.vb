Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect.defs

''' <summary>Models list (reference files): name, supplier, purchase and selling prices.</summary>
Public Class frmModeles
    Inherits frmRechBon

    ''' <summary>
    ''' The hidden id in column 1 matches colId, which ZoomGrid reads.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "Fiches modèles"
        btDelete.Visible = False
        ' No column of this list has a total: its grid has no total row.
        hasTotalRow = False
        ucDateSel.Visible = False
        colId = 1
        ' The order of these columns must match the cols array in FillGrid, where "" skips the
        ' check column.
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc(" ", GetType(Boolean)), New cGridColDesc("id", GetType(Integer)) With {.Visible = False},
            New cGridColDesc("Modèle", GetType(String)), New cGridColDesc("Fournisseur", GetType(String)),
            New cGridColDesc("Référence", GetType(String)), New cGridColDesc("Prix achat", GetType(Decimal), "N2"),
            New cGridColDesc("Prix vente", GetType(Decimal), "N2")}
        ' Takes the place and anchor of the delete button, which is hidden on this list. It is
        ' added after the base constructor has applied its resources, so it keeps the location
        ' given here.
        btNouveau = New Button With {.Name = "btNouveau", .Text = "Nouveau modèle", .Location = btDelete.Location, .Size = New Size(130, 27), .Anchor = btDelete.Anchor}
        szDialog.Controls.Add(btNouveau)
    End Sub

    Private WithEvents btNouveau As Button

    Private Sub btNouveau_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNouveau.Click
        Using frm As New frmFicheModele
            ' An empty id opens a blank model, and the list is searched again after OK.
            If frm.ShowDialog("") = DialogResult.OK Then ProcessStartSearch()
        End Using
    End Sub

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Using frm As New frmFicheModele
            If frm.ShowDialog(CInt(gridRow(colId))) = DialogResult.OK Then ProcessStartSearch()
        End Using
    End Sub

    ''' <summary>
    ''' Only the supplier and the text box filter this list; there is no period or store filter. The
    ''' text box is read through OnUi because FillGrid may run off the screen's thread. Quotes are
    ''' doubled, so l'a becomes l''a.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim conds As New List(Of String)
        ' idDest comes from PreProcessSearch, where -1 means every supplier.
        If idDest <> -1 Then conds.Add("idFourn = " & CStr(idDest))
        OnUi(Sub() If tbObs.Text.Length <> 0 Then conds.Add("nom LIKE '%" & tbObs.Text.Replace("'", "''") & "%'"))
        Return FillFromView("DSRechModeles", "RechModeles", conds, {"", "id", "nom", "fourn", "reference", "PA", "PV"})
    End Function

End Class

''' <summary>Parcels list.</summary>
Public Class frmRechColis
    Inherits frmRechBon

    Public Sub New()
        MyBase.New()
        Me.Text = "Recherche des colis"
        btDelete.Visible = False
        ' No column of this list has a total: its grid has no total row.
        hasTotalRow = False
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc(" ", GetType(Boolean)), New cGridColDesc("id", GetType(Long)) With {.Visible = False},
            New cGridColDesc("Code", GetType(String)), New cGridColDesc("Désignation", GetType(String))}
    End Sub

    Protected Overrides Function FillGrid() As Integer
        ' With no condition, every row of the view is listed.
        Return FillFromView("DSRechColis", "RechColis", New List(Of String), {"", "id", "code", "designation"})
    End Function

End Class

''' <summary>
''' Operations log (LogOperation): zoom opens the document behind an operation through the
''' events the back office handles (client documents, invoices, inventories, automation logs).
''' </summary>
Public Class frmOperations
    Inherits frmRechBon

    Public Event ShowBonClient As EventHandler(Of ShowBonClientEventArgs)
    Public Event ShowFactureAvoir As EventHandler(Of ShowFactureAvoirEventArgs)
    Public Event ShowInvent As EventHandler(Of ShowInventEventArgs)
    Public Event ShowAutomatisationLog As EventHandler(Of ShowAutomatisationLogEventArgs)

    Public Sub New()
        MyBase.New()
        Me.Text = "Consultation des opérations"
        btDelete.Visible = False
        ' No column of this list has a total: its grid has no total row.
        hasTotalRow = False
        ' The id sits in column 6 and the operation type in column 7. ZoomGrid reads both by
        ' index, so they must stay in step with ColList.
        colId = 6
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc(" ", GetType(Boolean)), New cGridColDesc("Date", GetType(Date)),
            New cGridColDesc("Magasin", GetType(String)), New cGridColDesc("Opération", GetType(String)),
            New cGridColDesc("Montant", GetType(Decimal), "N2"), New cGridColDesc("Quantité", GetType(Decimal), "N2"),
            New cGridColDesc("id", GetType(Integer)) With {.Visible = False}, New cGridColDesc("type", GetType(Integer)) With {.Visible = False}}
    End Sub

    Protected Overrides Function FillGrid() As Integer
        ' includeTime is True because dateOp is searched with its time. Both store and partner
        ' compare against idMag, so a single supplier/client choice also filters that column.
        Dim conds = CommonConditions("dateOp", "idMag", "idMag", True)
        Return FillFromView("DSOperations", "RechOperation", conds, {"", "dateOp", "nomMag", "operation", "montant", "qtt", "idInterne", "typeOp"})
    End Function

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Dim typeOp = CType(CInt(gridRow(7)), TypeOperation)
        Dim id = CInt(gridRow(6))
        Select Case typeOp
            ' Orders and notes are opened here for viewing only; the list is not searched again
            ' afterwards.
            Case TypeOperation.BL
                Using frm As New frmDetailBL
                    frm.ShowDialog(id, AutoPrintMode.Disabled)
                End Using
            Case TypeOperation.BC
                Using frm As New frmDetailBC
                    frm.ShowDialog(id, AutoPrintMode.Disabled)
                End Using
            Case TypeOperation.Fact
                RaiseEvent ShowFactureAvoir(Me, New ShowFactureAvoirEventArgs(id, False))
            Case TypeOperation.Inventaire
                RaiseEvent ShowInvent(Me, New ShowInventEventArgs(id))
            Case TypeOperation.Automatisation
                ' Passes the operation text from column 3.
                RaiseEvent ShowAutomatisationLog(Me, New ShowAutomatisationLogEventArgs(True, CStr(gridRow(3))))
            Case Else
                ' Every other type goes to the client-document handler along with its type.
                RaiseEvent ShowBonClient(Me, New ShowBonClientEventArgs(typeOp, id))
        End Select
    End Sub

End Class

''' <summary>Lines of the open orders of one model (supplier, client or internal orders).</summary>
Public Class frmLigneStockCom
    Inherits frmRechBon

    Private typeCom As TypeBon = TypeBon.Commande
    ''' <summary>
    ''' Set by ShowDialog before the automatic search reads it in FillGrid.
    ''' </summary>
    Private idMod As Integer

    Public Sub New()
        MyBase.New()
        Me.Text = "Détail des commandes en cours"
        btDelete.Visible = False
        ' No column of this list has a total: its grid has no total row.
        hasTotalRow = False
        colId = 1
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc(" ", GetType(Boolean)), New cGridColDesc("id", GetType(Integer)) With {.Visible = False},
            New cGridColDesc("Numéro", GetType(String)), New cGridColDesc("Date", GetType(Date)),
            New cGridColDesc("Magasin", GetType(String)), New cGridColDesc("Article", GetType(String)),
            New cGridColDesc("Commandé", GetType(Decimal), "N2"), New cGridColDesc("Livré", GetType(Decimal), "N2")}
    End Sub

    Public Sub SetMode(ByVal typeBon As TypeBon, ByVal mode As ModeVisualisation)
        typeCom = typeBon
    End Sub

    Public Overloads Function ShowDialog(ByVal idModele As Integer, ByVal dateType As Object) As DialogResult
        idMod = idModele
        ' AutoSearch runs the search when the form opens, using idMod.
        Me.AutoSearch = True
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function FillGrid() As Integer
        ' Only lines not fully delivered are listed: ordered 10 with 4 delivered is shown, ordered
        ' 10 with 10 delivered is not.
        Dim conds As New List(Of String) From {"idMod = " & CStr(idMod), "qttLivree < quantite"}
        ' idCom fills column 1, which is colId, so the zoom opens the order of the line.
        Return FillFromView("DSDetailLigneCom", "LigneStockCom", conds, {"", "idCom", "numero", "dateCom", "nomMag", "designation", "quantite", "qttLivree"})
    End Function

    Protected Overrides Function InitDetailForm() As frmDetailBon
        ' The base ZoomGrid opens this screen with the order id and searches again after OK.
        Return New frmDetailBC
    End Function

End Class
