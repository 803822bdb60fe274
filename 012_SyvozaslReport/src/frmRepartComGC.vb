' Builds a report of customer orders split by supplier, category or colour, shown in a grid that
' this form configures on top of a shared base form. The constructor declares the column layout
' and report choices. FillGrid picks a report object from the selected grouping and lets it fill
' fgResult. ComputeTotal then adds each row's share of the total amount. The "to deliver" radio
' state and the delivery-period checkbox change the report query, the window title and the graph
' column. Columns tied to amounts and margin are shown only when CanViewPA allows it.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slBase

Public Class frmRepartComGC

    ''' <summary>
    ''' The grid columns follow the order of this list (colDef, then stockColDef, as the
    ''' cBaseStockReport fill writes them), so inserting or moving an entry means changing those
    ''' enums too.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
        New cGridColDesc(My.Resources.ButtonRang, cGridColDesc.gridColType.gNumber),
        New cGridColDesc(My.Resources.ButtonFournisseur, cGridColDesc.gridColType.gString, 8),
        New cGridColDesc(My.Resources.ButtonQuantite, cGridColDesc.gridColType.gNumber, 3),
        New cGridColDesc(My.Resources.ButtonQtePercent, cGridColDesc.gridColType.gPercent, 1),
        New cGridColDesc(My.Resources.ButtonMontant, cGridColDesc.gridColType.gMoney, 3),
        New cGridColDesc(My.Resources.ButtonMontantPercent, cGridColDesc.gridColType.gPercent, 1),
        New cGridColDesc(My.Resources.ButtonMtCommande, cGridColDesc.gridColType.gMoney, 2),
        New cGridColDesc("Mt. à livrer", cGridColDesc.gridColType.gMoney, 2),
        New cGridColDesc("Mt. livré", cGridColDesc.gridColType.gMoney, 2),
        New cGridColDesc(My.Resources.ButtonQteCommandee, cGridColDesc.gridColType.gNumber, 2),
        New cGridColDesc("Qte. à livrer", cGridColDesc.gridColType.gNumber, 2),
        New cGridColDesc("Qte. livrée", cGridColDesc.gridColType.gNumber, 2),
        New cGridColDesc(My.Resources.ButtonPercentCommande, cGridColDesc.gridColType.gPercent, 8),
        New cGridColDesc("pv", cGridColDesc.gridColType.gMoney, 3),
        New cGridColDesc("pa", cGridColDesc.gridColType.gMoney, 3),
        New cGridColDesc(My.Resources.ButtonMargePrev, cGridColDesc.gridColType.gPercentEvol)
        }

    ''' <summary>
    ''' Each item pairs a display text with the value that FillGrid reads back through
    ''' cbEtat.SelectedValue.
    ''' </summary>
    Private listEtatStockCom() As ListItem = {New ListItem(My.Resources.TxtFournisseurs, 16),
                                            New ListItem(My.Resources.TxtCategorie, 17),
                                            New ListItem("Couleur", 18)}

    ''' <summary>
    ''' InitializeComponent must run first because the following lines use designer controls.
    ''' ColList and fixedRows are set before any grid preparation uses them.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ColList = myColList
        rankCol = colDef.rang
        fixedRows = 2
        cbEtat.DataSource = listEtatStockCom
        ' Registers the margin column as an average computed from the pv and pa columns rather
        ' than a plain sum.
        AddAverageCol(stockColDef.margePrev, stockColDef.pv, stockColDef.pa)
    End Sub

    ''' <summary>
    ''' Shadows the base ShowDialog so the icon and supplier selector type are set before the dialog
    ''' opens.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        Me.SetIcon(My.Resources.StockRepart_16)
        ElemSelectorType = FilterTableType.fFourn
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub PostInitializeDialog()
        ' Checking rbtCommande fires its CheckedChanged handler, which sets the window title
        ' through SetTypeRepart.
        rbtCommande.Checked = True
        HelpIndex = HelpPage.pRepartitionCom
        cbEtat.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Amount and margin columns follow CanViewPA, while quantity and percentage columns are always
    ''' shown. The first row is hidden after the base layout is applied.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        With fgResult
            If CanViewPA() Then
                .Cols(stockColDef.mntComm).Visible = True
                .Cols(stockColDef.mntARec).Visible = True
                .Cols(stockColDef.mntRecu).Visible = True
                .Cols(stockColDef.margePrev).Visible = True
            Else
                .Cols(stockColDef.mntComm).Visible = False
                .Cols(stockColDef.mntARec).Visible = False
                .Cols(stockColDef.mntRecu).Visible = False
                .Cols(stockColDef.margePrev).Visible = False
            End If
            .Cols(stockColDef.qteComm).Visible = True
            .Cols(stockColDef.qteARec).Visible = True
            .Cols(stockColDef.qteRecu).Visible = True
            .Cols(stockColDef.pourcComm).Visible = True
        End With
        fgResult.Rows(0).Visible = False
    End Sub

    ''' <summary>
    ''' This runs on every change of rbtCommande, whether it is checked or unchecked. The grid is
    ''' emptied and the graph button disabled because earlier results no longer match the chosen
    ''' report type.
    ''' </summary>
    Private Sub SetTypeRepart()
        CleanGrid()
        If rbtALivrer.Checked Then
            Me.Text = My.Resources.RépartitionDesCommandesClientsÀLivrer
        Else
            Me.Text = My.Resources.RépartitionDesCommandesClients
        End If
        btGraph.Enabled = False
    End Sub

    ''' <summary>
    ''' Fill the fgResult flexGrid with the report matching the search criteria
    ''' </summary>
    ''' <returns>The number of element retrieved by the report</returns>
    Protected Overrides Function FillGrid() As Integer
        Dim cRes As Integer = 0
        Dim rep As cBaseStockReport = Nothing
        Me.fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
        currentSortCol = colDef.montant
        ' Each report class receives the same period, delivery-period and "to deliver" flags plus
        ' the current depot. The supplier grouping and the colour grouping filter by category and
        ' subcategory, while the category grouping filters by supplier.
        Select Case CInt(cbEtat.SelectedValue)
            Case frmRepartBase.typeEtat.commandeFourn
                rep = New cCommGCFourn(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue), ucDRPeriode.StartDateStr, ucDRPeriode.EndDateStr, chkPeriodeLivr.Checked, rbtALivrer.Checked, Syvoza.slCommun.defs.gIdDepot)
            Case frmRepartBase.typeEtat.commandeCat
                rep = New cCommGCCat(CInt(cbFourn.SelectedValue), ucDRPeriode.StartDateStr, ucDRPeriode.EndDateStr, chkPeriodeLivr.Checked, rbtALivrer.Checked, Syvoza.slCommun.defs.gIdDepot)
            Case frmRepartBase.typeEtat.commandeCoul
                rep = New cCommGCCoul(CInt(cbCategorie.SelectedValue), CInt(cbScat.SelectedValue), ucDRPeriode.StartDateStr, ucDRPeriode.EndDateStr, chkPeriodeLivr.Checked, rbtALivrer.Checked, Syvoza.slCommun.defs.gIdDepot)
        End Select
        rep.useAllCrit = allCrit
        ' The report object only fills the grid, so its reference is dropped right after use.
        cRes = rep.FillGrid(fgResult, False)
        rep = Nothing
        fgResult.Cols(colDef.libelle).AllowSorting = False
        ColList(colDef.libelle).AllowSorting = False
        ' Users without purchase-price rights get the rows re-sorted in descending order on the
        ' quantity column.
        If Not CanViewPA() Then
            Me.fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Descending, colDef.quantite)
        End If
        Return cRes
    End Function

    ''' <summary>
    ''' The base totals run first, because CalculTotauxCommande divides by the amount already
    ''' written in totalRow.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(clearGrid As Boolean)
        MyBase.ComputeTotal(clearGrid)
        CalculTotauxCommande()
    End Sub

    ''' <summary>
    ''' Writes each data row's amount as a fraction of the total amount. For example, a row with 250
    ''' against a total of 1000 gets 0.25. A zero total gives Infinity or NaN by Double division.
    ''' </summary>
    Private Sub CalculTotauxCommande()
        Dim ttRef As Double = CDbl(fgResult(totalRow, colDef.montant))
        For count As Integer = firstDataRow To lastDataRow
            fgResult(count, stockColDef.pourcComm) = CDbl(fgResult(count, colDef.montant)) / ttRef
        Next
    End Sub

    Protected Overrides Function GetStartTitle() As String
        Dim txt As String
        If rbtCommande.Checked Then
            txt = "Répartion des commandes client groupée par "
        Else
            txt = "Répartion des commandes client a livrer groupée par "
        End If
        Return txt
    End Function

    ''' <summary>
    ''' The suffix names which period was filtered on, and it is empty whenever the delivery-period
    ''' checkbox is disabled.
    ''' </summary>
    Protected Overrides Function GetEndTitle() As String
        Dim ret As String
        If chkPeriodeLivr.Enabled Then
            If chkPeriodeLivr.Checked Then
                ret = ControlChars.NewLine + My.Resources.TxtFiltrageSurLaPeriodeDeLivraison
            Else
                ret = ControlChars.NewLine + My.Resources.TxtFiltrageSurLaPeriodeDeCommande
            End If
        Else
            ret = ""
        End If
        Return ret

    End Function

    ''' <summary>
    ''' colGraph must be set before the base class draws the graph. With rights, a current sort on
    ''' column 2 or 10 is kept, and column 2 falls back to 9 when it is hidden. Any other sort picks
    ''' 7 in "to deliver" mode, otherwise 4, or 6 if 4 is hidden. Without rights, the choice is 10
    ''' in "to deliver" mode, otherwise 2 or 9.
    ''' </summary>
    Protected Overrides Sub DisplayGraph()
        If CanViewPA() Then
            Select Case currentSortCol
                Case 2
                    If fgResult.Cols(2).Visible Then
                        colGraph = 2
                    Else
                        colGraph = 9
                    End If
                Case 10
                    colGraph = 10
                Case Else
                    If rbtALivrer.Checked Then
                        colGraph = 7
                    Else
                        If fgResult.Cols(4).Visible Then
                            colGraph = 4
                        Else
                            colGraph = 6
                        End If
                    End If
            End Select
        Else
            If rbtALivrer.Checked Then
                colGraph = 10
            Else
                If fgResult.Cols(2).Visible Then
                    colGraph = 2
                Else
                    colGraph = 9
                End If
            End If
        End If
        MyBase.DisplayGraph()
    End Sub

    ''' <summary>
    ''' Keeps the period picker caption in step with whether dates refer to delivery or to the
    ''' order.
    ''' </summary>
    Private Sub chkPeriodeLivr_CheckedChanged(sender As Object, e As EventArgs) Handles chkPeriodeLivr.CheckedChanged
        If chkPeriodeLivr.Checked Then
            ucDRPeriode.TitleText = My.Resources.TxtPeriodeDeLivraison
        Else
            ucDRPeriode.TitleText = My.Resources.TxtPeriodeDeCommande
        End If
    End Sub

    Private Sub rbtCommande_CheckedChanged(sender As Object, e As EventArgs) Handles rbtCommande.CheckedChanged
        SetTypeRepart()
    End Sub
End Class
