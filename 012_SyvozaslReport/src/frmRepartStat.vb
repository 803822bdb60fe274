' Builds a distribution report of purchase or sales statistics grouped by one chosen dimension,
' with an optional side-by-side comparison against a second period or against the other stat type.
' ShowDialog fixes the stat type and the list of groupings. A plain search goes FillGrid →
' FillSearchGrid → ComputeSearchTotal. The two compare buttons set compareMode and compareAVMode,
' then run the same search path, which routes to FillCompareGrid → ComputeCompareTotal. Both paths
' get their rows from the report object built by GetStatReport, and they hand its PA, PV and PVHT
' totals to the total step through fields. A comparison writes into the rows and total row left by
' the previous search instead of clearing the grid.
Imports System.Data.SqlClient
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs

''' <summary>
''' Overrides hooks of frmRepartBase's search, grid, total and graph flow; the fields below carry
''' state from the fill step to the total step.
''' </summary>
Public Class frmRepartStat
    Inherits frmRepartBase

#Region "Declarations"
    ''' <summary>
    ''' Sixteen columns in colDef then statColDef order. 2–7 are the main period, 8–11 the
    ''' comparison period, and 12–15 the derived ratios. Reordering means changing those enums.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From { _
             New cGridColDesc(My.Resources.ButtonRang, cGridColDesc.gridColType.rowCount), _
             New cGridColDesc(My.Resources.ButtonFournisseur, cGridColDesc.gridColType.str, 8), _
             New cGridColDesc(My.Resources.ButtonQuantite, cGridColDesc.gridColType.num, 2), _
             New cGridColDesc(My.Resources.ButtonQtePercent, cGridColDesc.gridColType.percent, 8), _
             New cGridColDesc(My.Resources.ButtonMontant, cGridColDesc.gridColType.money, 2), _
             New cGridColDesc(My.Resources.ButtonMontantPercent, cGridColDesc.gridColType.percent, 8), _
             New cGridColDesc(My.Resources.ButtonTaux, cGridColDesc.gridColType.floatCol, 8), _
             New cGridColDesc(My.Resources.ButtonGainNet, cGridColDesc.gridColType.money, 2), _
             New cGridColDesc(My.Resources.ButtonQuantite, cGridColDesc.gridColType.num, 2), _
             New cGridColDesc(My.Resources.ButtonMontant, cGridColDesc.gridColType.money, 2), _
             New cGridColDesc(My.Resources.ButtonMontantPercent, cGridColDesc.gridColType.percent, 8), _
             New cGridColDesc(My.Resources.ButtonTaux, cGridColDesc.gridColType.floatCol, 8), _
             New cGridColDesc(My.Resources.ButtonQuantite, cGridColDesc.gridColType.num, 2), _
             New cGridColDesc(My.Resources.ButtonMontant, cGridColDesc.gridColType.money, 2), _
             New cGridColDesc(My.Resources.ButtonQtePercent, cGridColDesc.gridColType.percent, 8), _
             New cGridColDesc(My.Resources.ButtonMontantPercent, cGridColDesc.gridColType.percent, 8)}

    ''' <summary>
    ''' Purchase groupings offered when PA may be viewed. Each item's ID is the typeEtat that
    ''' GetStatReport switches on.
    ''' </summary>
    Private listEtatAchat() As ListItem = {New ListItem(My.Resources.TxtFournisseurs, typeEtat.fourn), _
                                            New ListItem("Groupe", typeEtat.groupe), _
                                            New ListItem(My.Resources.TxtCategorie, typeEtat.categ), _
                                            New ListItem(My.Resources.TxtPrixAchat, typeEtat.prixAchat), _
                                            New ListItem(My.Resources.TxtSousCategorieCategorie, typeEtat.sCat), _
                                            New ListItem("Couleur", typeEtat.coul), _
                                            New ListItem(My.Resources.TxtTailleCategorie, typeEtat.taille), _
                                            New ListItem(My.Resources.TxtCritere, typeEtat.critere), _
                                            New ListItem(My.Resources.TxtModeleFournisseur, typeEtat.modelFourn), _
                                            New ListItem(My.Resources.TxtModeleCategorie, typeEtat.modelCat), _
                                            New ListItem(My.Resources.TxtMagasinFournisseur, typeEtat.boutiqueFourn), _
                                            New ListItem(My.Resources.TxtMagasinCategorie, typeEtat.boutiqueCat), _
                                            New ListItem(My.Resources.TxtMagasin, typeEtat.boutique)}

    ''' <summary>
    ''' Same purchase groupings as listEtatAchat without the prixAchat entry, used when CanViewPA is
    ''' false.
    ''' </summary>
    Private listEtatAchatNoPA() As ListItem = {New ListItem(My.Resources.TxtFournisseurs, typeEtat.fourn), _
                                        New ListItem("Groupe", typeEtat.groupe), _
                                        New ListItem(My.Resources.TxtCategorie, typeEtat.categ), _
                                        New ListItem(My.Resources.TxtSousCategorieCategorie, typeEtat.sCat), _
                                        New ListItem("Couleur", typeEtat.coul), _
                                        New ListItem(My.Resources.TxtTailleCategorie, typeEtat.taille), _
                                        New ListItem(My.Resources.TxtCritere, typeEtat.critere), _
                                        New ListItem(My.Resources.TxtModeleFournisseur, typeEtat.modelFourn), _
                                        New ListItem(My.Resources.TxtModeleCategorie, typeEtat.modelCat), _
                                        New ListItem(My.Resources.TxtMagasinFournisseur, typeEtat.boutiqueFourn), _
                                        New ListItem(My.Resources.TxtMagasinCategorie, typeEtat.boutiqueCat), _
                                        New ListItem(My.Resources.TxtMagasin, typeEtat.boutique)}

    ''' <summary>
    ''' Sales groupings. ShowDialog may change these item labels in place, so the list is per form
    ''' instance.
    ''' </summary>
    Private ListEtatVente() As ListItem = {New ListItem(My.Resources.TxtFournisseurs, typeEtat.fourn), _
                                            New ListItem("Groupe", typeEtat.groupe), _
                                            New ListItem(My.Resources.TxtCategorie, typeEtat.categ), _
                                            New ListItem(My.Resources.TxtPrixVente, typeEtat.prixVente), _
                                            New ListItem("% Remise", typeEtat.remise), _
                                            New ListItem(My.Resources.TxtSousCategorieCategorie, typeEtat.sCat), _
                                            New ListItem("Couleur", typeEtat.coul), _
                                            New ListItem(My.Resources.TxtTailleCategorie, typeEtat.taille), _
                                            New ListItem(My.Resources.TxtCritere, typeEtat.critere), _
                                            New ListItem(My.Resources.TxtModeleFournisseur, typeEtat.modelFourn), _
                                            New ListItem(My.Resources.TxtModeleCategorie, typeEtat.modelCat), _
                                            New ListItem(My.Resources.TxtMagasinFournisseur, typeEtat.boutiqueFourn), _
                                            New ListItem(My.Resources.TxtMagasinCategorie, typeEtat.boutiqueCat), _
                                            New ListItem(My.Resources.TxtMagasin, typeEtat.boutique), _
                                            New ListItem(My.Resources.TxtVendeur, typeEtat.vendeur), _
                                            New ListItem(My.Resources.TxtHeure, typeEtat.heure), _
                                            New ListItem(My.Resources.TxtJour, typeEtat.jour), _
                                            New ListItem(My.Resources.TxtMois, typeEtat.mois), _
                                            New ListItem("Panier", typeEtat.panier), _
                                            New ListItem("Client (G.C.)", typeEtat.client)}

    ''' <summary>
    ''' Set only by ShowDialog. It chooses the grouping list, titles, icons, hidden money columns,
    ''' and the opposite type used by the Achat/Vente comparison.
    ''' </summary>
    Private typeStat As TypeStatEnum
    ''' <summary>
    ''' -1 means all sellers. A value above 0 is passed to the report as a seller filter.
    ''' SelectVendeur sets it, and OnElemChanged resets it to -1.
    ''' </summary>
    Private idVendeur As Integer = -1
    ''' <summary>
    ''' True when the comparison is against the other stat type instead of another period. It is
    ''' only read while compareMode is set.
    ''' </summary>
    Private compareAVMode As Boolean = False
    ''' <summary>
    ''' Totals copied from the last report filled and read by the total methods. During a
    ''' comparison, PVHT instead holds the main period's total-row taux across ClearTotalRows, and
    ''' ComputeCompareTotal writes it back.
    ''' </summary>
    Private PA, PV, PVHT As Double
    ''' <summary>
    ''' Groupings that offer the GC filter control and keep their label without the " (mag)" suffix.
    ''' </summary>
    Private input() As typeEtat = {typeEtat.fourn, typeEtat.groupe, typeEtat.categ, _
                                typeEtat.prixVente, typeEtat.remise, typeEtat.sCat, typeEtat.coul, typeEtat.taille, _
                                typeEtat.critere, typeEtat.modelFourn, typeEtat.modelCat, typeEtat.mois}

    ''' <summary>
    ''' Lookup list built from input and used by ShowDialog and SelectedStateChange.
    ''' </summary>
    Private horsGCAvailableList As New List(Of typeEtat)(input)

