' Searches stock that is still on order and shows it in a grouped grid. In default mode it lists
' supplier order lines; in client mode it lists order lines sent from the depot, and an optional
' comparison adds, per article, the depot's own incoming quantities and its current stock.
' FillGrid fills DSRechStockCom, whose BeforeFill handler builds the filters from the product
' filter, the chosen date type, the remaining-quantity box and the mode flags; it then copies each
' data row into the grid and derives unit and total prices. PostFillGrid runs ChangeVisualisation,
' which shows or hides column groups, moves hidden description columns behind the order-id column,
' and either sorts a flat list or builds a subtotal tree. Double-clicks write new ordered
' quantities or model prices to the database and rerun the search, and detailed printing walks the
' rows model by model through a stock-on-order control whose header event marks the rows it has
' printed.
Imports System.Data.Linq.SqlClient
Imports System.Drawing
Imports System.Threading
Imports C1.C1Preview
Imports C1.Data
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slBons
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slStVt
Imports Syvoza.slTools

Partial Public Class frmStockComRecherche

''' <summary>
''' Logical column order of the grid, matching myColList entry by entry. Columns from coul through
''' idBon can shift at run time, so their real position is read through RealIndex. Columns 0 to 5
''' and every column after idBon never move, because moved columns are only reinserted at the idBon
''' index, so those are addressed directly. lastCol is one past the last described column.
''' </summary>
Private Enum colDef
    fourn
    cat
    scat
    model
    idMod
    idCoul
    coul
    tail
    idArt
    ean
    nomMag
    type
    numero
    dateCom
    dateLivr
    dateRegl
    idBon
    qteRest
    qteRestCompare
    qteStock
    diff
    PAM
    PATRest
    qteCom
    PATCom
    PVM
    PVT
    idMag
    isPrinted
    lastCol
End Enum

''' <summary>
''' Caption and value type of each column, in colDef order; it is handed to the base form as
''' ColList, and PrepareGrid renames the Magasin caption in client mode. Two captions ("Qte." and
''' "P.A.T") appear twice because the merged first header row labels the two blocks as Restant and
''' Commandé.
''' </summary>
Private myColList As New List(Of slCommun.cGridColDesc) From {
    New cGridColDesc("Fournisseur", cGridColDesc.gridColType.Str),
    New cGridColDesc("Catégorie", cGridColDesc.gridColType.Str),
    New cGridColDesc("Sous Catégorie", cGridColDesc.gridColType.Str),
    New cGridColDesc("Modèle", cGridColDesc.gridColType.Str),
    New cGridColDesc("idMod", cGridColDesc.gridColType.Int, 1),
    New cGridColDesc("idCoul", cGridColDesc.gridColType.Str, 1),
    New cGridColDesc("Couleur", cGridColDesc.gridColType.Str, 1),
    New cGridColDesc("Taille", cGridColDesc.gridColType.Str, 1),
    New cGridColDesc("Numéro", cGridColDesc.gridColType.Long, 1),
    New cGridColDesc("EAN", cGridColDesc.gridColType.Str, 1),
    New cGridColDesc("Magasin", cGridColDesc.gridColType.Str, 1),
    New cGridColDesc("type", cGridColDesc.gridColType.Int, 1),
    New cGridColDesc("N° bon", cGridColDesc.gridColType.Str, 1),
    New cGridColDesc("Date com.", cGridColDesc.gridColType.Datet, 1),
    New cGridColDesc("Date liv.", cGridColDesc.gridColType.Datet, 1),
    New cGridColDesc("Date regl.", cGridColDesc.gridColType.Datet, 1),
    New cGridColDesc("idBon", cGridColDesc.gridColType.Int, 1),
    New cGridColDesc("Qte.", cGridColDesc.gridColType.Dec, 2),
    New cGridColDesc("Fourn.", cGridColDesc.gridColType.Int, 3),
    New cGridColDesc("Stock", cGridColDesc.gridColType.Dec, 3),
    New cGridColDesc("Diff", cGridColDesc.gridColType.Dec, 3),
    New cGridColDesc("P.A.M.", cGridColDesc.gridColType.Curr),
    New cGridColDesc("P.A.T", cGridColDesc.gridColType.Curr, 2),
    New cGridColDesc("Qte.", cGridColDesc.gridColType.Dec, 3),
    New cGridColDesc("P.A.T", cGridColDesc.gridColType.Curr, 3),
    New cGridColDesc("P.V.M.", cGridColDesc.gridColType.Curr),
    New cGridColDesc("P.V.T", cGridColDesc.gridColType.Curr, 3),
    New cGridColDesc("idMag", cGridColDesc.gridColType.Int, 1),
    New cGridColDesc("isPrinted", cGridColDesc.gridColType.Bool, 1)
}

