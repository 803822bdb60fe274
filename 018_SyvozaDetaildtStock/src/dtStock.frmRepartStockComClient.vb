' Shows how ordered stock is split across stores and clients. The C1 data set is filled through a
' BeforeFill handler that applies the product filter, an order-date or delivery-date interval
' chosen by chkLivr, and the current depot. FillGrid then folds the returned rows into one grid
' row per idMag, with quantity and amount totals. PrepareGrid builds the two header rows and hides
' the amount columns for users who cannot view PA. The graph button or F6 opens a chart of up to
' 15 leading rows, and any change to the search criteria disables the action buttons.
Imports C1.Data
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmRepartStockComClient
    Inherits Syvoza.slBaseGrid.frmBaseRech

#Region "Column definition"
    ''' <summary>
    ''' Column indexes into the grid. Their order must match myColList, so adding a column means
    ''' changing both, and lastCol equals the column count (10).
    ''' </summary>
    Private Enum colDef
        order = 0
        dest
        qteCom
        qteRest
        qteRecu
        percentqteCom
        montantCom
        montantRest
        montantRecu
        idDest
        lastCol
    End Enum
#End Region

#Region "Grid structure"
    ''' <summary>
    ''' Columns 2 to 5 hold quantities and 6 to 8 hold amounts; the merged header ranges set in
    ''' PrepareGrid rely on these positions.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
    New cGridColDesc("Rang", cGridColDesc.gridColType.group),
    New cGridColDesc("Magasin/Client", cGridColDesc.gridColType.coltext),
    New cGridColDesc("Com.", cGridColDesc.gridColType.colint, 2),
    New cGridColDesc("A rec.", cGridColDesc.gridColType.colint, 2),
    New cGridColDesc("Reçu", cGridColDesc.gridColType.colint, 2),
    New cGridColDesc("% com.", cGridColDesc.gridColType.colpercent, 2),
    New cGridColDesc("Com.", cGridColDesc.gridColType.colprice, 2),
    New cGridColDesc("A rec.", cGridColDesc.gridColType.colprice, 2),
    New cGridColDesc("Reçu", cGridColDesc.gridColType.colprice, 2),
    New cGridColDesc("idDest", cGridColDesc.gridColType.group, 1)
}
#End Region

#Region "Init. form"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        If Not Me.DesignMode() Then
            'Ajout des composants utilisateurs
            Me.szDialog.Controls.Remove(UcProdFilter1)
            If Syvoza.slBase.defs.MyPoste.LoadSimpleProductFilter Then
                Me.UcProdFilter1 = New Syvoza.slStVt.ucProdFilterQuick(Me.UcProdFilter1)
            Else
                Me.UcProdFilter1 = New Syvoza.slStVt.ucProdFilter(Me.UcProdFilter1)
            End If

            Me.szDialog.Controls.Add(UcProdFilter1)
        End If
        'if sizer in design mode, strange things happen with control anchoring...
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        'definition de la grille de resultat
        Me.ColList = myColList

        Me.fgAllowEdit = False

        'definition du nombre de colonne a ne pas scroller
        Me.fixedRows = 2
        ' Keeps the rank and the store/client name visible while scrolling horizontally.
        Me.frozenCols = 2

        'Init Rank copl
        Me.rankCol = colDef.order

    End Sub

    Public Overloads Function ShowDialog(Optional ByVal clientMode As Boolean = False) As DialogResult
        ' Sets the icon and selects stores as the element type before the base dialog runs.
        SetIcon(My.Resources.Stock_Com_16)
        'definition du type d'element a selectionné
        Me.ElemSelectorType = Syvoza.slBase.FilterTableType.Magasin
        'appel de la css de base
        Return MyBase.ShowDialog()
    End Function

    Protected Overloads Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        'Initialisation des différent filtres
        UcProdFilter1.Init(False)
    End Sub

#End Region

#Region "Grid Action"
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        'Colonne des montants visible uniquement en accinf
        fgResult.Cols(colDef.montantCom).Visible = Utils.CanViewPA()
        fgResult.Cols(colDef.montantRest).Visible = Utils.CanViewPA()
        fgResult.Cols(colDef.montantRecu).Visible = Utils.CanViewPA()

        'Configuration des Header
        Dim rHeader As C1.Win.C1FlexGrid.Row = fgResult.Rows(0)
        ' Row 0 is the first of the two fixed rows. Writing the same text across a range and
        ' allowing merging lets the group titles span columns 2-5 and 6-8.
        rHeader.AllowMerging = True
        rHeader.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        rHeader.Style.Font = New System.Drawing.Font(rHeader.Style.Font, System.Drawing.FontStyle.Bold)

        fgResult.GetCellRange(0, 2, 0, 5).Data = "Quantité"
        fgResult.GetCellRange(0, 6, 0, 8).Data = "Montant"
    End Sub

    Protected Overrides Function FillGrid() As Integer
        Dim newRow As C1.Win.C1FlexGrid.Row = Nothing
        Dim lastMag As Integer = -1
        Dim total As Decimal = 0

        ' The data set is cleared and refilled on each search. Fill raises BeforeFill, where the
        ' current criteria become filter conditions.
        DSRepartStockComClient.Clear()
        DSRepartStockComClient.Fill()
        ' With no rows the function returns 0 without calling CleanGrid.
        If dvRepartStockComClient.Count = 0 Then
            FillGrid = 0
        Else
            CleanGrid()
            Dim i As Integer
            For i = 0 To dvRepartStockComClient.Count - 1
                With dvRepartStockComClient(i)

                    'Nouveau client
                    If CInt(.Item("idMag")) <> lastMag Then
                        ' A new grid row starts whenever idMag differs from the previous view row,
                        ' so only consecutive rows with the same idMag are summed together. For
                        ' example, idMag values 5, 5, 7 give two grid rows.
                        newRow = fgResult.Rows.Add()

                        newRow.Item(colDef.dest) = .Item("nomMag")

                        lastMag = CInt(.Item("idMag"))
                    End If

                    'Sommes
                    newRow.Item(colDef.qteCom) = CDec(newRow.Item(colDef.qteCom)) + CDec(.Item("qteCom"))
                    ' A new row's cells start empty, and CDec/CDbl turn Nothing into 0, so the
                    ' first addition just stores the source value. For example, two rows for one
                    ' store with qteCom 10 and 6 and qteRest 4 and 1 give 16 ordered and 5 still
                    ' to receive.
                    newRow.Item(colDef.qteRest) = CDec(newRow.Item(colDef.qteRest)) + CDec(.Item("qteRest"))

                    ' total is the grand ordered quantity over all view rows, used as the
                    ' denominator for each row's share.
                    total += CDec(.Item("qteCom"))

                    newRow.Item(colDef.montantCom) = CDbl(newRow.Item(colDef.montantCom)) + CDbl(.Item("PACom"))
                    newRow.Item(colDef.montantRest) = CDbl(newRow.Item(colDef.montantRest)) + CDbl(.Item("PARest"))

                End With

            Next
            'recalcul par client
            For i = fixedRows To fgResult.Rows.Count - 1
                ' The share is stored as a fraction for the percent column: 16 out of a total of
                ' 40 gives 0.4. Received is ordered minus still to receive, for quantities and
                ' amounts alike, so 16 - 5 = 11.
                fgResult.Item(i, colDef.percentqteCom) = CDec(fgResult.Item(i, colDef.qteCom)) / total
                fgResult.Item(i, colDef.qteRecu) = CDec(fgResult.Item(i, colDef.qteCom)) - CDec(fgResult.Item(i, colDef.qteRest))
                fgResult.Item(i, colDef.montantRecu) = CDbl(fgResult.Item(i, colDef.montantCom)) - CDbl(fgResult.Item(i, colDef.montantRest))
            Next
            ' Rows are ordered by ordered quantity, largest first. currentSortCol records this so
            ' DisplayGraph charts that column and takes the top rows.
            fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Descending, colDef.qteCom)
            currentSortCol = colDef.qteCom
            ' Number of data rows, excluding the two fixed header rows.
            Return fgResult.Rows.Count - fixedRows
        End If

    End Function
#End Region

#Region "Préparation header du rapport"
    Protected Overrides Sub PrepareHeaders()

        ' Fills the default header table from the date selector, then inserts a first row saying
        ' whether the period applies to delivery or order dates. This matches the date field
        ' chosen in BeforeFill.
        SetDefaultHeaderTable(ucDateSel)

        headerTable.Rows.Insert(0)
        If chkLivr.Checked Then
            headerTable.Cells(0, 0).Text = "Recherche sur la période de livraison"
        Else
            headerTable.Cells(0, 0).Text = "Recherche sur la période de commande"
        End If

        'Gestion des filtres 
        If UcProdFilter1.HasFilter Then
            ' The product filter summary goes into a separate filter table only when a product
            ' filter is active.
            Me.filterTable = UcProdFilter1.GetFilterHeader(Me.cp)
        End If

    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        GetTextReportHeader = Me.Text
    End Function
#End Region


    ' ------------------------------------------------------------------------------
    ' Affichage d'un graph : %ge de chaque client
    Private Sub DisplayGraph()
        ' At most 15 rows are charted, and fewer when the grid has fewer data rows.
        Const maxCol As Integer = 15
        Dim unit As String = ""
        Dim theRow As C1.Win.C1FlexGrid.Row
        Dim iCol As Integer
        Dim i As Integer
        Dim nData As Integer = System.Math.Min(maxCol, Me.dataRows)
        Dim xData As String() = New String(nData - 1) {}
        Dim yData As Double() = New Double(nData - 1) {}
        Dim extraData As String() = New String(nData - 1) {}

        ' The name and percent columns are not used as chart values and fall back to ordered
        ' quantity. Any other sort column is charted as is, and since the grid is sorted on it,
        ' the chart shows its leading rows.
        If currentSortCol = colDef.dest OrElse currentSortCol = colDef.percentqteCom Then
            iCol = colDef.qteCom
        Else
            iCol = currentSortCol
        End If

        For i = 0 To nData - 1
            theRow = fgResult.Rows(i + firstDataRow)
            xData(i) = CStr(theRow.Item(colDef.dest))
            yData(i) = CDbl(theRow.Item(iCol))
        Next

        ' Pour montrer les montant on utilise l'evenement F6 sur une colonne de quantité et inversement
        Using frm As New frmGraph
            ' An Int32 column gives a quantity chart with the ordered amount as hidden extra data.
            ' Any other type gives an amount chart carrying the ordered quantity, so each chart
            ' also exposes the other measure.
            If fgResult.Cols(iCol).DataType Is GetType(System.Int32) Then
                frm.SetData(xData, yData, "g", 0)
                frm.SetAxesText("Clients/Magasins", "Quantités")
                unit = "Montant com. (€)"
                For i = 0 To nData - 1
                    extraData(i) = String.Format("{0:c}", fgResult(i + firstDataRow, colDef.montantCom))
                Next
            Else
                frm.SetData(xData, yData, "c", 0)
                frm.SetAxesText("Clients/Magasins", "Montants (€)")
                unit = "Quantités com."
                For i = 0 To nData - 1
                    extraData(i) = CStr(fgResult(i + firstDataRow, colDef.qteCom))
                Next
            End If
            frm.AddHiddenData(unit, extraData)
            frm.RotateAxisX()
            frm.SetTitle(Me.GetTextReportHeader)
            frm.SetGrid(Me.fgResult)
            frm.ShowDialog()
        End Using
    End Sub

#Region "Controls events"
    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        ' A change to the product filter, the date selection or the date-type checkbox disables
        ' the action buttons.
        EnableActionButtons(False)
    End Sub

    Private Sub ucDateSel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateSel.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub chkLivr_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkLivr.CheckedChanged
        ' The date selector title follows the date the search uses. The same checkbox picks
        ' dateLiv or dateCom in the fill filter and the wording of the report header.
        If chkLivr.Checked Then
            ucDateSel.TitleText = My.Resources.TxtPeriodeLivraison
        Else
            ucDateSel.TitleText = My.Resources.TxtPeriodeCommande
        End If
        EnableActionButtons(False)
    End Sub


    Private Sub btGraph_Click(sender As System.Object, e As System.EventArgs) Handles btGraph.Click
        ' The button and F6 share the same guard, so the chart opens only when the graph button is
        ' both enabled and visible.
        If btGraph.Enabled AndAlso btGraph.Visible Then DisplayGraph()
    End Sub
    Private Sub frmRepartStockComGC_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F6 AndAlso btGraph.Enabled AndAlso btGraph.Visible Then DisplayGraph()
    End Sub
#End Region

    Private Sub DSRepartStockComGC_BeforeFill(sender As System.Object, e As FillEventArgs) Handles DSRepartStockComClient.BeforeFill
        ' Builds the query conditions from the current form state: the product filter only when
        ' non-empty, one date interval on dateLiv or dateCom, and always the current depot as
        ' idExp.
        Dim ProdFilter As String = UcProdFilter1.Filter
        If ProdFilter.Length <> 0 Then
            e.Filter.Add(New FilterCondition(DSRepartStockComClient, dvRepartStockComClient.TableViewName, ProdFilter))
        End If
        If chkLivr.Checked Then
            e.Filter.Add(New FilterCondition(DSRepartStockComClient, dvRepartStockComClient.TableViewName, ucDateSel.SearchInterval("dateLiv")))
        Else
            e.Filter.Add(New FilterCondition(DSRepartStockComClient, dvRepartStockComClient.TableViewName, ucDateSel.SearchInterval("dateCom")))
        End If
        ' The depot id is concatenated into the condition text and compared with idExp.
        e.Filter.Add(New FilterCondition(DSRepartStockComClient, dvRepartStockComClient.TableViewName, "idExp = " & slCommun.defs.gIdDepot))
    End Sub
End Class