#End Region
#Region "Init"
    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Placer votre code d'initialisation après l'appel de InitializeComponent()
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Height
        ' The base class builds the grid from ColList. The column order must match the colDef and
        ' statColDef indexes used throughout this form.
        ColList = myColList
        rankCol = colDef.rang
        ' Row 0 of the two fixed rows is the merged caption row. PrepareGrid and FillSearchGrid
        ' hide it, and FillCompareGrid shows it.
        fixedRows = 2
        RequiredAccess = UserAccess.paramVentes

    End Sub

    ''' <summary>
    ''' Must be used instead of the plain ShowDialog, because typeStat and the grouping list are set
    ''' only here before the base dialog opens.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal theStatType As TypeStatEnum) As DialogResult
        typeStat = theStatType

        If typeStat = TypeStatEnum.typeStatAS400Achat Then
            ' Users without PA rights get the list without prixAchat, so they cannot request a
            ' grouping by purchase price.
            If slCommun.Utils.CanViewPA() Then
                cbEtat.DataSource = listEtatAchat
            Else
                cbEtat.DataSource = listEtatAchatNoPA
            End If

            Me.Text = My.Resources.TitleRepartitionDesAchats
            SetIcon(My.Resources.StatARepart_16)
            ' The GC filter applies only to sales, so it stays hidden for purchases whatever
            ' grouping is chosen.
            UcGCFilterTypeVente.Visible = False
        Else
            cbEtat.DataSource = ListEtatVente
            Me.Text = My.Resources.TitleRepartitionDesVentes
            SetIcon(My.Resources.StatVRepart_16)

            ' With CanUsePR, labels are marked for groupings outside horsGCAvailableList, except
            ' client. For example, "Magasin" becomes "Magasin (mag)", while Fournisseurs stays
            ' unchanged because fourn is in the list.
            If slCommun.Utils.CanUsePR Then
                'Pour la liste
                For Each leLi As ListItem In ListEtatVente
                    If leLi.ID <> typeEtat.client AndAlso Not horsGCAvailableList.Contains(CType(leLi.ID, typeEtat)) Then
                        leLi.Value += " (mag)"
                    End If
                Next
            End If
        End If

        ' Runs after typeStat and the DataSource are set, because it reads both.
        UpdateVendeurVisibility()
        Return MyBase.ShowDialog
    End Function

#End Region
#Region "Process"

    ''' <summary>
    ''' The base prepares the columns first; the calls below then change visibility and the caption
    ''' row on those columns.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        DisplayCompareCols()

        ' Without PA rights, taux and gain are always hidden, and for purchases the amount and
        ' amount-percent columns are hidden as well.
        If Not slCommun.Utils.CanViewPA Then
            If typeStat = TypeStatEnum.typeStatAS400Achat Then
                fgResult.Cols(colDef.montant).Visible = False
                fgResult.Cols(colDef.pourcMnt).Visible = False
            End If
            fgResult.Cols(statColDef.taux).Visible = False
            fgResult.Cols(statColDef.gain).Visible = False
        End If

        'merger à parir de la colonne 2
        With fgResult.Rows(0)
            .AllowMerging = True
            .Height = fgResult.Rows.DefaultSize * 2
            .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Style.Font = New Font(.Style.Font, FontStyle.Bold)
            .Visible = False
        End With

        SetCompareColsTitle()
        fgResult.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Writes one caption across the four difference columns, qteDiff through pourMntDiff. Because
    ''' row 0 allows merging, the repeated text shows as a single cell.
    ''' </summary>
    Private Sub SetCompareColsTitle()
        Dim cr As C1.Win.C1FlexGrid.CellRange = fgResult.GetCellRange(0, statColDef.qteDiff, 0, statColDef.pourMntDiff)
        If compareAVMode Then
            cr.Data = My.Resources.TitleRealisation
        Else
            cr.Data = My.Resources.TitleEvolution
        End If
    End Sub

    ''' <summary>
    ''' The Achat/Vente comparison is disabled for seller, hour, day, month and basket groupings.
    ''' The range test depends on typeEtat declaring vendeur through mois consecutively. AndAlso
    ''' binds tighter than OrElse, so panier is tested on its own.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        gbCompare.Enabled = enable

        Dim e As typeEtat = CType(cbEtat.SelectedValue, typeEtat)
        If e >= typeEtat.vendeur AndAlso e <= typeEtat.mois OrElse e = typeEtat.panier Then
            btCompareAV.Enabled = False
        Else
            btCompareAV.Enabled = enable
        End If

        ' Sales by hour cannot be compared with another period; every other case follows the
        ' enable flag.
        If typeStat = TypeStatEnum.typeStatAS400Vente AndAlso CType(cbEtat.SelectedValue, typeEtat) = typeEtat.heure Then
            btComparePeriod.Enabled = False
        Else
            btComparePeriod.Enabled = enable
        End If

        MyBase.EnableActionButtons(enable)
    End Sub

    'Pour ne pas modifier le base --> si compareMode, GB non mis a jour
    '--> dans le base marche pas bcp de fonctions en overridable
    'Utilisée dans OnStartSearch()
    Protected Sub SpecialEnableActionButtons(ByVal enable As Boolean)

        'si on est en comparaison --> on recalcule avec PreProcess si période default(searchDate) ou non modifiée
        If compareMode Then
            ' Only acts in compare mode. FillCompareGrid enables print and graph, and editing the
            ' comparison period disables them until the comparison is run again.
            btPrint.Enabled = enable
            btGraph.Enabled = enable
        End If
    End Sub

    ''' <summary>
    ''' Affichage des colonnes lors d'une compare (on les met avant le compare
    ''' ca evite d'avoir du code avec ...Cols.Item("NomComp")...)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayCompareCols()
        ' Comparison columns follow compareMode. Called from PrepareGrid and again from
        ' PreProcessSearch, because the compare buttons change compareMode just before searching.
        fgResult.Cols.Item(statColDef.qteComp).Visible = compareMode
        fgResult.Cols.Item(statColDef.qteDiff).Visible = compareMode
        fgResult.Cols.Item(statColDef.pourQttDiff).Visible = compareMode

        ' Without PA rights, the amount and rate comparison columns stay hidden even in compare
        ' mode; only the quantity ones can appear.
        If slCommun.Utils.CanViewPA Then
            fgResult.Cols.Item(statColDef.mntComp).Visible = compareMode
            fgResult.Cols.Item(statColDef.mntDiff).Visible = compareMode
            fgResult.Cols.Item(statColDef.pourMntComp).Visible = compareMode
            fgResult.Cols.Item(statColDef.pourMntDiff).Visible = compareMode
            fgResult.Cols.Item(statColDef.tauxComp).Visible = compareMode
        Else
            fgResult.Cols.Item(statColDef.mntComp).Visible = False
            fgResult.Cols.Item(statColDef.mntDiff).Visible = False
            fgResult.Cols.Item(statColDef.pourMntComp).Visible = False
            fgResult.Cols.Item(statColDef.pourMntDiff).Visible = False
            fgResult.Cols.Item(statColDef.tauxComp).Visible = False
        End If
    End Sub

    Protected Overrides Sub SelectedStateChange()

        MyBase.SelectedStateChange()
        UpdateVendeurVisibility()
        ' The GC filter is shown only for sales, with CanUsePR, and for groupings in
        ' horsGCAvailableList. Its visibility also decides whether GetStatReport applies its mode.
        UcGCFilterTypeVente.Visible = (typeStat = TypeStatEnum.typeStatAS400Vente) AndAlso slCommun.Utils.CanUsePR AndAlso horsGCAvailableList.Contains(CType(cbEtat.SelectedValue, typeEtat))
        ' The bounds checkbox only matters for the sales-by-hour report, where GetStatReport
        ' passes it to cStatHoraire.
        chkUseBornes.Visible = (typeStat = TypeStatEnum.typeStatAS400Vente) AndAlso CType(cbEtat.SelectedValue, typeEtat) = typeEtat.heure

        Dim e As typeEtat = CType(cbEtat.SelectedValue, typeEtat)
        ' Same rule as in EnableActionButtons, except that the client grouping is also excluded
        ' here.
        If e >= typeEtat.vendeur AndAlso e <= typeEtat.mois OrElse e = typeEtat.panier OrElse e = typeEtat.client Then
            btCompareAV.Enabled = False
        Else
            btCompareAV.Enabled = True
        End If
    End Sub

    Protected Overrides Function PreProcessSearch() As Boolean
        If Not MyBase.PreProcessSearch then Return False

        ' Column visibility must match compareMode before the fill runs.
        DisplayCompareCols()
        Return True
    End Function

    Protected Overrides Function FillGrid() As Integer
        If compareMode Then
            If compareAVMode Then
                ' The Achat/Vente comparison loads the opposite stat type into the comparison
                ' columns. A period comparison reloads the same type for the second date range.
                If typeStat = TypeStatEnum.typeStatAS400Achat Then
                    'on veut comparer ventes au prix d'achat
                    Return FillCompareGrid(TypeStatEnum.typeStatAS400Vente)
                Else
                    Return FillCompareGrid(TypeStatEnum.typeStatAS400Achat)
                End If
            Else
                Return FillCompareGrid(typeStat)
            End If
        Else
            Return FillSearchGrid()
        End If

    End Function

    ''' <summary>
    ''' The base total runs first, so the total row holds the summed quantity and amount that the
    ''' percentage steps below divide by.
    ''' </summary>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        MyBase.ComputeTotal(clearGrid)

        If compareMode Then
            ComputeCompareTotal()
        Else
            ComputeSearchTotal()
        End If

    End Sub

    Private Function GetStatReport() As cBaseStatReport
        Dim SReport As cBaseStatReport = Nothing

        ' Every call resets sorting to one column, the default sort to amount, and the total row
        ' to present. The cases below override these for groupings with a fixed natural order.
        fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
        currentSortCol = colDef.montant
        hasTotalRow = True

        ' Every entry in the three grouping lists has a case here. Groupings with a natural order
        ' (price, discount, size, hour, day, month, basket) turn sorting off and sort by label.
        Select Case CType(cbEtat.SelectedValue, typeEtat)
            Case typeEtat.fourn
                SReport = New cStatFourn(cbCategorie.SelectedValue, cbScat.SelectedValue)
            Case typeEtat.groupe
                SReport = New cStatGroupe(cbCategorie.SelectedValue, cbScat.SelectedValue)
            Case typeEtat.categ
                SReport = New cStatCat(cbFourn.SelectedValue)
            Case typeEtat.prixAchat, typeEtat.prixVente
                SReport = New cBaseStatReport("R_RepartStatPrixAV", -1, -1)
                fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                currentSortCol = colDef.libelle
            Case typeEtat.remise
                SReport = New cBaseStatReport("R_RepartStatRemise", -1, -1)
                fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                currentSortCol = colDef.libelle
            Case typeEtat.sCat
                SReport = New cStatSousCat(cbCategorie.SelectedValue)
            Case typeEtat.coul
                SReport = New cStatCouleur(cbCategorie.SelectedValue, cbScat.SelectedValue)
            Case typeEtat.taille
                SReport = New cStatTaille(cbCategorie.SelectedValue, cbScat.SelectedValue)
                fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                currentSortCol = colDef.libelle
            Case typeEtat.critere
                SReport = New cBaseStatReport("R_RepartStatCritere", -1, -1)
                ' The criteria report has no total row, which also stops FillCompareGrid from
                ' saving and clearing totals.
                hasTotalRow = False
            Case typeEtat.modelFourn
                SReport = New cStatModelFourn(cbFourn.SelectedValue)
            Case typeEtat.modelCat
                SReport = New cStatModelCat(cbCategorie.SelectedValue, cbScat.SelectedValue)
            Case typeEtat.boutiqueFourn
                SReport = New cStatBoutiqueFourn(cbFourn.SelectedValue)
            Case typeEtat.boutiqueCat
                SReport = New cStatBoutiqueCat(cbCategorie.SelectedValue, cbScat.SelectedValue)
            Case typeEtat.boutique
                SReport = New cStatBoutique()
            Case typeEtat.heure
                SReport = New cStatHoraire(chkUseBornes.Checked)
                fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                currentSortCol = colDef.libelle
            Case typeEtat.jour
                SReport = New cBaseStatReport("R_RepartStatJour", -1, -1)
                fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                currentSortCol = colDef.libelle
            Case typeEtat.mois
                SReport = New cBaseStatReport("R_RepartStatMois", -1, -1)
                fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                currentSortCol = colDef.libelle
            Case typeEtat.vendeur
                SReport = New cBaseStatReport("R_RepartStatVendeur", -1, -1)
            Case typeEtat.panier
                SReport = New cBaseStatReport("R_RepartPanier", -1, -1)
                fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                currentSortCol = colDef.libelle
            Case typeEtat.client
                SReport = New cStatReportClient()

        End Select

        ' A chosen seller takes precedence over the GC filter. When the filter is visible, its
        ' three handled modes map to the negative ids -1, -2 and -3. Any other mode leaves the
        ' report's own value.
        SReport.useAllCrit = allCrit
        If idVendeur > 0 Then
            SReport.setIdVendeur = idVendeur
        ElseIf UcGCFilterTypeVente.Visible Then
            Select Case UcGCFilterTypeVente.SelectedMode
                Case GCFilterMode.modeIsGG_ClearPanier
                    SReport.setIdVendeur = -1
                Case GCFilterMode.modeIsGG_Total
                    SReport.setIdVendeur = -2
                Case GCFilterMode.modeIsMag_Total
                    SReport.setIdVendeur = -3
            End Select
        End If
        Return SReport
    End Function

    Private Function FillSearchGrid() As Integer
        Dim searchReport As cBaseStatReport = Nothing
        Dim nbRows As Integer

        ' A plain search hides the caption row, which only a comparison uses.
        fgResult.Rows.Item(0).Visible = False 'on cache la ligne de headers

        'On recupere l'enregistrement SQL
        searchReport = GetStatReport()

        ' The report fill runs between BeginDatabaseSearch and EndDatabaseSearch. The two False
        ' flags select the main-period columns and no Achat/Vente mode, unlike the compare call.
        BeginDatabaseSearch()
        nbRows = searchReport.FillGrid(fgResult, ucDRPeriode, typeStat, False, False)
        EndDatabaseSearch()

        ' These totals must be kept before the report is released, because ComputeSearchTotal
        ' reads them after FillGrid returns.
        PA = searchReport.PA
        PV = searchReport.PV
        PVHT = searchReport.PVHT
        searchReport = Nothing

        ' Without PA rights, the default amount order gives way to quantity descending.
        ' currentSortCol is updated so DisplayGraph charts quantity too.
        If Not slCommun.Utils.CanViewPA Then
            fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Descending, colDef.quantite)
            currentSortCol = colDef.quantite
        End If

        Return nbRows
    End Function

    Private Sub ComputeSearchTotal()
        ' Shares are fractions of the total row. For example, a total quantity of 200 and a row
        ' quantity of 50 store 0.25. A zero total leaves the percent cells untouched instead of
        ' dividing by zero.
        Dim IntTotPanier As Double = CDbl(fgResult(totalRow, colDef.quantite))
        Dim IntTotPanierTTC As Double

        'Pourcentages du Nb de Paniers pour toutes les lignes
        If IntTotPanier <> 0 Then
            Dim x As Integer
            For x = firstDataRow To lastDataRow
                fgResult(x, colDef.pourcQte) = CDbl(fgResult(x, colDef.quantite)) / IntTotPanier
            Next x
        End If

        'Pourcentages du montant pour toutes les lignes
        IntTotPanierTTC = CDbl(fgResult(totalRow, colDef.montant))
        ' Same share computation for amounts, based on the total-row amount.
        If IntTotPanierTTC <> 0 Then
            Dim x As Integer
            For x = firstDataRow To lastDataRow
                fgResult(x, colDef.pourcMnt) = CDbl(fgResult(x, colDef.montant)) / IntTotPanierTTC
            Next x
        End If

        ' The total rate is PV/PA rounded to 2 places, for example 1500/1000 = 1.5. It is 0 when
        ' PA is 0.
        If PA <> 0 Then
            fgResult(totalRow, statColDef.taux) = Math.Round(PV / PA, 2)
        Else
            fgResult(totalRow, statColDef.taux) = 0
        End If
    End Sub

    Private Function FillCompareGrid(ByVal stat As TypeStatEnum) As Integer
        Dim CompareReport As cBaseStatReport = Nothing

        'si seconde periode selectionnee
        SpecialEnableActionButtons(True)

        ' The caption over the difference block is refreshed because compareAVMode may have
        ' changed since PrepareGrid.
        SetCompareColsTitle()

        ' The main block caption spans quantite through gain and names the stat type with the main
        ' period dates.
        Dim cr As C1.Win.C1FlexGrid.CellRange = fgResult.GetCellRange(0, colDef.quantite, 0, statColDef.gain)

        If typeStat = TypeStatEnum.typeStatAS400Achat Then
            cr.Data = My.Resources.ButtonStatistiquesAchats
        Else
            cr.Data = My.Resources.ButtonStatistiquesVentes
        End If
        cr.Data = CStr(cr.Data) & vbNewLine & String.Format(My.Resources.TxtFormatDu0Au1, ucDRPeriode.StartDateStr, ucDRPeriode.EndDateStr)

        ' The comparison block caption spans qteComp through tauxComp. It names the stat type
        ' actually loaded, which is the opposite one in Achat/Vente mode, and the comparison
        ' period dates.
        cr = fgResult.GetCellRange(0, statColDef.qteComp, 0, statColDef.tauxComp)

        If stat = TypeStatEnum.typeStatAS400Achat Then
            cr.Data = My.Resources.ButtonComparaisonAchats
        Else
            cr.Data = My.Resources.ButtonComparaisonVentes
        End If
        cr.Data = CStr(cr.Data) & vbNewLine & String.Format(My.Resources.TxtFormatDu0Au1, ucDRCompare.StartDateStr, ucDRCompare.EndDateStr)

        fgResult.Rows.Item(0).Visible = True 'on affiche la ligne de headers
        ' Comparison and difference cells of all data rows are zeroed first, so rows that get no
        ' value from the comparison fill show 0.
        cr = fgResult.GetCellRange(firstDataRow, statColDef.qteComp, lastDataRow, statColDef.pourMntDiff)
        cr.Data = 0
        ' Building the report again also resets sorting and hasTotalRow for the current grouping.
        CompareReport = GetStatReport()

        'puis on recupere l'enregistrement SQL
        If hasTotalRow Then
            ' The main-period total rate is kept in PVHT before the total rows are cleared.
            ' ComputeCompareTotal writes it back into the taux column at its end.
            PVHT = fgResult(totalRow, statColDef.taux)
            ClearTotalRows()
        End If

        ' True selects the comparison columns. compareAVMode lets the report know that the other
        ' stat type is being loaded.
        CompareReport.FillGrid(fgResult, ucDRCompare, stat, True, compareAVMode)

        ' PA and PV now describe the comparison data, so tauxComp in ComputeCompareTotal is
        ' computed from them.
        PV = CompareReport.PV
        PA = CompareReport.PA
        CompareReport = Nothing

        ' Returns the grid's data row count rather than the count reported by the fill.
        Return dataRows
    End Function

    Private Sub ComputeCompareTotal()
        ' Each row's share of the total comparison amount is stored in pourMntComp, skipped when
        ' that total is 0.
        Dim IntTotPanier As Double = CDbl(fgResult(totalRow, statColDef.mntComp))
        Dim coltt, colqt, colbtt, colbqt As Integer

        If IntTotPanier <> 0.0 Then
            Dim x As Integer
            For x = firstDataRow To lastDataRow
                fgResult(x, statColDef.pourMntComp) = CDbl(fgResult(x, statColDef.mntComp)) / IntTotPanier
            Next x
        End If

        ' In Achat/Vente mode, coltt and colbtt always point at the columns filled from the Vente
        ' report, and colqt and colbqt at the Achat ones. The main and comparison columns swap
        ' depending on typeStat.
        If compareAVMode Then
            If typeStat = TypeStatEnum.typeStatAS400Achat Then
                coltt = statColDef.mntComp
                colqt = colDef.montant
                colbtt = statColDef.qteComp
                colbqt = colDef.quantite
            Else
                coltt = colDef.montant
                colqt = statColDef.mntComp
                colbtt = colDef.quantite
                colbqt = statColDef.qteComp
            End If

            Dim x As Integer
            For x = firstDataRow To lastDataRow
                Dim marge As Double

                If CDbl(fgResult(x, statColDef.tauxComp)) <> 0.0 Then
                    ' Worked example: colqt 1000, tauxComp 2 and taux 2.5 give marge = 1000/2*2.5
                    ' = 1250. If coltt is 1000, then pourMntDiff is 0.8. A zero tauxComp or a
                    ' marge that is not positive stores 0.
                    marge = CDbl(fgResult(x, colqt)) / CDbl(fgResult(x, statColDef.tauxComp)) * CDbl(fgResult(x, statColDef.taux))
                    If marge > 0 Then
                        fgResult(x, statColDef.pourMntDiff) = Math.Round((CDbl(fgResult(x, coltt)) / marge), 4)
                    Else
                        fgResult(x, statColDef.pourMntDiff) = 0.0
                    End If
                Else
                    fgResult(x, statColDef.pourMntDiff) = 0
                End If

                ' The quantity ratio is Vente over Achat quantity, for example 80/100 = 0.8. It is
                ' 0 when the Achat quantity is not positive.
                If CDbl(fgResult(x, colbqt)) > 0 Then
                    fgResult(x, statColDef.pourQttDiff) = Math.Round((CDbl(fgResult(x, colbtt)) / CDbl(fgResult(x, colbqt))), 4)
                Else
                    fgResult(x, statColDef.pourQttDiff) = 0.0
                End If
            Next x
        Else
            ' In period mode, the ratios are difference over comparison value. For example,
            ' mntDiff 200 over mntComp 1000 gives 0.2. A comparison value of 0 stores 0.
            coltt = statColDef.mntDiff
            colqt = statColDef.mntComp
            colbtt = statColDef.qteDiff
            colbqt = statColDef.qteComp

            Dim x As Integer
            For x = firstDataRow To lastDataRow
                If CDbl(fgResult(x, colqt)) <> 0.0 Then
                    fgResult(x, statColDef.pourMntDiff) = Math.Round(CDbl(fgResult(x, coltt)) / CDbl(fgResult(x, colqt)), 4)
                Else
                    fgResult(x, statColDef.pourMntDiff) = 0.0
                End If
                If CDbl(fgResult(x, colbqt)) <> 0.0 Then
                    fgResult(x, statColDef.pourQttDiff) = Math.Round(CDbl(fgResult(x, colbtt)) / CDbl(fgResult(x, colbqt)), 4)
                Else
                    fgResult(x, statColDef.pourQttDiff) = 0.0
                End If
            Next x

        End If

        ' The comparison total rate is PV/PA from the comparison report, rounded to 2 places. It
        ' is 0 when PA is 0.
        If PA <> 0 Then
            fgResult(totalRow, statColDef.tauxComp) = Math.Round(PV / PA, 2)
        Else
            fgResult(totalRow, statColDef.tauxComp) = 0
        End If

        ' The total-row amount ratio uses the same coltt and colqt columns as the rows. It stays 0
        ' when PA is 0 or the colqt total is not positive.
        If PA <> 0 Then
            Dim tottt As Double = CDbl(fgResult(totalRow, colqt)) / CDbl(fgResult(totalRow, statColDef.tauxComp))
            Dim marge As Double = CDbl(fgResult(totalRow, statColDef.taux)) 'On conserve les prix HT

            If CDbl(fgResult(totalRow, colqt)) > 0 Then
                fgResult(totalRow, statColDef.pourMntDiff) = Math.Round((CDbl(fgResult(totalRow, coltt)) / CDbl(fgResult(totalRow, colqt))), 4)
            Else
                fgResult(totalRow, statColDef.pourMntDiff) = 0.0
            End If
        Else
            fgResult(totalRow, statColDef.pourMntDiff) = 0
        End If

        ' The total-row quantity ratio follows the same rule as the rows and is 0 when the
        ' denominator total is not positive.
        If CDbl(fgResult(totalRow, colbqt)) > 0 Then
            fgResult(totalRow, statColDef.pourQttDiff) = Math.Round((CDbl(fgResult(totalRow, colbtt)) / CDbl(fgResult(totalRow, colbqt))), 4)
        Else
            fgResult(totalRow, statColDef.pourQttDiff) = 0.0
        End If

        ' Restores the main-period total rate that FillCompareGrid saved before clearing the total
        ' rows.
        fgResult(totalRow, statColDef.taux) = PVHT
    End Sub

    ''' <summary>
    ''' The seller choice is offered only for sales, for groupings other than the three shop ones,
    ''' and when exactly one shop is selected or only one exists.
    ''' </summary>
    Private Sub UpdateVendeurVisibility()
        If typeStat = TypeStatEnum.typeStatAS400Vente Then
            Dim showOpt As Boolean = False
            Dim showVend As Boolean = False

            Select Case CType(cbEtat.SelectedValue, typeEtat)
                Case typeEtat.boutiqueFourn, typeEtat.boutiqueCat, typeEtat.boutique
                    showOpt = False
                Case Else
                    showOpt = True
            End Select

            If gMagSelector.SelectedElemCount = 1 Or gMagSelector.ElemCount = 1 Then
                showVend = True
            End If

            btVendeur.Visible = showOpt And showVend
            lblVendeur.Visible = showOpt And showVend
        Else
            btVendeur.Visible = False
            lblVendeur.Visible = False
        End If
    End Sub

    Private Sub SelectVendeur()
        Dim l As New List(Of ListItem)
        Dim rd As SqlDataReader

        ucDRPeriode.Store()
        Using cmd As New cProcExec("R_GetVendeursStatVente")
            ' Column 0 of each row is read as the integer seller id and column 1 as the displayed
            ' name.
            rd = cmd.ExecReader()
            While rd.Read
                l.Add(New ListItem(rd.GetString(1), rd.GetInt32(0)))
            End While
            rd.Close()
            rd = Nothing
        End Using

        ' With no sellers, the user is told and the current seller filter is left unchanged.
        If l.Count = 0 Then
            SyvozaMessage.Show(My.Resources.ErrorAucunVendeurDisponiblePourCeFiltre, My.Resources.TitleRepartition, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        ' The "TOUS" entry carries -1, the same value idVendeur uses for all sellers.
        ' GetStatReport's test for a value above 0 then applies no seller filter.
        l.Insert(0, New ListItem("TOUS", -1))

        Using f As New frmList
            If f.ShowDialog(My.Resources.TitleSelectionVendeur, l) = DialogResult.OK Then
                idVendeur = f.ResultValue
                If idVendeur = -1 Then
                    lblVendeur.Text = My.Resources.TxtTousVendeurs
                Else
                    lblVendeur.Text = f.Result
                End If
                ' After a new seller is chosen, the action buttons are disabled, so compare stays
                ' unavailable on results built for the previous seller.
                EnableActionButtons(False)
            End If
        End Using
    End Sub

#End Region
#Region "Title"
    ''' <summary>
    ''' The title prefix depends on compare mode and stat type; the base adds the grouping after it.
    ''' </summary>
    Protected Overrides Function GetStartTitle() As String

        If compareMode Then
            If typeStat = TypeStatEnum.typeStatAS400Achat Then
                Return My.Resources.TitleEditionComparativeEnPrixDAchatGroupeePar
            Else
                Return My.Resources.TitleEditionComparativeEnPrixDeVenteGroupeePar
            End If
        Else
            If typeStat = TypeStatEnum.typeStatAS400Achat Then
                Return My.Resources.TitleRepartitionDesAchatsGroupeePar
            Else
                Return My.Resources.TitleRepartitionDesVentesGroupeePar
            End If
        End If
    End Function

    ''' <summary>
    ''' A line naming the seller is added whenever the filter is not -1, using the label set by
    ''' SelectVendeur.
    ''' </summary>
    Protected Overrides Function GetEndTitle() As String
        If idVendeur <> -1 Then
            Return vbNewLine & String.Format(My.Resources.TxtFormatVendeur0, lblVendeur.Text)
        Else
            Return ""
        End If
    End Function
