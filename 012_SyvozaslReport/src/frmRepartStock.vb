' Builds a stock-distribution dialog that groups stock, or open supplier orders, by a chosen
' criterion and shows quantities, amounts, shares and margin in a flex grid. The constructor hands
' the column list to the base report form and picks which grouping choices the user gets from
' their purchase-price rights and station type. The stock and order radio buttons drive
' SetTypeRepart, which rebinds the criterion combo and switches visible columns. FillGrid then
' maps the selected criterion to a report object that fills the grid. ComputeTotal adds share
' columns after the base totals, and DisplayGraph picks the column to chart.
Imports Syvoza.slCommun.defs
Imports Syvoza.slBase.defs
Imports VB = Microsoft.VisualBasic
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slReport.My

Public Class frmRepartStock

#Region "Variables"
    ''' <summary>
    ''' Column order fixes the indices used throughout this class: 0 rank, 1 label, 2 quantity, 3
    ''' quantity share, 4 amount, 5 amount share, 6 to 8 ordered/to receive/received amounts, 9 to
    ''' 11 the same quantities, 12 order share, 13 pv, 14 pa, 15 margin (colDef, then
    ''' stockColDef). Inserting or moving an entry means changing those enums too.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
            New cGridColDesc(Resources.ButtonRang, cGridColDesc.gridColType.gcTInteger),
            New cGridColDesc(Resources.ButtonFournisseur, cGridColDesc.gridColType.gcTString, 8),
            New cGridColDesc(Resources.ButtonQuantite, cGridColDesc.gridColType.gcTInteger, 2),
            New cGridColDesc(Resources.ButtonQtePercent, cGridColDesc.gridColType.gcPDouble, 8),
            New cGridColDesc(Resources.ButtonMontant, cGridColDesc.gridColType.gcTDouble, 2),
            New cGridColDesc(Resources.ButtonMontantPercent, cGridColDesc.gridColType.gcPDouble, 8),
            New cGridColDesc(Resources.ButtonMtCommande, cGridColDesc.gridColType.gcTDouble, 2),
            New cGridColDesc(Resources.ButtonMtARecevoir, cGridColDesc.gridColType.gcTDouble, 2),
            New cGridColDesc(Resources.ButtonMtRecu, cGridColDesc.gridColType.gcTDouble, 2),
            New cGridColDesc(Resources.ButtonQteCommandee, cGridColDesc.gridColType.gcTInteger, 2),
            New cGridColDesc(Resources.ButtonQteARecevoir, cGridColDesc.gridColType.gcTInteger, 2),
            New cGridColDesc(Resources.ButtonQteRecue, cGridColDesc.gridColType.gcTInteger, 2),
            New cGridColDesc(Resources.ButtonPercentCommande, cGridColDesc.gridColType.gcPDouble, 8),
            New cGridColDesc("pv", cGridColDesc.gridColType.gcTDouble, 3), ' Prix de vente
            New cGridColDesc("pa", cGridColDesc.gridColType.gcTDouble, 3), ' Prix d'achat
            New cGridColDesc(Resources.ButtonMargePrev, cGridColDesc.gridColType.gcPercent)} ' Marge prévisionnelle
    ''' <summary>
    ''' Holds whichever of the four stock criterion arrays the constructor picks; SetTypeRepart
    ''' binds it to cbEtat in stock mode.
    ''' </summary>
    Private listEtatStock As Array
    ''' <summary>
    ''' Criteria for a central station with purchase-price rights; the only set holding every stock
    ''' criterion.
    ''' </summary>
    Private listEtatStockCentral() As ListItem = {
        New ListItem(Resources.TxtFournisseurs, typeEtat.fourn),
        New ListItem("Groupe", typeEtat.groupe),
        New ListItem(Resources.TxtCategorie, typeEtat.categ),
        New ListItem(Resources.TxtPrixAchat, typeEtat.prixAchat),
        New ListItem(Resources.TxtPrixVente, typeEtat.prixVente),
        New ListItem(Resources.TxtSousCategorieCategorie, typeEtat.sCat),
        New ListItem("Couleur", typeEtat.coul),
        New ListItem(Resources.TxtTailleCategorie, typeEtat.taille),
        New ListItem(Resources.TxtCritere, typeEtat.critere),
        New ListItem(Resources.TxtModeleFournisseur, typeEtat.modelFourn),
        New ListItem(Resources.TxtModeleCategorie, typeEtat.modelCat),
        New ListItem(Resources.TxtMagasinFournisseur, typeEtat.boutiqueFourn),
        New ListItem(Resources.TxtMagasinCategorie, typeEtat.boutiqueCat),
        New ListItem(Resources.TxtMagasin, typeEtat.boutique)}

    ''' <summary>
    ''' Criteria for a till station: no criterion or store-based groupings.
    ''' </summary>
    Private listEtatStockCaisse() As ListItem = {
        New ListItem(Resources.TxtFournisseurs, typeEtat.fourn),
        New ListItem("Groupe", typeEtat.groupe),
        New ListItem(Resources.TxtCategorie, typeEtat.categ),
        New ListItem(Resources.TxtPrixAchat, typeEtat.prixAchat),
        New ListItem(Resources.TxtPrixVente, typeEtat.prixVente),
        New ListItem(Resources.TxtSousCategorieCategorie, typeEtat.sCat),
        New ListItem("Couleur", typeEtat.coul),
        New ListItem(Resources.TxtTailleCategorie, typeEtat.taille),
        New ListItem(Resources.TxtModeleFournisseur, typeEtat.modelFourn),
        New ListItem(Resources.TxtModeleCategorie, typeEtat.modelCat)}

    ''' <summary>
    ''' Same as the central set minus the purchase-price grouping, for users not allowed to see
    ''' purchase prices.
    ''' </summary>
    Private listEtatStockCentralNOPA() As ListItem = {
        New ListItem(Resources.TxtFournisseurs, typeEtat.fourn),
        New ListItem("Groupe", typeEtat.groupe),
        New ListItem(Resources.TxtCategorie, typeEtat.categ),
        New ListItem(Resources.TxtPrixVente, typeEtat.prixVente),
        New ListItem(Resources.TxtSousCategorieCategorie, typeEtat.sCat),
        New ListItem("Couleur", typeEtat.coul),
        New ListItem(Resources.TxtTailleCategorie, typeEtat.taille),
        New ListItem(Resources.TxtCritere, typeEtat.critere),
        New ListItem(Resources.TxtModeleFournisseur, typeEtat.modelFourn),
        New ListItem(Resources.TxtModeleCategorie, typeEtat.modelCat),
        New ListItem(Resources.TxtMagasinFournisseur, typeEtat.boutiqueFourn),
        New ListItem(Resources.TxtMagasinCategorie, typeEtat.boutiqueCat),
        New ListItem(Resources.TxtMagasin, typeEtat.boutique)}

    ''' <summary>
    ''' Till set minus the purchase-price grouping.
    ''' </summary>
    Private listEtatStockCaisseNOPA() As ListItem = {
        New ListItem(Resources.TxtFournisseurs, typeEtat.fourn),
        New ListItem("Groupe", typeEtat.groupe),
        New ListItem(Resources.TxtCategorie, typeEtat.categ),
        New ListItem(Resources.TxtPrixVente, typeEtat.prixVente),
        New ListItem(Resources.TxtSousCategorieCategorie, typeEtat.sCat),
        New ListItem("Couleur", typeEtat.coul),
        New ListItem(Resources.TxtTailleCategorie, typeEtat.taille),
        New ListItem(Resources.TxtModeleFournisseur, typeEtat.modelFourn),
        New ListItem(Resources.TxtModeleCategorie, typeEtat.modelCat)}

    ''' <summary>
    ''' Criteria offered in order mode; their values are the only ones handled by the order branch
    ''' of FillGrid.
    ''' </summary>
    Private listEtatStockCom() As ListItem = {
        New ListItem(Resources.TxtFournisseurs, typeEtat.commandeFourn),
        New ListItem(Resources.TxtCategorie, typeEtat.commandeCat)}

    ''' <summary>
    ''' Starting mode passed to ShowDialog and read by PostInitializeDialog to pick the first radio
    ''' button.
    ''' </summary>
    Private commandMode As Boolean
#End Region

#Region "Initialisation"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        ' Ajout de toute initialisation après l'appel InitializeComponent().
        MyBase.ColList = myColList
        ' The rank column is the first entry of myColList.
        rankCol = colDef.rang
        ' Two fixed header rows; PrepareGrid hides the first one.
        fixedRows = 2

        ' Purchase-price rights decide whether the purchase-price grouping is offered; the station
        ' type decides whether store and criterion groupings are.
        If slCommun.Utils.CanViewPA Then
            If MyPoste.IsCentral Then
                listEtatStock = listEtatStockCentral
            Else
                listEtatStock = listEtatStockCaisse
            End If
        Else
            If MyPoste.IsCentral Then
                listEtatStock = listEtatStockCentralNOPA
            Else
                listEtatStock = listEtatStockCaisseNOPA
            End If
        End If
        ' Ties the margin column to the pv and pa columns through the base form, passing margin
        ' first, then pv, then pa.
        AddAverageCol(stockColDef.margePrev, stockColDef.pv, stockColDef.pa)

    End Sub

    ' Affiche la feuille et la place dans la zone Mdi
    Public Shadows Function ShowDialog(Optional startWithCommandMode As Boolean = False) As DialogResult
        ' Stored before the base dialog is shown so PostInitializeDialog can read it. Because the
        ' method is Shadows, a call made through a base-type reference skips this and starts in
        ' stock mode.
        commandMode = startWithCommandMode
        SetIcon(My.Resources.StockRepart_16)
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        ' On a till station, reports are locked to the station's own store and the element
        ' selector is forced to a single, disabled selection.
        If MyPoste.IsCaisse Then
            gMagSelector.MonoSelection = MyPoste.IdMag
            elemSel.SingleSelection = True
            elemSel.InitSelectionMode()
            elemSel.Enabled = False
        End If
    End Sub

    Protected Overrides Sub PostInitializeDialog()
        ' Checking a radio button raises its CheckedChanged handler, which runs SetTypeRepart and
        ' binds the matching criterion list to cbEtat.
        If commandMode Then
            rbtCommande.Checked = True
            HelpIndex = HelpPage.CommandeRepartition
        Else
            rbtStock.Checked = True
            HelpIndex = HelpPage.StockRepartition
        End If
        ' Set after the radio button so the first item of the list just bound is selected.
        cbEtat.SelectedIndex = 0
    End Sub
#End Region

#Region "Méthodes surchargées"
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        ' Row 0 is the first of the two fixed rows set in the constructor.
        fgResult.Rows(0).Visible = False 'On masque la ligne "vide"
    End Sub

    ''' <summary>
    ''' True shows the order columns and hides the initial stock quantity and its share; False does
    ''' the reverse. Amount, amount-share and margin columns stay hidden whenever purchase prices
    ''' may not be seen, whatever the mode. The pv and pa columns are left untouched.
    ''' </summary>
    Private Sub DisplayStockCommCols(ByVal display As Boolean)
        With fgResult
            .Cols(colDef.quantite).Visible = Not display 'quantité initiale
            .Cols(colDef.pourcQte).Visible = Not display 'Pourcentage initial
            If slCommun.Utils.CanViewPA Then
                .Cols(colDef.montant).Visible = Not display 'Montant initial
                .Cols(colDef.pourcMnt).Visible = Not display 'Pourcentage initial
                .Cols(stockColDef.mntComm).Visible = display 'Montant commandé
                .Cols(stockColDef.mntARec).Visible = display 'Montant à recevoir
                .Cols(stockColDef.mntRecu).Visible = display 'Montant reçu
                .Cols(stockColDef.margePrev).Visible = display 'Marge prévisionnelle
            Else
                .Cols(colDef.montant).Visible = False 'Montant initial
                .Cols(colDef.pourcMnt).Visible = False 'Pourcentage initial
                .Cols(stockColDef.mntComm).Visible = False 'Montant commandé
                .Cols(stockColDef.mntARec).Visible = False 'Montant à recevoir
                .Cols(stockColDef.mntRecu).Visible = False 'Montant reçu
                .Cols(stockColDef.margePrev).Visible = False 'Marge prévisionnelle
            End If
            .Cols(stockColDef.qteComm).Visible = display
            .Cols(stockColDef.qteARec).Visible = display
            .Cols(stockColDef.qteRecu).Visible = display
            .Cols(stockColDef.pourcComm).Visible = display
        End With
    End Sub

    ''' <summary>
    ''' The grid is cleared first so results from the other mode are never shown under the new
    ''' columns.
    ''' </summary>
    Private Sub SetTypeRepart()
        CleanGrid()
        If rbtStock.Checked Then
            cbEtat.DataSource = listEtatStock
            chkPeriodeLivr.Enabled = False
            ucDRPeriode.Enabled = False
            DisplayStockCommCols(False)
            Text = Resources.TitleRepartitionDesStocks
            ' The graph button needs rows; dataRows is checked after CleanGrid.
            btGraph.Enabled = dataRows > 0
        Else
            cbEtat.DataSource = listEtatStockCom
            chkPeriodeLivr.Enabled = True
            ucDRPeriode.Enabled = True
            DisplayStockCommCols(True)
            If rbtARecevoir.Checked Then
                Text = Resources.TitleRepartitionDesStocksARecevoir
            Else
                Text = Resources.TitleRepartitionDesStocksEnCommande
            End If
            ' The graph button is disabled whenever order mode is set up.
            btGraph.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Every value in the criterion lists has a case below, and SetTypeRepart keeps cbEtat bound to
    ''' the list that matches the radio button, so stReport is set before use. The filter combos
    ''' passed to each report depend on the criterion: supplier-based groupings get category and
    ''' subcategory, category-based groupings get supplier.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim stReport As cBaseStockReport = Nothing

        ' Default before the Select: single-column sorting with amount as the current sort column;
        ' some cases below override this.
        fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
        ' currentSortCol is read again by DisplayGraph to choose the charted column.
        currentSortCol = colDef.montant
        If rbtStock.Checked Then
            ' Stock reports get a total row unless the criterion case turns it off.
            hasTotalRow = True
            Select Case CType(cbEtat.SelectedValue, typeEtat)
                Case typeEtat.fourn
                    stReport = New cStockFourn(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue))
                Case typeEtat.groupe
                    stReport = New cStockGroupe(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue))
                Case typeEtat.categ
                    stReport = New cStockCat(CInt(cbFourn.SelectedValue))
                Case typeEtat.prixAchat
                    stReport = New cBaseStockReport("R_RepartStockPrixAchat", -1, -1)
                    ' Price bands keep the order the report writes, with the label as the sort
                    ' reference; this also applies to sale price and size.
                    fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                    currentSortCol = colDef.libelle
                Case typeEtat.prixVente
                    stReport = New cBaseStockReport("R_RepartStockPrixVente", -1, -1)
                    fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                    currentSortCol = colDef.libelle
                Case typeEtat.sCat
                    stReport = New cStockSousCat(CInt(cbCategorie.SelectedValue))
                Case typeEtat.coul
                    stReport = New cStockCoul(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue))
                Case typeEtat.taille
                    stReport = New cStockTaille(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue))
                    fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                    currentSortCol = colDef.libelle
                Case typeEtat.critere
                    stReport = New cBaseStockReport("R_RepartStockCritere", -1, -1)
                    ' The criterion report is the only stock grouping built without a total row.
                    hasTotalRow = False
                Case typeEtat.boutiqueFourn
                    stReport = New cStockBoutFourn(CInt(cbFourn.SelectedValue))
                Case typeEtat.boutiqueCat
                    stReport = New cStockBoutCat(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue))
                Case typeEtat.boutique
                    ' Store-only grouping uses the same report class as store by category, with
                    ' both filters set to zero.
                    stReport = New cStockBoutCat(0, 0)
                Case typeEtat.modelFourn
                    stReport = New cStockModelFourn(CInt(cbFourn.SelectedValue))
                Case typeEtat.modelCat
                    stReport = New cStockModelCat(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue))
            End Select
        Else
            Select Case CType(cbEtat.SelectedValue, typeEtat)
                Case typeEtat.commandeFourn
                    ' Order reports take the date range, whether it applies to delivery or order
                    ' date, and whether only goods still to receive are counted.
                    stReport = New cStockCommFourn(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue),
                                                   ucDRPeriode.StartDateStr,
                                                   ucDRPeriode.EndDateStr,
                                                   chkPeriodeLivr.Checked, rbtARecevoir.Checked)
                Case typeEtat.commandeCat
                    stReport = New cStockCommCat(CInt(cbFourn.SelectedValue),
                                                 ucDRPeriode.StartDateStr,
                                                 ucDRPeriode.EndDateStr,
                                                 chkPeriodeLivr.Checked, rbtARecevoir.Checked)
            End Select
        End If

        stReport.useAllCrit = allCrit
        ' The flag tells the report whether it is filling stock or order data.
        FillGrid = stReport.FillGrid(fgResult, rbtStock.Checked)
        stReport = Nothing

        ' The label column is sortable only for size and price bands, where row order is
        ' meaningful. The setting is written both to the column description and to the grid column
        ' so they agree.
        If CInt(cbEtat.SelectedValue) = typeEtat.taille Or CInt(cbEtat.SelectedValue) = typeEtat.prixVente Or CInt(cbEtat.SelectedValue) = typeEtat.prixAchat Then
            ColList(colDef.libelle).AllowSorting = True
            fgResult.Cols(colDef.libelle).AllowSorting = True
        Else
            fgResult.Cols(colDef.libelle).AllowSorting = False
            ColList(colDef.libelle).AllowSorting = False
        End If

        ' Without purchase-price rights the amount columns are hidden, so rows are reordered by
        ' quantity, largest first.
        If Not slCommun.Utils.CanViewPA Then
            fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Descending, colDef.quantite)
        End If
    End Function

    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        ' The base call fills the total row first; the share columns below divide by it.
        MyBase.ComputeTotal(clearGrid)
        If rbtStock.Checked Then
            CalculTotaux()
        Else
            CalculTotauxCommande()
        End If
    End Sub

    ''' <summary>
    ''' Each share is the row value over the total row value. Example: quantities 30 and 10 with
    ''' total 40 give shares 0.75 and 0.25. A zero total leaves the share cells as they are instead
    ''' of dividing by zero.
    ''' </summary>
    Private Sub CalculTotaux()
        Dim Total As Double = CDbl(fgResult(totalRow, colDef.quantite))
        If Total <> 0 Then
            For i As Integer = firstDataRow To lastDataRow
                fgResult(i, colDef.pourcQte) = CDbl(fgResult(i, colDef.quantite)) / Total
            Next
        End If

        Total = CDbl(fgResult(totalRow, colDef.montant))
        If Total <> 0 Then
            For i As Integer = firstDataRow To lastDataRow
                fgResult(i, colDef.pourcMnt) = CDbl(fgResult(i, colDef.montant)) / Total
            Next
        End If
    End Sub

    ''' <summary>
    ''' Order share is computed from the amount column against its total, skipped when that total is
    ''' zero.
    ''' </summary>
    Private Sub CalculTotauxCommande()
        Dim Total As Double = CDbl(fgResult(totalRow, colDef.montant))
        If Total <> 0 Then
            For i As Integer = firstDataRow To lastDataRow
                fgResult(i, stockColDef.pourcComm) = CDbl(fgResult(i, colDef.montant)) / Total
            Next
        End If
    End Sub

    ''' <summary>
    ''' rbtARecevoir is the third mode, reached when neither stock nor order is checked.
    ''' </summary>
    Protected Overrides Function GetStartTitle() As String
        If rbtStock.Checked Then
            GetStartTitle = Resources.TitleRepartitionDesStocksGroupeePar
        ElseIf rbtCommande.Checked Then
            GetStartTitle = Resources.TitleRepartitionDesCommandesGroupeePar
        Else
            GetStartTitle = Resources.TitleRepartitionDesCommandesARecevoirGroupeePar
        End If
    End Function

    ''' <summary>
    ''' The period checkbox is enabled only in order mode, so stock titles get no suffix.
    ''' </summary>
    Protected Overrides Function GetEndTitle() As String
        If chkPeriodeLivr.Enabled Then
            If chkPeriodeLivr.Checked Then
                GetEndTitle = vbCrLf & Resources.TxtFiltrageSurLaPeriodeDeLivraison
            Else
                GetEndTitle = vbCrLf & Resources.TxtFiltrageSurLaPeriodeDeCommande
            End If
        Else
            GetEndTitle = ""
        End If
    End Function

    ''' <summary>
    ''' Chooses the charted column from the sort column and mode, using the column order of
    ''' myColList: 2 quantity, 4 amount, 6 ordered amount, 7 amount to receive, 9 ordered quantity,
    ''' 10 quantity to receive. Example: with purchase-price rights, in order mode sorted by amount
    ''' (4), column 4 is hidden, so the chart uses 6.
    ''' </summary>
    Protected Overrides Sub DisplayGraph()
        If slCommun.Utils.CanViewPA Then
            Select Case currentSortCol
                Case 2 'quantité
                    ' The stock quantity column is hidden in order mode, so the ordered quantity
                    ' column is charted instead.
                    colGraph = If(fgResult.Cols(2).Visible, 2, 9)
                Case 10
                    colGraph = 10
                Case Else
                    If rbtARecevoir.Checked Then
                        colGraph = 7
                    Else
                        colGraph = If(fgResult.Cols(4).Visible, 4, 6)
                    End If
            End Select
        Else
            ' Without purchase-price rights only quantity columns are visible, so amounts are
            ' never charted.
            If rbtARecevoir.Checked Then
                colGraph = 10
            Else
                colGraph = If(fgResult.Cols(2).Visible, 2, 9)
            End If
        End If
        Call MyBase.DisplayGraph()
    End Sub

#End Region

#Region "Gestion des événements"

    ''' <summary>
    ''' Keeps the date range title in line with the date the filter applies to, which GetEndTitle
    ''' also reports.
    ''' </summary>
    Private Sub chkPeriodeLivr_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPeriodeLivr.CheckedChanged
        If chkPeriodeLivr.Checked Then
            ucDRPeriode.TitleText = Resources.TxtPeriodeDeLivraison
        Else
            ucDRPeriode.TitleText = Resources.TxtPeriodeDeCommande
        End If
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so a switch may run SetTypeRepart twice.
    ''' Each run reads rbtStock.Checked again, so the final state is the same.
    ''' </summary>
    Private Sub rbtStock_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtStock.CheckedChanged
        SetTypeRepart()
    End Sub

    Private Sub rbtCommande_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtCommande.CheckedChanged
        SetTypeRepart()
    End Sub

#End Region

End Class