' pour comparer les lignes d'articles
    Public Class cModCoul
        Public Property idMod As Integer
        Public Property idCoul As Integer

        Public Sub New(idM As Integer, idC As Integer)
            idMod = idM
            idCoul = idC
        End Sub
    End Class ' cModCoul

    ''' <summary>
    ''' Treats two cModCoul values as equal when both ids match, so they can key a dictionary or a
    ''' Distinct call by model and colour rather than by reference.
    ''' </summary>
    Public Class cModCoulEqualityComparer
        Implements IEqualityComparer(Of cModCoul)
        Public Overloads Function Equals(ByVal x As cModCoul, ByVal y As cModCoul) As Boolean Implements IEqualityComparer(Of cModCoul).Equals
            Return x.idMod = y.idMod And x.idCoul = y.idCoul
        End Function
        Public Overloads Function GetHashCode(ByVal obj As cModCoul) As Integer Implements IEqualityComparer(Of cModCoul).GetHashCode
            ' Xor of the two ids: model 5 and colour 3 give 6. The swapped pair 3 and 5 shares
            ' that hash, but Equals still tells the two apart.
            Return (obj.idMod Xor obj.idCoul).GetHashCode()
        End Function
    End Class

    ''' <summary>
    ''' View that the current Fill targets; the BeforeFill handler reads its TableViewName, so it
    ''' must be assigned before every Fill call.
    ''' </summary>
    Private currentDV As C1DataView
    ''' <summary>
    ''' Model id of the block being printed, set by PrintDetails and read by the PrintingCTLHeader
    ''' handler.
    ''' </summary>
    Private idModPrint As Integer
    Private currentPrintRow As Integer   ' modèle à traiter
    ''' <summary>
    ''' True when the dialog lists orders sent from the depot; set by ShowDialog and cleared during
    ''' the comparison fill so that BeforeFill skips the idExp filter.
    ''' </summary>
    Private clientMode As Boolean
    ''' <summary>
    ''' Which date column the period filter, the report header and the detail controls use.
    ''' </summary>
    Private comDateRangeType As DateComFilterType = DateComFilterType.com
    ''' <summary>
    ''' True only during the comparison fill in FillGrid, where it makes BeforeFill keep only rows
    ''' whose store is the depot.
    ''' </summary>
    Private compareMode As Boolean = False

    ''' <summary>
    ''' Prepares the grid before it is built. The designer's product filter placeholder is swapped
    ''' for a runtime control, the columns and grid options are given to the base form, and two
    ''' fixed rows are reserved; row 0 receives the merged group titles written in PrepareGrid.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        If Not Me.DesignMode Then
            ' [ugly code]
            ' critère de recherche date impossible en désigner => 
            ' si designer => pas le contrôle de recherche
            Me.szDialog.Controls.Remove(Me.UcProdFilter1)
            ' sélecteur de réf ou liste produit
            If MyPoste.LoadSimpleProductFilter Then
                ' The new filter control is built from the designer placeholder and then added
                ' back to szDialog in place of the removed one; which control is used depends on
                ' the workstation setting.
                Me.UcProdFilter1 = New ucProdFilterQuick(Me.UcProdFilter1)
            Else
                Me.UcProdFilter1 = New Syvoza.slStVt.ucProdFilter(Me.UcProdFilter1)
            End If
            Me.szDialog.Controls.Add(Me.UcProdFilter1)
            ' [/ugly code]
        End If
        ' mise en page automatique 
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        ' définition des colonnes
        Me.ColList = myColList

        ' chgt de propriétés du grid
        Me.fgAllowEdit = False
        Me.fgAllowGrouping = True
        Me.fgAllowTreeZoom = True

        Me.modelCol = colDef.idMod
        ' The comparison loops in FillGrid start reading data at this row count.
        Me.fixedRows = 2

        Me.supportPrintingDetail = True
        Me.HelpIndex = HelpPage.StockComRechercheFourn
    End Sub

    ''' <summary>
    ''' Stores the mode before the base dialog runs, so that initialization, grid preparation and
    ''' searches all see it. Client mode switches the element selector to depots. Supplier mode
    ''' hides the comparison checkbox, so the comparison can only be turned on in client mode.
    ''' </summary>
    Public Overloads Function ShowDialog(Optional ByVal clientMode As Boolean = False) As DialogResult
        Me.clientMode = clientMode
        If clientMode Then
            Me.ElemSelectorType = FilterTableType.Depot
            Me.Text = "Stocks en commande dépôt"
        Else
            Me.Text = "Stock en commande fournisseur"
            chkDisplayStockComFourn.Visible = False
        End If

        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        Me.SetIcon(My.Resources.Stock_Com_16)
        ' fg pour contrôler les PA
        If Not slCommun.Utils.CanViewPA() Then
            ' Users without the right to see purchase prices lose the PA checkbox, and its
            ' CheckedChanged handler then refuses to keep it checked, so the price columns stay
            ' hidden.
            Me.chkDispPA.Visible = False
        End If
        Me.UcProdFilter1.Init(False)
    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' si pas d'imprimante disponible => désactivation de l'impression
        If Not MyPoste.DispPrintPrev AndAlso Not slCommun.Utils.HasPrinterInstalled() Then
            Me.btPrintDetail.Enabled = False
        Else
            Me.btPrintDetail.Enabled = enable
        End If
    End Sub

    Protected Overrides Sub PrepareGrid()
        ' The caption must change before the base builds the columns from ColList.
        If Me.clientMode Then
            Me.ColList(colDef.nomMag).Caption = "Magasin/Client"
        End If
        MyBase.PrepareGrid()

        ' fusionner les cellules de la 1ère ligne de fixe
        ' ligne des titres
        With Me.fgResult.Rows(0)
            ' Row 0 holds the group titles; with merging on, a title written across a range shows
            ' as one bold, centred cell.
            .AllowMerging = True
            .TextAlign = TextAlignEnum.CenterCenter
            .Style.Font = New Font(.Style.Font, FontStyle.Bold)
        End With
        ' Columns 0 to ean form the Description group. The later ranges cover the order columns,
        ' the remaining block (qteRest to PATRest, which includes the comparison columns) and the
        ' ordered block.
        Dim range As CellRange = Me.fgResult.GetCellRange(0, 0, 0, colDef.ean)
        range.Data = "Description"

        range = Me.fgResult.GetCellRange(0, colDef.nomMag, 0, colDef.dateRegl)
        range.Data = "Bon de commande"

        range = Me.fgResult.GetCellRange(0, colDef.qteRest, 0, colDef.PATRest)
        range.Data = "Restant"

        range = Me.fgResult.GetCellRange(0, colDef.qteCom, 0, colDef.PATCom)
        range.Data = "Commandé"
    End Sub

    ''' <summary>
    ''' Applies the display checkboxes after each search and after each checkbox change. It keeps
    ''' the colour and article boxes consistent, sets column visibility and titles, moves hidden
    ''' description columns behind idBon, then either sorts the flat detail list or builds a
    ''' subtotal tree at the finest level shown.
    ''' </summary>
    Private Sub ChangeVisualisation()
        ' Re-entrancy guard: changing chkDispCoul or chkDispArticles below fires their handlers,
        ' which call back here and must do nothing until this pass ends.
        Static bz As Boolean = False
        If Not bz Then
            bz = True
            With Me.fgResult
                Dim range As CellRange
                ' fg pour chgt temporaire
                If Not printingMode And Not Me.searchingMode Then
                    .BeginUpdate()
                    Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                End If
                ' Subtotal rows from the previous layout are cleared first; the flat branch or
                ' DisplayTree computes new ones.
                Me.ClearTotalRows()

                ' Articles imply colours, and hidden colours imply hidden articles. Because the
                ' first rule runs first, unchecking colours while articles are shown puts the
                ' colour check back, so articles must be unchecked first.
                If Me.chkDispArticles.Checked Then ' les articles sont affichés => les couleurs aussi
                    Me.chkDispCoul.Checked = True
                End If
                If Not Me.chkDispCoul.Checked Then ' si les couleurs ne sont pas affichées, les articles non
                    Me.chkDispArticles.Checked = False
                End If

                .Cols(RealIndex(colDef.coul)).Visible = Me.chkDispCoul.Checked
                .Cols(RealIndex(colDef.tail)).Visible = Me.chkDispArticles.Checked
                .Cols(RealIndex(colDef.idArt)).Visible = Me.chkDispArticles.Checked
                ' EAN also depends on the workstation setting.
                .Cols(RealIndex(colDef.ean)).Visible = Me.chkDispArticles.Checked And MyPoste.ShowEAN

                .Cols(RealIndex(colDef.nomMag)).Visible = Me.chkDispBC.Checked
                .Cols(RealIndex(colDef.numero)).Visible = Me.chkDispBC.Checked
                .Cols(RealIndex(colDef.dateCom)).Visible = Me.chkDispBC.Checked
                .Cols(RealIndex(colDef.dateLivr)).Visible = Me.chkDispBC.Checked
                .Cols(RealIndex(colDef.dateRegl)).Visible = Me.chkDispBC.Checked

                ' Columns from qteRest on never move, so they are addressed without RealIndex.
                .Cols(colDef.qteCom).Visible = Me.chkDispQteCom.Checked
                .Cols(colDef.PATCom).Visible = Me.chkDispQteCom.Checked And Me.chkDispPA.Checked

                .Cols(colDef.PAM).Visible = Me.chkDispPA.Checked
                .Cols(colDef.PATRest).Visible = Me.chkDispPA.Checked

                ' Comparison columns show only when the comparison box is on; FillGrid hides them
                ' again at the start of every search.
                .Cols(colDef.qteRestCompare).Visible = Me.chkDisplayStockComFourn.Checked
                .Cols(colDef.qteStock).Visible = Me.chkDisplayStockComFourn.Checked
                .Cols(colDef.diff).Visible = Me.chkDisplayStockComFourn.Checked

                ' ShowPen is applied to the columns DoubleClickGrid lets the user edit. PAM and
                ' PVM are always marked; qteCom is marked only when order and article detail are
                ' both shown, which is the quantity-editing condition. Client mode edits nothing,
                ' so nothing is marked.
                If Not Me.clientMode Then
                    ShowPen(colDef.PAM)
                    ShowPen(colDef.PVM)
                    If Me.chkDispBC.Checked AndAlso Me.chkDispArticles.Checked Then
                        ShowPen(colDef.qteCom)
                    Else
                        HidePen(colDef.qteCom)
                    End If
                End If

                ' on remplace les titres
                If Me.chkDispPA.Checked Then
                    range = Me.fgResult.GetCellRange(0, colDef.qteRest, 0, colDef.PATRest)
                    range.Data = "Restant"
                    range = Me.fgResult.GetCellRange(0, colDef.qteCom, 0, colDef.PATCom)
                    range.Data = "Commandé"
                Else
                    range = Me.fgResult.GetCellRange(0, colDef.qteRest, 0, colDef.PATRest)
                    range.Data = "Rest."
                    range = Me.fgResult.GetCellRange(0, colDef.qteCom, 0, colDef.PATCom)
                    range.Data = "Com."

                End If

                ' mise en ordre des colonnes
                If Me.chkDispArticles.Checked Then
                    If Me.RealIndex(colDef.idArt) <> colDef.idArt Then
                        Me.fgResult.Cols(Me.RealIndex(colDef.idArt)).Move(colDef.idArt)
                    End If
                    If Me.RealIndex(colDef.ean) <> colDef.ean Then
                        Me.fgResult.Cols(Me.RealIndex(colDef.ean)).Move(colDef.ean)
                    End If
                Else
                    If Me.RealIndex(colDef.ean) = colDef.ean Then
                        Me.fgResult.Cols(colDef.ean).Move(colDef.idBon)
                    End If
                    If Me.RealIndex(colDef.idArt) = colDef.idArt Then
                        Me.fgResult.Cols(colDef.idArt).Move(colDef.idBon)
                    End If
                End If
                If Me.chkDispCoul.Checked Then
                    If Me.RealIndex(colDef.coul) <> colDef.coul Then
                        Me.fgResult.Cols(Me.RealIndex(colDef.coul)).Move(colDef.coul)
                    End If
                ElseIf Me.RealIndex(colDef.coul) = colDef.coul Then
                    Me.fgResult.Cols(colDef.coul).Move(colDef.idBon)
                End If

                ' Full detail (orders, colours and articles): rows are sorted across columns 0 to
                ' idBon and totals are computed, without a tree.
                If Me.chkDispBC.Checked And Me.chkDispCoul.Checked And Me.chkDispArticles.Checked Then
                    If Me.dataRows <> 0 Then
                        ' tri à la main
                        range = Me.fgResult.GetCellRange(Me.firstDataRow, 0, Me.lastDataRow, colDef.idBon)
                        ' Sorting on every key column from the left groups rows by supplier,
                        ' category, model and so on down to the order.
                        .Sort(SortFlags.Ascending, range)

                        Me.ComputeTotal()
                    End If

                    Me.isTreeMode = False

                ElseIf Me.chkDispArticles.Checked Then
                    ' Otherwise the tree groups on the finest visible level. Articles use EAN and
                    ' colours use coul, both read directly because shown columns sit at their home
                    ' index. The order id is read through RealIndex because hidden columns have
                    ' shifted it. With nothing else shown, rows group by model alone.
                    DisplayTree(colDef.ean)
                ElseIf Me.chkDispCoul.Checked Then
                    DisplayTree(colDef.coul)
                ElseIf Me.chkDispBC.Checked Then
                    DisplayTree(RealIndex(colDef.idBon))
                Else
                    DisplayTree(colDef.model)
                End If

                .AutoSizeCols()
                .AutoSizeRows()
                ' Row sizing, the totals display and the edit-order button are refreshed only for
                ' interactive display; the button is visible only while order columns are shown.
                If Not printingMode And Not searchingMode Then
                    Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                    .EndUpdate()
                    If Me.dataRows <> 0 Then
                        Me.DisplayTotalCorrectly()
                    End If
                    Me.btEditBC.Visible = chkDispBC.Checked
                End If
            End With ' me.fgResult
            bz = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the subtotal tree on one grouping column; it does nothing when the search returned no
    ''' rows.
    ''' </summary>
    Private Sub DisplayTree(treeCol As Integer)
        If Me.dataRows <> 0 Then
            With Me.fgResult
                ' tri à la main
                Dim range As CellRange = .GetCellRange(Me.firstDataRow, 0, Me.lastDataRow, treeCol)
                .Sort(SortFlags.Ascending, range)

                Me.ComputeTotal()
                ' bug de propriétés des colonnes
                Me.RefreshTotal("", treeCol)
                .Tree.Show(treeCol)
                Me.isTreeMode = True
                ' recalcul des produits avec la qtt commandée
                For Each nodeRow As Row In Me.NodeRows
                    nodeRow(colDef.PAM) = CDbl(nodeRow(colDef.PATCom)) / CDbl(nodeRow(colDef.qteCom))
                    nodeRow(colDef.PVM) = CDbl(nodeRow(colDef.PVT)) / CDbl(nodeRow(colDef.qteCom))
                    ' Each node copies columns 0 to idBon from its first child row, so edits, zoom
                    ' and order editing started on a node read a real model, type and order id.
                    For i = colDef.fourn To colDef.idBon
                        nodeRow(i) = Me.fgResult(nodeRow.Index + 1, i)
                    Next i
                Next
            End With ' me.fgResult
        End If
    End Sub

    ''' <summary>
    ''' Runs the query for the current mode, copies every row into the grid and returns that row
    ''' count; on an empty result it returns 0 right after closing the database search. When the
    ''' comparison is on, a second fill of the supplier view, restricted to the depot, adds
    ''' per-article incoming quantities, current depot stock and a balance.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim ret As Integer

        Me.chkDispBC.Enabled = True
        ' Comparison columns start hidden; ChangeVisualisation shows them again if the box is on.
        Me.fgResult.Cols(colDef.qteRestCompare).Visible = False
        Me.fgResult.Cols(colDef.qteStock).Visible = False
        Me.fgResult.Cols(colDef.diff).Visible = False

        Me.ucDateSel.Store()

        ' currentDV must be set before Fill, because the BeforeFill handler builds its filters on
        ' this view's table.
        If Me.clientMode Then
            currentDV = Me.dvRechStockComGC
        Else
            currentDV = Me.dvRechStockCom
        End If
        Me.BeginDatabaseSearch()
        Me.DSRechStockCom.Clear()
        ' alimente le dataset
        Me.DSRechStockCom.Fill(New String() {currentDV.TableViewName})

        If currentDV.Count = 0 Then
            Me.EndDatabaseSearch()
            Return 0
        End If

        Me.EndDatabaseSearch()

        For currentRow As Integer = 0 To currentDV.Count - 1
            ' Progress is passed as a fraction of the row count.
            Me.StepProgressBar(currentRow / currentDV.Count)
            Dim dvRow As C1DataRow = currentDV(currentRow)
            Dim gridRow As Row = Me.fgResult.Rows.Add

            gridRow(colDef.fourn) = dvRow("nomFourn")
            gridRow(colDef.cat) = dvRow("cat")
            gridRow(colDef.scat) = dvRow("SCat")
            gridRow(colDef.model) = dvRow("nomMod")
            gridRow(colDef.idMod) = dvRow("idMod")

            ' Columns that a previous ChangeVisualisation may have moved are written through
            ' RealIndex.
            gridRow(RealIndex(colDef.coul)) = dvRow("nomCoul")
            gridRow(RealIndex(colDef.idCoul)) = dvRow("idCoul")
            gridRow(RealIndex(colDef.tail)) = dvRow("nomTail")
            gridRow(RealIndex(colDef.idArt)) = dvRow("idArt")
            gridRow(RealIndex(colDef.ean)) = dvRow("CodeB_EAN")
            gridRow(RealIndex(colDef.nomMag)) = dvRow("nomMag")

            gridRow(RealIndex(colDef.type)) = dvRow("type")
            gridRow(RealIndex(colDef.numero)) = dvRow("numero")
            gridRow(RealIndex(colDef.dateCom)) = dvRow("dateCom")
            gridRow(RealIndex(colDef.dateLivr)) = dvRow("dateLiv")
            gridRow(RealIndex(colDef.dateRegl)) = dvRow("dateRegl")
            gridRow(RealIndex(colDef.idBon)) = dvRow("idCom")

            gridRow(colDef.qteRest) = dvRow("qteRest")

            gridRow(colDef.qteCom) = dvRow("qteCom")
            gridRow(colDef.PATCom) = dvRow("PACom")
            ' The unit purchase price is the ordered total over the ordered quantity, and the
            ' remaining total is that unit price times the remaining quantity: 120 for 10 units
            ' with 4 left gives PAM 12 and PATRest 48. Division is done in Double, so a zero
            ' quantity yields an infinite or NaN value rather than an exception.
            gridRow(colDef.PAM) = CDbl(dvRow("PACom")) / CDbl(dvRow("qteCom"))
            gridRow(colDef.PATRest) = CDbl(gridRow(colDef.PAM)) * CDec(gridRow(colDef.qteRest))

            gridRow(colDef.PVT) = dvRow("PVCom")
            ' The unit selling price follows the same rule, from the ordered selling total.
            gridRow(colDef.PVM) = CDbl(dvRow("PVCom")) / CDbl(dvRow("qteCom"))

            gridRow(colDef.idMag) = dvRow("idMag")
        Next

        ' Only rows of the first fill are counted; the comparison fill adds values to existing
        ' rows, not new rows.
        ret = Me.currentDV.Count

        ' affichage des données qui sont en cours dans la réception (mode compare)
        If Me.chkDisplayStockComFourn.Checked Then
            ' Switching to the supplier view with compareMode set makes BeforeFill drop the idExp
            ' filter and keep only lines whose store is the depot.
            clientMode = False
            compareMode = True

            ' affichage des produits du dépôt
            ' alimente le dataset
            currentDV = dvRechStockCom
            Me.DSRechStockCom.Clear()
            Me.DSRechStockCom.Fill(New String() {currentDV.TableViewName})
            ' The remaining quantities of those lines are summed per article: two lines of 6 and 4
            ' for one idArt give 10.
            Dim dico As New Dictionary(Of Long, Decimal)
            For currentRow As Integer = 0 To currentDV.Count - 1
                Dim idArt As Long = CLng(currentDV(currentRow)("idArt"))
                If dico.ContainsKey(idArt) Then
                    dico(idArt) += CDec(currentDV(currentRow)("qteRest"))
                Else
                    dico.Add(idArt, CDec(currentDV(currentRow)("qteRest")))
                End If
            Next

            ' affectation des quantités au stock dépôt
            For currentRow As Integer = fixedRows To Me.fgResult.Rows.Count - 1
                Dim idArt As Long = CLng(Me.fgResult.Item(currentRow, RealIndex(colDef.idArt)))
                ' si l'article est en stock dépôt, on affecte la quantité et on le retire du dico (optimisation)
                If dico.ContainsKey(idArt) Then
                    Me.fgResult.Item(currentRow, colDef.qteRestCompare) = dico(idArt)
                    dico.Remove(idArt)
                End If
            Next

            ' affectation du stock de la réception en cours
            Dim ligneReception As New Dictionary(Of Long, Integer)
            Using dc As New dcStockDataContext(gDBConfigMgr.cxString)
                For currentRow As Integer = fixedRows To Me.fgResult.Rows.Count - 1
                    Dim idArt As Long = CLng(Me.fgResult.Item(currentRow, RealIndex(colDef.idArt)))

                    ' si le produit est déjà dans la liste, la première ligne porte le stock total
                    If Not ligneReception.ContainsKey(idArt) Then
                        ligneReception.Add(idArt, currentRow)
                        ' Single requires exactly one depot stock row for the article and throws
                        ' otherwise.
                        Me.fgResult.Item(currentRow, colDef.qteStock) = (From s In dc.StockMags
                                Where s.idMag = gIdDepot And s.idArt = idArt
                                Select s.quantite).Single()
                        ' Balance = depot stock + depot incoming − remaining on this row. Later
                        ' rows of the same article subtract their own remaining from the first
                        ' row's balance, and their empty comparison cell counts as 0. Stock 3,
                        ' incoming 10 and rows with 4 and 5 left give 9, then 4.
                        Me.fgResult.Item(currentRow, colDef.diff) = CDec(Me.fgResult.Item(currentRow, colDef.qteStock)) + CDec(Me.fgResult.Item(currentRow, colDef.qteRestCompare)) - CDec(Me.fgResult.Item(currentRow, colDef.qteRest))
                    Else
                        With Me.fgResult
                            Dim idLig As Integer = ligneReception(idArt)
                            .Item(idLig, colDef.diff) = CDec(.Item(idLig, colDef.diff)) + CDec(.Item(currentRow, colDef.qteRestCompare)) - CDec(.Item(currentRow, colDef.qteRest))
                        End With
                    End If

                Next
            End Using
            ' on remet en mode par défaut
            clientMode = True
            compareMode = False
        End If

        Return ret
    End Function

    Protected Overrides Sub PostFillGrid()
        ' Applies the display options to the freshly filled grid before the base post-fill step.
        Me.ChangeVisualisation()
        MyBase.PostFillGrid()
    End Sub

    Protected Overrides Sub PrepareHeaders()
        ' Puts a first header line, naming the date the period applies to, above the default date
        ' header, and adds a product filter table when a filter is set.
        Me.SetDefaultHeaderTable(Me.ucDateSel)
        Me.headerTable.Rows.Insert(0)
        Select Case comDateRangeType
            Case DateComFilterType.com
                Me.headerTable.Cells(0, 0).Text = My.Resources.TxtRechercheSurLaPeriodeDeCommande
            Case DateComFilterType.livr
                Me.headerTable.Cells(0, 0).Text = My.Resources.TxtRechercheSurLaPeriodeDeLivraison
            Case DateComFilterType.regl
                Me.headerTable.Cells(0, 0).Text = My.Resources.TxtRechercheSurLaPeriodeDeReglement
        End Select

        If Me.UcProdFilter1.HasFilter Then
            Me.filterTable = Me.UcProdFilter1.GetFilterHeader(Me.cp)
        End If
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return Me.Text
    End Function

    Protected Overrides Sub PostPrintGrid()
        ' Only detailed prints run the base post-print step; printingDetail is then cleared unless
        ' printAgain is set.
        If Me.printingDetail Then
            MyBase.PostPrintGrid()
            If Not Me.printAgain Then
                Me.printingDetail = False
            End If
        End If
    End Sub

    Private WithEvents ucStockCom As ucCTLStockCom

    ''' <summary>
    ''' Prints one detail block per model. Every row's printed flag is cleared first; then the first
    ''' unprinted row of each model builds a fresh stock-on-order control for that model, order type
    ''' and date type, and prints it into cp. The control's header event marks every row of that
    ''' model as printed, so later rows of the same model are skipped.
    ''' </summary>
    Protected Overrides Sub PrintDetails(status As Object)
        Dim progress As IProgressCallback = CType(status, IProgressCallback)
        Dim selectCols() As String = {dvLigneStockCom.TableViewName}
        Dim lblFC As New FilterConditions

        ' paramètres d'impression
        Me.printOptions.docTitle = "Impression des stocks en commande"
        Me.printOptions.singleCTL = False

        Try
            ' Progress runs over the data row indices, and StepTo receives the current row.
            progress.Begin(Me.firstDataRow, Me.lastDataRow)
            For currentRow As Integer = Me.firstDataRow To Me.lastDataRow
                ' Flags are reset first, so rows marked by a previous print are printed again.
                Me.fgResult(currentRow, colDef.isPrinted) = False
            Next
            Me.cp.NewLine(2)
            For currentRow As Integer = Me.firstDataRow To Me.lastDataRow
                If Not CBool(Me.fgResult(currentRow, colDef.isPrinted)) Then
                    Me.currentPrintRow = currentRow

                    ' Abort is checked once per printed model; Exit Sub still runs the Finally
                    ' block that ends progress.
                    If progress.IsAborting Then
                        Exit Sub
                    End If
                    progress.SetText("Impression modèle: " & CStr(Me.fgResult(currentRow, colDef.model)))
                    progress.StepTo(currentRow)

                    ' Gives up the rest of the time slice between models.
                    Thread.Sleep(0)

                    Me.idModPrint = CInt(Me.fgResult(currentRow, colDef.idMod))
                    Dim destExp As DestType = CType(CInt(Me.fgResult(currentRow, RealIndex(colDef.type))), DestType)

                    ' The previous control is disposed before a new one is built for each model.
                    If Me.ucStockCom IsNot Nothing Then
                        Me.ucStockCom.Dispose()
                    End If
                    ucStockCom = New ucCTLStockCom
                    Me.ucStockCom.SetPrintMode(Me.printOptions)

                    Me.ucStockCom.ChangeDisplayMode(CTLDisplayMode.CmdFrs, False)
                    Me.ucStockCom.SetData(Me.idModPrint, Me.comDateRangeType)
                    ' The order type follows the destination stored in the type column; any other
                    ' value leaves SetModeBon uncalled.
                    Select Case destExp
                        Case DestType.Frs
                            Me.ucStockCom.SetModeBon(TypeBon.CmdFrs, ModeVisualisation.Print)
                        Case DestType.Client
                            Me.ucStockCom.SetModeBon(TypeBon.CmdCli, ModeVisualisation.Print)
                        Case DestType.Depot
                            Me.ucStockCom.SetModeBon(TypeBon.CmdDépôtInterne, ModeVisualisation.Print)
                    End Select

                    Dim isCTL As Boolean
                    Me.ucStockCom.RefreshCtrl(isCTL)

                    Me.ucStockCom.PrintControl(Me.cp)
                End If
            Next
        Catch ex As ThreadAbortException
            ' normal
        Catch ex As ThreadInterruptedException
            ' normal
        Finally
            If Not progress Is Nothing Then
                progress.End()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raised when the control prints its header. It prints the model heading and flags every row
    ''' from currentPrintRow down that has the same model, wherever that row sits, so PrintDetails
    ''' does not print the model again.
    ''' </summary>
    Private Sub ucStat_PrintingCTLHeader(ByVal sender As Object, ByVal e As PrintCTLHeaderEventArgs) Handles ucStockCom.PrintingCTLHeader
        Me.ucStockCom.PrintModeleHeader(Me.idModPrint)
        ' marquer les lignes comme affichées
        For iRow As Integer = Me.currentPrintRow To Me.lastDataRow
            If CInt(Me.fgResult.Item(iRow, colDef.idMod)) = CInt(Me.fgResult.Item(Me.currentPrintRow, colDef.idMod)) Then
                Me.fgResult.Item(iRow, colDef.isPrinted) = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Outside client mode and on a non-empty cell, there are two edits. Double-clicking the
    ''' ordered quantity, with order and article detail shown, edits ordered quantities;
    ''' double-clicking a unit purchase or selling price edits model prices. Any other case goes to
    ''' the base handler, and both edits write to the database and then rerun the search.
    ''' </summary>
    Protected Overrides Sub DoubleClickGrid(ByVal r As Integer, ByVal c As Integer)
        If Not clientMode AndAlso Not Me.fgResult(r, c) Is Nothing Then
            If c = colDef.qteCom AndAlso Me.chkDispBC.Checked AndAlso Me.chkDispArticles.Checked Then
                ' modification des quantités commandées
                ' on récupère toutes les lignes du groupe BC+article dans lesquelles on peut raisonnablement modifier la qtt commandée

                ' groupe de lignes correspondant au bon de commande modifé
                Dim lignes As New List(Of Integer)
                Dim idArt As Long = CLng(Me.fgResult(r, Me.RealIndex(colDef.idArt)))
                Dim numBC As String = CStr(Me.fgResult(r, Me.RealIndex(colDef.numero)))

                ' imposer une limite par les stocks restants
                Dim limiteSup As Decimal = Decimal.MinValue

                ' With a manual order number, the group is every row of the same article and the
                ' same number. With an empty number or automatic numbering, it is every row of the
                ' same article and the same order date, one per store.
                If Not String.IsNullOrEmpty(numBC) AndAlso Not gGlobalOptions.AutoNumBC Then ' double clic (sur bon non vide)=> sélectionne le groupe de lignes correspondant au bon de commande modifé
                    For iRow As Integer = Me.firstDataRow To Me.lastDataRow
                        If CLng(Me.fgResult(iRow, Me.RealIndex(colDef.idArt))) = idArt AndAlso CStr(Me.fgResult(iRow, Me.RealIndex(colDef.numero))) = numBC Then
                            lignes.Add(iRow)
                            ' qteCom - qteRest is the quantity already received, for example
                            ' 10 - 4 = 6. The largest of these over the group is passed to
                            ' the input dialog as the limit.
                            limiteSup = Math.Max(limiteSup, CDec(Me.fgResult(iRow, colDef.qteCom)) - CDec(Me.fgResult(iRow, colDef.qteRest)))
                        End If
                    Next
                Else ' double clic (sur bon vide)=> sélectionne le groupe de lignes VIDES correspondant au même magasin dans toute la grille
                    Dim listMag As New List(Of Integer)
                    ' Direct colDef.dateCom works here because, with colours and articles shown,
                    ' no column has been moved.
                    Dim dateCom As DateTime = CDate(Me.fgResult(r, colDef.dateCom))
                    For iRow As Integer = Me.firstDataRow To Me.lastDataRow
                        If CLng(Me.fgResult(iRow, Me.RealIndex(colDef.idArt))) = idArt AndAlso CDate(Me.fgResult(iRow, Me.RealIndex(colDef.dateCom))) = dateCom Then
                            ' une seule fois par magasin
                            If listMag.Contains(CInt(Me.fgResult(iRow, colDef.idMag))) Then
                                lignes.Clear()
                                Exit For
                            End If

                            listMag.Add(CInt(Me.fgResult(iRow, colDef.idMag)))
                            lignes.Add(iRow)
                            limiteSup = Math.Max(limiteSup, CDec(Me.fgResult(iRow, colDef.qteCom)) - CDec(Me.fgResult(iRow, colDef.qteRest)))
                        End If
                    Next
                End If

                'modification de la quantité par l'utilisateur
                If lignes.Count > 1 Then
                    If SyvozaMessage.Show("Voulez vous appliquer la modification de quantité aux " & CStr(lignes.Count) & " bons de commande correspondant ?", "Modification quantité commandée", SyvozaMessageBoxButtons.YesNo,
                                      MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        lignes.Clear()
                    End If
                End If

                ' si l'utilisateur a refusé, on ne prend que la ligne de l'utilisateur
                If lignes.Count = 0 Then
                    ' Falls back to the clicked row, with its own received quantity as the limit.
                    lignes.Add(r)
                    limiteSup = CDec(Me.fgResult(r, colDef.qteCom)) - CDec(Me.fgResult(r, colDef.qteRest))
                End If

                Dim newQty As Decimal = CDec(Me.fgResult(r, colDef.qteCom))
                ' The prompt starts at the clicked row's current quantity, and limiteSup is the
                ' bound passed ahead of Decimal.MaxValue. It is the largest quantity already
                ' received on the chosen rows.
                If cTools.EnterDecimalNumber("Nouvelle quantité à enregistrer", newQty, limiteSup, Decimal.MaxValue) Then
                    ' enregistremement dans la base de données de toutes les quantités
                    Using dc As New dcStockDataContext(gDBConfigMgr.cxString)
                        For Each iRowData In lignes
                            ' Each order gets the same new quantity for this article. The log
                            ' records the change as the new quantity minus that row's previous
                            ' ordered quantity, so going from 10 to 12 logs 2.
                            dc.UpdateQttComArtBC(CInt(Me.fgResult(iRowData, RealIndex(colDef.idBon))), idArt, newQty)

                            ' journalisation
                            Dim opLog As String = String.Format("Modification du bon de commande fournisseur N° {0} ({1}) du {2:dd/MM/yy}", Me.fgResult(iRowData, RealIndex(colDef.numero)), Me.fgResult(iRowData, RealIndex(colDef.fourn)), Me.fgResult(iRowData, RealIndex(colDef.dateCom)))
                            slCommun.Utils.LogOperation(CInt(Me.fgResult(iRowData, RealIndex(colDef.idMag))), opLog, Nothing, newQty - CDec(Me.fgResult(iRowData, RealIndex(colDef.qteCom))), TypeOperation.Modif, CInt(Me.fgResult(iRowData, RealIndex(colDef.idBon))), False, False)
                        Next
                    End Using

                    ' relance de la recherche
                    Me.ProcessStartSearch()
                End If

            ElseIf c = colDef.PAM OrElse c = colDef.PVM Then

                Dim newAmount As Double = CDbl(Me.fgResult(r, c))

                ' The prompt text mirrors the display: with articles shown the change covers the
                ' whole model, and without order columns it covers every order in the period.
                Dim dlgMsg As String = "Nouveau prix à enregistrer pour "
                If Me.chkDispArticles.Checked Then
                    dlgMsg = dlgMsg & "cet article et tout ceux du même modèle "
                Else
                    dlgMsg = dlgMsg & "ce modèle "
                End If
                If Me.chkDispBC.Checked Then
                    dlgMsg = dlgMsg & "dans ce bon de commande"
                Else
                    dlgMsg = dlgMsg & "dans tous les bons de commande de la période"
                End If

                If cTools.EnterCurrency(dlgMsg, newAmount) Then
                    Dim idMod As Integer = CInt(Me.fgResult(r, colDef.idMod))
                    ' Maps each order id to its first grid row, which is used for the log line;
                    ' the keys make sure each order is updated once.
                    Dim bonSet As New Dictionary(Of Integer, Integer)
                    ' dans ce bon de commande et pour ce modèle => seul + enfants ou tous les enfants
                    If Me.fgResult.Rows(r).IsNode Then
                        For Index = r + 1 To lastDataRow
                            If Me.fgResult.Rows(Index).IsNode Then
                                Exit For
                            End If
                            Dim idBon As Integer = CInt(Me.fgResult(Index, RealIndex(colDef.idBon)))
                            If Not bonSet.ContainsKey(idBon) Then
                                bonSet.Add(idBon, Index)
                            End If
                        Next
                    Else
                        bonSet.Add(CInt(Me.fgResult(r, RealIndex(colDef.idBon))), r)
                    End If

                    Using dc As New dcStockDataContext(gDBConfigMgr.cxString)
                        If c = colDef.PAM Then
                            For Each kvp In bonSet
                                ' Sets the purchase price of the whole model in that order, then
                                ' logs it against the store and order of the recorded row.
                                dc.UpdatePAModeleBC(idMod, kvp.Key, CDec(newAmount))
                                Dim aRow As Row = Me.fgResult.Rows(kvp.Value)
                                Dim opLog As String = String.Format("Modification du PA du modèle {0} du bon de commande fournisseur N°{1} ({2}) du {3:dd/MM/yy}", {aRow(RealIndex(colDef.model)), aRow(RealIndex(colDef.numero)), aRow(RealIndex(colDef.fourn)), aRow(RealIndex(colDef.dateCom))})
                                slCommun.Utils.LogOperation(CInt(aRow(RealIndex(colDef.idMag))), opLog, Nothing, Nothing, TypeOperation.Modif, CInt(aRow(RealIndex(colDef.idBon))), False, False)
                            Next
                        Else
                            ' c = colDef.PVM
                            For Each kvp In bonSet
                                dc.UpdatePVModeleBC(idMod, kvp.Key, CDec(newAmount))
                                Dim aRow As Row = Me.fgResult.Rows(kvp.Value)
                                Dim opLog As String = String.Format("Modification du PV du modèle {0} du bon de commande fournisseur N°{1} ({2}) du {3:dd/MM/yy}", {aRow(RealIndex(colDef.model)), aRow(RealIndex(colDef.numero)), aRow(RealIndex(colDef.fourn)), aRow(RealIndex(colDef.dateCom))})
                                slCommun.Utils.LogOperation(CInt(aRow(RealIndex(colDef.idMag))), opLog, Nothing, Nothing, TypeOperation.Modif, CInt(aRow(RealIndex(colDef.idBon))), False, False)
                            Next
                        End If
                    End Using

                    ' relance de la recherche
                    Me.ProcessStartSearch()
                End If
            Else
                MyBase.DoubleClickGrid(r, c)
            End If
        Else
            MyBase.DoubleClickGrid(r, c)
        End If
    End Sub

    ''' <summary>
    ''' Opens the order-line detail for the row's model in the mode that matches the row's
    ''' destination type, with the current date type. Column 4 is idMod, which never moves.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        Dim typeExp As DestType = CType(CInt(gridRow(RealIndex(colDef.type))), DestType)
        Using dlgZoom As New frmLigneStockCom
            Select Case typeExp
                Case DestType.Frs
                    dlgZoom.SetMode(TypeBon.CmdFrs, ModeVisualisation.Normal)
                Case DestType.Client
                    dlgZoom.SetMode(TypeBon.CmdCli, ModeVisualisation.Normal)
                Case DestType.Depot
                    dlgZoom.SetMode(TypeBon.CmdDépôtInterne, ModeVisualisation.Normal)
            End Select
            dlgZoom.ShowDialog(CInt(gridRow(4)), Me.comDateRangeType)
        End Using
    End Sub

    ''' <summary>
    ''' Opens the order on the current grid row in the detail form for its destination type, and
    ''' reruns the search when that form closes with OK; an unknown type raises an exception. On a
    ''' node row it reads the order that DisplayTree copied there.
    ''' </summary>
    Private Sub EditBon()
        Dim idBon As Integer = CInt(Me.fgResult.Item(Me.fgResult.Row, Me.RealIndex(colDef.idBon)))
        Dim typeExp As DestType = CType(CInt(Me.fgResult.Item(Me.fgResult.Row, Me.RealIndex(colDef.type))), DestType)

        Dim dlgBon As frmDetailBon
        Select Case typeExp
            Case DestType.Frs
                dlgBon = New frmDetailBC
            Case DestType.Client
                dlgBon = New Syvoza.Detail.dtBons2.frmDetailBCClient
            Case DestType.Depot
                dlgBon = New frmDetailBCInterne
            Case Else
                Throw New slTools.cTools.SyvozaException("Type d’expéditeur non reconnu: " & CStr(typeExp))
        End Select
        If dlgBon.ShowDialog(idBon, slBaseGrid.defs.AutoPrintMode.None) = Windows.Forms.DialogResult.OK Then
            Me.ProcessStartSearch()
        End If
        dlgBon.Dispose()
        dlgBon = Nothing
    End Sub

#Region "Handlers"
    ''' <summary>
    ''' Each display checkbox only re-renders the grid; no new query is run.
    ''' </summary>
    Private Sub chkDispQteCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDispQteCom.CheckedChanged
        ChangeVisualisation()
    End Sub

    Private Sub chkDispCoul_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDispCoul.CheckedChanged
        ChangeVisualisation()
    End Sub

    Private Sub chkDispArticles_CheckedChanged(sender As Object, e As EventArgs) Handles chkDispArticles.CheckedChanged
        ChangeVisualisation()
    End Sub

    Private Sub chkDispBC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDispBC.CheckedChanged
        ChangeVisualisation()
    End Sub

    Private Sub chkDispPA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDispPA.CheckedChanged
        ' A hidden PA box may not stay checked; unchecking it fires this handler again, which then
        ' re-renders.
        If Me.chkDispPA.Checked AndAlso Not Me.chkDispPA.Visible Then
            Me.chkDispPA.Checked = False
        Else
            ChangeVisualisation()
        End If
    End Sub

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        ' Filter and date changes disable the action buttons, since the grid no longer matches the
        ' criteria.
        EnableActionButtons(False)
    End Sub

    Private Sub ucDateSel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateSel.ValueChanged
        EnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' Picks, from the radio buttons, the date column used by the period filter and the header,
    ''' retitles the date selector and disables the action buttons.
    ''' </summary>
    Private Sub ChangeDateType()
        If rbCommande.Checked Then
            Me.comDateRangeType = DateComFilterType.com
            Me.ucDateSel.TitleText = My.Resources.TxtPeriodeCommande
        ElseIf rbLivraison.Checked Then
            Me.comDateRangeType = DateComFilterType.livr
            Me.ucDateSel.TitleText = My.Resources.TxtPeriodeLivraison
        Else
            Me.comDateRangeType = DateComFilterType.regl
            Me.ucDateSel.TitleText = My.Resources.TxtPeriodeReglement
        End If
        EnableActionButtons(False)
    End Sub

    Private Sub rbCommande_CheckedChanged(sender As Object, e As EventArgs) Handles rbCommande.CheckedChanged
        ChangeDateType()
    End Sub

    Private Sub rbLivraison_CheckedChanged(sender As Object, e As EventArgs) Handles rbLivraison.CheckedChanged
        ChangeDateType()
    End Sub

    Private Sub rbReglement_CheckedChanged(sender As Object, e As EventArgs) Handles rbReglement.CheckedChanged
        ChangeDateType()
    End Sub

    Private Sub btEditBC_Click(sender As Object, e As EventArgs) Handles btEditBC.Click
        If Me.dataRows <> 0 Then
            EditBon()
        End If
    End Sub

    Private Sub btPrintDetail_Click(sender As Object, e As EventArgs) Handles btPrintDetail.Click
        ' Whether Shift is held is passed to ProcessPrintGrid; printingDetail is set only for this
        ' call, so PostPrintGrid runs its detail branch.
        Me.printingDetail = True
        Me.ProcessPrintGrid((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
        Me.printingDetail = False
    End Sub

    ' F6 pour impression détaillée
    Private Sub frmStockComRecherche_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F6 starts the same detailed print as the button, but only while that button is enabled;
        ' focus moves to the print button during printing and then returns to the grid.
        If e.KeyCode = Keys.F6 Then
            If Me.btPrintDetail.Enabled Then
                Me.printingDetail = True
                Me.btPrint.Select()
                Me.ProcessPrintGrid(e.Shift)
                Me.fgResult.Select()
                Me.printingDetail = False
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>Affichage du stock actuel du dépot et recalcul les quantités restantes </summary>
    Private Sub chkDisplayStockComFourn_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisplayStockComFourn.CheckedChanged
        ' While comparing, the order columns are switched off and their box is locked. The buttons
        ' are disabled because the grid must be searched again to gain the comparison data.
        If Me.chkDisplayStockComFourn.Checked Then
            Me.chkDispBC.Checked = False
            Me.chkDispBC.Enabled = False
        Else
            Me.chkDispBC.Enabled = True
        End If
        EnableActionButtons(False)
    End Sub

''' <summary>
''' Builds the filters for every Fill on the current view: the product filter text; the period on
''' the chosen date column; a remaining quantity above zero unless zero lines are requested; the
''' depot as sender in client mode; and the depot as store during the comparison fill.
''' </summary>
Private Sub DSRechStockCom_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSRechStockCom.BeforeFill
    Dim filter As String = Me.UcProdFilter1.Filter
    If filter.Length <> 0 Then
        e.Filter.Add(New FilterCondition(Me.DSRechStockCom, currentDV.TableViewName, filter))
    End If

    ' filtre sur la date
    Select Case comDateRangeType
        Case DateComFilterType.com
            e.Filter.Add(New FilterCondition(Me.DSRechStockCom, currentDV.TableViewName, Me.ucDateSel.SearchInterval("dateCom")))
        Case DateComFilterType.livr
            e.Filter.Add(New FilterCondition(Me.DSRechStockCom, currentDV.TableViewName, Me.ucDateSel.SearchInterval("dateLiv")))
        Case DateComFilterType.regl
            e.Filter.Add(New FilterCondition(Me.DSRechStockCom, currentDV.TableViewName, Me.ucDateSel.SearchInterval("dateRegl")))
    End Select

    If Not Me.chkWithRestIsZero.Checked Then
        e.Filter.Add(New FilterCondition(Me.DSRechStockCom, currentDV.TableViewName, "qteRest > 0"))
    End If

    ' filtre sur le magasin
    If clientMode Then
        e.Filter.Add(New FilterCondition(Me.DSRechStockCom, currentDV.TableViewName, "idExp = " & CStr(gIdDepot)))
    End If
    If compareMode Then
        e.Filter.Add(New FilterCondition(Me.DSRechStockCom, currentDV.TableViewName, "idMag = " & CStr(gIdDepot)))
    End If
End Sub
#End Region

    ''' <summary>
    ''' Persists the display checkboxes; the comparison box is not among them.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, Me.chkDispQteCom)
        gDialogOptMgr.SetOption(Me, Me.chkDispPA)
        gDialogOptMgr.SetOption(Me, Me.chkDispCoul)
        gDialogOptMgr.SetOption(Me, Me.chkDispBC)
        gDialogOptMgr.SetOption(Me, Me.chkWithRestIsZero)
        gDialogOptMgr.SetOption(Me, Me.chkDispArticles)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        ' Defaults when nothing is stored: purchase prices shown and every other box off.
        MyBase.LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, Me.chkDispArticles, False)
        gDialogOptMgr.GetOption(Me, Me.chkDispQteCom, False)
        gDialogOptMgr.GetOption(Me, Me.chkDispPA, True)
        gDialogOptMgr.GetOption(Me, Me.chkDispCoul, False)
        gDialogOptMgr.GetOption(Me, Me.chkDispBC, False)
        gDialogOptMgr.GetOption(Me, Me.chkWithRestIsZero, False)
    End Sub
End Class