#End Region
#Region "Graph"
    ''' <summary>
    ''' The chart follows the current sort: quantity when sorted by quantity, otherwise amount,
    ''' which covers label-sorted groupings.
    ''' </summary>
    Protected Overrides Sub DisplayGraph()
        If currentSortCol = colDef.quantite Then
            colGraph = colDef.quantite
        Else
            colGraph = colDef.montant
        End If

        MyBase.DisplayGraph()
    End Sub

    Protected Overrides Function GetToolTipData(ByRef label1 As String, ByRef y1p() As String, _
                                             ByRef label2 As String, ByRef y2p() As String, _
                                             ByVal max As Integer) As Boolean

        ' Tooltips show rate and gain for the first max data rows, only with PA rights. Otherwise
        ' False is returned and no extra data is given.
        If slCommun.Utils.CanViewPA Then
            Dim i As Integer

            label1 = My.Resources.ButtonTaux
            label2 = My.Resources.TxtGain

            For i = 0 To max - 1
                y1p(i) = String.Format("{0:#,##0.00}", fgResult(i + firstDataRow, statColDef.taux))
                y2p(i) = String.Format("{0:c}", fgResult(i + firstDataRow, statColDef.gain))
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The second series is taken from the comparison columns, matching the quantity or amount
    ''' choice made in DisplayGraph. It is only provided in compare mode with PA rights.
    ''' </summary>
    Protected Overrides Function GetOtherData(ByRef xp2() As String, ByRef yp2() As Double, ByVal max As Integer, ByVal legend() As String) As Boolean
        Dim i As Integer

        If compareMode AndAlso slCommun.Utils.CanViewPA Then
            For i = 0 To max - 1
                xp2(i) = fgResult(i + firstDataRow, colDef.libelle)
                If currentSortCol = colDef.quantite Then
                    yp2(i) = fgResult(i + firstDataRow, statColDef.qteComp)
                Else
                    yp2(i) = fgResult(i + firstDataRow, statColDef.mntComp)
                End If
            Next

            If typeStat = TypeStatEnum.typeStatAS400Achat Then
                legend(0) = My.Resources.TxtAchats
            Else
                legend(0) = My.Resources.TxtVentes
            End If
            legend(0) &= String.Format(My.Resources.TxtFormatDu0Au1, ucDRPeriode.StartDateStr, ucDRPeriode.EndDateStr)

            ' The second legend names the type loaded into the comparison columns. For example, a
            ' Vente report in Achat/Vente mode gives True XOR False, which is Achats. An Achat
            ' report in period mode gives False XOR True, which is also Achats.
            If compareAVMode XOR typeStat = TypeStatEnum.typeStatAS400Achat Then
                legend(1) = My.Resources.TxtAchats
            Else
                legend(1) = My.Resources.TxtVentes
            End If
            legend(1) &= String.Format(My.Resources.TxtFormatDu0Au1, ucDRCompare.StartDateStr, ucDRCompare.EndDateStr)

            Return True
        Else
            Return False
        End If
    End Function
#End Region
#Region "Events"
    ''' <summary>
    ''' A change of shop selection can change whether the seller choice is offered, so for sales the
    ''' seller is reset to all and visibility is recomputed.
    ''' </summary>
    Protected Overrides Sub OnElemChanged()
        If typeStat = TypeStatEnum.typeStatAS400Vente Then
            idVendeur = -1
            lblVendeur.Text = My.Resources.TxtTousVendeurs
            UpdateVendeurVisibility()
        End If

        MyBase.OnElemChanged()
    End Sub

    ''' <summary>
    ''' A plain search leaves compare mode and clears the grid before filling.
    ''' </summary>
    Protected Overrides Sub OnStartSearch()
        compareMode = False
        clearGridOnFill = True
        MyBase.OnStartSearch()
    End Sub

    ''' <summary>
    ''' A period comparison keeps the existing grid (clearGridOnFill False), so the comparison
    ''' columns fill alongside the current rows.
    ''' </summary>
    Private Sub btComparePeriod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btComparePeriod.Click
        compareMode = True
        compareAVMode = False
        clearGridOnFill = False
        ProcessStartSearch()
    End Sub

    ''' <summary>
    ''' Same as the period comparison, except that compareAVMode makes FillGrid load the opposite
    ''' stat type.
    ''' </summary>
    Private Sub btCompareAV_Click(sender As Object, e As EventArgs) Handles btCompareAV.Click
        compareMode = True
        compareAVMode = True
        clearGridOnFill = False
        ProcessStartSearch()
    End Sub

    Private Sub btVendeur_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btVendeur.Click
        SelectVendeur()
    End Sub

    ''' <summary>
    ''' Editing the comparison period disables print and graph until the comparison is run again;
    ''' outside compare mode this has no effect.
    ''' </summary>
    Private Sub ucDRCompare_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ucDRCompare.ValueChanged
        SpecialEnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' Persists the hour-bounds checkbox and the GC filter mode for the next opening of the dialog.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, chkUseBornes)

        gDialogOptMgr.SetOption(Me, "typeVente", UcGCFilterTypeVente.SelectedMode)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkUseBornes, False)
        ' The stored mode is read back as text, with "0" when absent, and converted to
        ' GCFilterMode.
        UcGCFilterTypeVente.SelectedMode = CType(gDialogOptMgr.GetOption(Me, "typeVente", "0"), GCFilterMode)
    End Sub
#End Region

End Class
