' Sets up an article search dialog on top of frmBaseRech: a fixed column layout, the option lists
' behind its combo boxes, and four ribbon toggles that show or hide optional columns. The
' constructor swaps in a product filter control chosen by the workstation setting, registers
' average columns with the base class and sets the grid flags. The InitializeDialog, LoadDialog
' and PrepareGrid overrides bind the combos, set column edit rights and visibility, and write
' merged group titles into the first fixed row. Columns are reached through colDef positions, so
' myColList and colDef must stay in step.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slStVt
Imports Syvoza.slTools

Partial Public Class frmArticleRecherche
    Inherits frmBaseRech

#Region "Variables locales"
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
    Private printOpt As New PrintStockOpt
    ''' <summary>
    ''' LoadDialog uses this flag to show or hide pam, pat and both margin columns; it starts False,
    ''' so those columns stay hidden unless it is set to True before LoadDialog runs.
    ''' </summary>
    Private canViewPAM As Boolean = False
    Private canChangePV As Boolean = False
    ''' <summary>
    ''' Integer-keyed string cache; CloseForm empties it after the base close, so a reopened form
    ''' starts with no entries.
    ''' </summary>
    Private hashModCrit As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' These four toggles are added to stBarMenu in the constructor, and PrepareGrid reads their
    ''' Pressed state to show the criteres, observation, reference and designationArt columns.
    ''' </summary>
    Private WithEvents _cmdShowCritCol As New C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents _cmdShowObsCol As New C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents _cmdShowRefCol As New C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents _cmdShowDesArtCol As New C1.Win.C1Ribbon.RibbonToggleButton
    Private _catlist As New List(Of Integer)
    Private _fournList As New List(Of Integer)

    ''' <summary>
    ''' Columns are addressed by position everywhere in this form, through colDef (e.g. 17,
    ''' colDef.pam, for the average purchase price and 37 for idMod), so inserting, removing or
    ''' reordering an entry means changing colDef too.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
        New cGridColDesc(My.Resources.ButtonSel, cGridColDesc.gridColType.checkbox, 4), ' 0
        New cGridColDesc(My.Resources.ButtonNumero, GetType(Long)), ' 1
        New cGridColDesc(My.Resources.ButtonEAN, cGridColDesc.gridColType.string, 1), ' 2
        New cGridColDesc(My.Resources.ButtonFournisseur, cGridColDesc.gridColType.string), ' 3
        New cGridColDesc(My.Resources.ButtonCategorie, cGridColDesc.gridColType.string), ' 4
        New cGridColDesc("", cGridColDesc.gridColType.image, 1), ' 5
        New cGridColDesc(My.Resources.ButtonSousCategorie, cGridColDesc.gridColType.string), ' 6
        New cGridColDesc(My.Resources.TxtModele, cGridColDesc.gridColType.string), ' 7
        New cGridColDesc(My.Resources.ButtonCoul, cGridColDesc.gridColType.string), ' 8
        New cGridColDesc(My.Resources.ButtonTail, cGridColDesc.gridColType.string), ' 9
        New cGridColDesc(My.Resources.ButtonLong, cGridColDesc.gridColType.string), ' 10
        New cGridColDesc("Observation", cGridColDesc.gridColType.string, 1), ' 11
        New cGridColDesc("Référence", cGridColDesc.gridColType.string, 1), ' 12
        New cGridColDesc("Désignation", cGridColDesc.gridColType.string, 1), ' 13
        New cGridColDesc(My.Resources.ButtonCriteres, cGridColDesc.gridColType.string, 1), ' 14
        New cGridColDesc(My.Resources.ButtonQte, cGridColDesc.gridColType.qty, 2), ' 15
        New cGridColDesc("Emplacement", cGridColDesc.gridColType.string, 1), ' 16
        New cGridColDesc(My.Resources.ButtonPAMoyen, cGridColDesc.gridColType.money, 4), ' 17
        New cGridColDesc(My.Resources.ButtonDernierPA, cGridColDesc.gridColType.money), ' 18
        New cGridColDesc("Total P.A.M.", cGridColDesc.gridColType.money, 2), ' 19
        New cGridColDesc(My.Resources.ButtonPV, cGridColDesc.gridColType.money, 4), ' 20
        New cGridColDesc(My.Resources.ButtonTotal, cGridColDesc.gridColType.money, 2), ' 21
        New cGridColDesc(My.Resources.ButtonMarge, cGridColDesc.gridColType.percent), ' 22
        New cGridColDesc(My.Resources.ButtonPVS, cGridColDesc.gridColType.money, 4), ' 23
        New cGridColDesc(My.Resources.ButtonTotal, cGridColDesc.gridColType.money, 2), ' 24
        New cGridColDesc(My.Resources.ButtonMarge, cGridColDesc.gridColType.percent), ' 25
        New cGridColDesc(My.Resources.ButtonRemise, cGridColDesc.gridColType.discount), ' 26
        New cGridColDesc(My.Resources.ButtonPR_PrixDeRevente & 1, cGridColDesc.gridColType.money, 4), ' 27
        New cGridColDesc(My.Resources.ButtonMarge & 1, cGridColDesc.gridColType.percent), ' 28
        New cGridColDesc(My.Resources.ButtonPR_PrixDeRevente & 2, cGridColDesc.gridColType.money, 4), ' 29
        New cGridColDesc(My.Resources.ButtonMarge & 2, cGridColDesc.gridColType.percent), ' 30
        New cGridColDesc(My.Resources.ButtonPR_PrixDeRevente & 3, cGridColDesc.gridColType.money, 4), ' 31
        New cGridColDesc(My.Resources.ButtonMarge & 3, cGridColDesc.gridColType.percent), ' 32
        New cGridColDesc(My.Resources.ButtonPR_PrixDeRevente & 4, cGridColDesc.gridColType.money, 4), ' 33
        New cGridColDesc(My.Resources.ButtonMarge & 4, cGridColDesc.gridColType.percent), ' 34
        New cGridColDesc(My.Resources.ButtonPR_PrixDeRevente & 5, cGridColDesc.gridColType.money, 4), ' 35
        New cGridColDesc(My.Resources.ButtonMarge & 5, cGridColDesc.gridColType.percent), ' 36
        New cGridColDesc("idMod", cGridColDesc.gridColType.id, 1), ' 37
        New cGridColDesc("idCoul", cGridColDesc.gridColType.id, 1), ' 38
        New cGridColDesc("idTail", cGridColDesc.gridColType.id, 1), ' 39
        New cGridColDesc("idLong", cGridColDesc.gridColType.id, 1), ' 40
        New cGridColDesc("idCat", cGridColDesc.gridColType.id, 1), ' 41
        New cGridColDesc("idFourn", cGridColDesc.gridColType.id, 1), ' 42
        New cGridColDesc("poids", cGridColDesc.gridColType.id, 1) ' 43
    }

    ''' <summary>
    ''' The combos bind with ValueMember "ID", so the selected value is the ID, not the list
    ''' position; IDs are deliberately out of display order (6 sits between 2 and 3). This list is
    ''' bound only when CanUsePR holds and adds ID 4, which listVisuPrix lacks.
    ''' </summary>
    Private listVisuPrixPR As ListItem() =
        {New ListItem(My.Resources.TxtTousLesPrix, 0),
         New ListItem(My.Resources.TxtAucunPrix, 1),
         New ListItem(My.Resources.TxtPrixDAchat, 2),
         New ListItem("Prix d'achat et de vente", 6),
         New ListItem(My.Resources.TxtPrixDeVente, 3),
         New ListItem(My.Resources.TxtPrixDeVenteSolde, 5),
         New ListItem(My.Resources.TxtPrixDeRevente, 4)}

    Private listVisuPrix As ListItem() =
        {New ListItem(My.Resources.TxtTousLesPrix, 0),
         New ListItem(My.Resources.TxtAucunPrix, 1),
         New ListItem(My.Resources.TxtPrixDAchat, 2),
         New ListItem("Prix d'achat et de vente", 6),
         New ListItem(My.Resources.TxtPrixDeVente, 3),
         New ListItem(My.Resources.TxtPrixDeVenteSolde, 5)}

    Private listGroup As ListItem() =
        {New ListItem(My.Resources.TxtAucun, 0),
         New ListItem(My.Resources.TxtFournisseurs, 1),
         New ListItem(My.Resources.TxtFournisseursCategories, 2),
         New ListItem(My.Resources.TxtCategories, 3),
         New ListItem(My.Resources.TxtCategoriesFournisseurs, 4)}

    ''' <summary>
    ''' Bound when CanShowFourn is false; it keeps IDs 0 and 3 from listGroup, so a given ID means
    ''' the same grouping whichever list is bound.
    ''' </summary>
    Private listGroupHideFourn As ListItem() =
        {New ListItem(My.Resources.TxtAucun, 0),
         New ListItem(My.Resources.TxtCategories, 3)}

    ''' <summary>
    ''' Friend, so other code in the assembly can read it; IDs run 0 to 8 in display order.
    ''' </summary>
    Friend listFilterQtt As ListItem() =
        {New ListItem(My.Resources.TxtToutesReferences, 0),
         New ListItem(My.Resources.TxtUniquementQte0, 1),
         New ListItem(My.Resources.TxtQtePositives, 2),
         New ListItem(My.Resources.TxtQteNegatives, 3),
         New ListItem(My.Resources.TxtQteInfOrEqual, 4),
         New ListItem(My.Resources.QteMoreOrEqual, 5),
         New ListItem(My.Resources.TxtRefSoldees, 6),
         New ListItem(My.Resources.TxtRefMasquees, 7),
         New ListItem(My.Resources.TxtRefMasquables, 8)}

    ''' <summary>
    ''' cbCumul binds to this list, and ChangeCumul is called right after binding; PrepareGrid
    ''' compares CurrentCumul with CumulEnum.none.
    ''' </summary>
    Private listCumul As ListItem() =
        {New ListItem(My.Resources.TxtModele, 0),
         New ListItem(My.Resources.TxtCouleur, 1),
         New ListItem(My.Resources.TxtAucun, 2)}

    Private extFilter As String = ""
    Private numPR As Integer = 0
#End Region
#Region "Désigner le dialogue"

    ' This is my dialog constructor
    Public Sub New()
        Me.InitializeComponent()

        ' Outside the designer, the designer-built filter control is taken out of szDialog and
        ' replaced by a new control built from it, either the quick or the full filter depending
        ' on the workstation's LoadSimpleProductFilter setting. The replacement is then put back
        ' in szDialog; at design time the original control is left untouched.
        If Not DesignMode Then
            Me.szDialog.Controls.Remove(UcProdFilter1)
            If slBase.defs.MyPoste.LoadSimpleProductFilter Then
                UcProdFilter1 = New ucProdFilterQuick(UcProdFilter1)
            Else
                UcProdFilter1 = New ucProdFilter(UcProdFilter1)
            End If
            Me.szDialog.Controls.Add(UcProdFilter1)
        End If

        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        tr.TraceTimer = True
        ' init column list for this grid
        MyBase.ColList = myColList
        ' ColList is assigned on the line above, so the positions passed here refer to myColList.
        ' Each call names the average column first, then the total column and the column it is
        ' weighed against.
        MyBase.AddAverageCol(colDef.pam, colDef.pat, colDef.qtt) ' add average col for total
        MyBase.AddAverageCol(colDef.pvm, colDef.pvt, colDef.qtt) ' add average col for total
        ' The margin columns pair two totals instead of a quantity.
        MyBase.AddAverageCol(colDef.margePV, colDef.pvt, colDef.pat) ' add average col for total
        MyBase.AddAverageCol(colDef.pvsm, colDef.pvst, colDef.qtt) ' add average col for total
        MyBase.AddAverageCol(colDef.margePVS, colDef.pvst, colDef.pat) ' add average col for total

        ' The toggles are inserted at fixed indices 9 to 12, each right after the one before, so
        ' they end up together in that order; changing an index or the order of these inserts
        ' moves them in the ribbon bar.
        _cmdShowCritCol.SmallImage = My.Resources.Criteres_16
        _cmdShowCritCol.Text = My.Resources.ButtonAfficherLesCriteres
        Me.stBarMenu.Items.Insert(9, _cmdShowCritCol)

        _cmdShowObsCol.SmallImage = My.Resources.Observation_16
        _cmdShowObsCol.Text = My.Resources.Button_Afficher_les_observations
        Me.stBarMenu.Items.Insert(10, _cmdShowObsCol)

        _cmdShowRefCol.SmallImage = My.Resources.Observation_16
        _cmdShowRefCol.Text = My.Resources.AfficherLaRéférenceModèle
        Me.stBarMenu.Items.Insert(11, _cmdShowRefCol)

        _cmdShowDesArtCol.SmallImage = My.Resources.Observation_16
        _cmdShowDesArtCol.Text = My.Resources.AfficherLaDésignationArticle
        Me.stBarMenu.Items.Insert(12, _cmdShowDesArtCol)

        ' Two fixed rows leave row 0 free for the merged group titles that PrepareGrid writes. The
        ' two frozen columns keep the selection and number columns in view while scrolling.
        ' modelCol points at the hidden idMod column.
        Me.fgAllowEdit = True
        Me.fgAllowGrouping = True
        Me.fixedRows = 2
        Me.frozenCols = 2
        Me.modelCol = colDef.idMod
        Me.supportPrintingDetail = True
    End Sub
    ''' <summary>
    ''' Shadows only replaces the method for calls made through a frmArticleRecherche reference; a
    ''' call through a base-typed reference skips the SetIcon step.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        MyBase.SetIcon(My.Resources.StockDetail_16)
        Return MyBase.ShowDialog()
    End Function

#End Region

    ''' <summary>
    ''' The base initialisation runs first, then the product filter's Init between two timing marks.
    ''' After that come the combos, each given DisplayMember and ValueMember before DataSource so
    ''' the binding uses them as soon as the data is attached.
    ''' </summary>
    Protected Overrides Sub InitializeDialog()
        tr.TraceFunctionEntry()

        MyBase.InitializeDialog()

        tr.TraceTime("avant ucProdFilter.Init")
        UcProdFilter1.Init()
        tr.TraceTime("après ucProdFilter.Init")

        Me.cbFilterQtt.DisplayMember = "Value"
        Me.cbFilterQtt.ValueMember = "ID"
        Me.cbFilterQtt.DataSource = listFilterQtt

        Me.cbVisualisation.DisplayMember = "Value"
        Me.cbVisualisation.ValueMember = "ID"

        ' The price view list depends on whether this station can use PR; without it, the PR entry
        ' (ID 4) is never offered.
        If slCommun.Utils.CanUsePR Then
            Me.cbVisualisation.DataSource = listVisuPrixPR
        Else
            Me.cbVisualisation.DataSource = listVisuPrix
        End If

        Me.cbGroupement.DisplayMember = "Value"
        Me.cbGroupement.ValueMember = "ID"
        If slCommun.Utils.CanShowFourn Then
            Me.cbGroupement.DataSource = listGroup
        Else
            Me.cbGroupement.DataSource = listGroupHideFourn
        End If

        Me.cbCumul.DisplayMember = "Value"
        Me.cbCumul.ValueMember = "ID"
        Me.cbCumul.DataSource = listCumul

        ChangeCumul()

        ' On a till workstation, the store selector is locked to this station's IdMag, and elemSel
        ' is switched to single selection before its selection mode is initialised.
        If slBase.defs.MyPoste.IsCaisse Then
            slCommun.defs.gMagSelector.MonoSelection = slBase.defs.MyPoste.IdMag
            elemSel.SingleSelection = True
            elemSel.InitSelectionMode()
        End If


        ' Brings the enabled state of the two barcode bounds in line with the interval checkbox's
        ' initial value.
        IntervalleSelection()

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Enables or disables the three action buttons of this form along with those handled by the
    ''' base class.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        Me.btPrintEtiq.Enabled = enable
        Me.btModifPrix.Enabled = enable
        Me.btRevente.Enabled = enable
        MyBase.EnableActionButtons(enable)
    End Sub


    ''' <summary>
    ''' Visibility is set before MyBase.LoadDialog, and btRevente appears only when both the PA-view
    ''' and PR rights are held.
    ''' </summary>
    Protected Overrides Sub LoadDialog()
        SetVisualisationVisibility()
        Me.fgResult.Cols(colDef.pam).Visible = canViewPAM
        Me.fgResult.Cols(colDef.pat).Visible = canViewPAM
        Me.fgResult.Cols(colDef.margePV).Visible = canViewPAM
        Me.fgResult.Cols(colDef.margePVS).Visible = canViewPAM
        Me.btRevente.Visible = CanChangeRevente()
        MyBase.LoadDialog()
    End Sub

    Private Sub IntervalleSelection()
        Me.tbFirstCB.Enabled = Me.chkIntervalle.Checked
        Me.tbLastCB.Enabled = Me.chkIntervalle.Checked
    End Sub

    Private Function CanChangeRevente() As Boolean
        Return slCommun.Utils.CanViewPA AndAlso slCommun.Utils.CanUsePR
    End Function

    Protected Overrides Sub CloseForm()
        MyBase.CloseForm()
        hashModCrit.Clear()
    End Sub

    ''' <summary>
    ''' Edit and visibility flags on ColList are set before MyBase.PrepareGrid so the base builds
    ''' the columns with them. Settings on fgResult.Cols come afterwards, once the grid columns
    ''' exist.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        ' set edit privilege for PV and margin
        If slCommun.Utils.CanUsePR Then
            ' A PR column is editable only when gPrixReventeMgr does not report that PR number as
            ' computed; without CanUsePR the flags are left unchanged.
            Me.ColList(colDef.pr1).AllowEdit = Not slCommun.defs.gPrixReventeMgr.IsComputed(1)
            Me.ColList(colDef.pr2).AllowEdit = Not slCommun.defs.gPrixReventeMgr.IsComputed(2)
            Me.ColList(colDef.pr3).AllowEdit = Not slCommun.defs.gPrixReventeMgr.IsComputed(3)
            Me.ColList(colDef.pr4).AllowEdit = Not slCommun.defs.gPrixReventeMgr.IsComputed(4)
            Me.ColList(colDef.pr5).AllowEdit = Not slCommun.defs.gPrixReventeMgr.IsComputed(5)
        End If
        ' pam is editable only on the central workstation; pvm and pvsm are also editable on other
        ' stations that hold the CaissePVEditable right.
        Me.ColList(colDef.pam).AllowEdit = slBase.defs.MyPoste.IsCentral
        Me.ColList(colDef.pvm).AllowEdit = slBase.defs.MyPoste.IsCentral OrElse slCommun.defs.gAdminOptMgr.HasRight(PosteAccess.CaissePVEditable)
        Me.ColList(colDef.pvsm).AllowEdit = slBase.defs.MyPoste.IsCentral OrElse slCommun.defs.gAdminOptMgr.HasRight(PosteAccess.CaissePVEditable)

        Me.ColList(colDef.fourn).Visible = slCommun.Utils.CanShowFourn()

        MyBase.PrepareGrid()

        Me.fgResult.Cols(colDef.criteres).Visible = _cmdShowCritCol.Pressed
        Me.fgResult.Cols(colDef.observation).Visible = _cmdShowObsCol.Pressed
        Me.fgResult.Cols(colDef.reference).Visible = _cmdShowRefCol.Pressed
        ' The designation column needs its toggle pressed and no cumul mode; with any cumul the
        ' column stays hidden even if the toggle is on.
        Me.fgResult.Cols(colDef.designationArt).Visible = _cmdShowDesArtCol.Pressed And CurrentCumul = CumulEnum.none

        ' Row 0 allows merging, so each range below that receives one text shows as a single bold,
        ' centred group title over its columns, e.g. from pam (column 17) to pat.
        Dim titleRow As Row = Me.fgResult.Rows(0)
        titleRow.AllowMerging = True
        titleRow.TextAlign = TextAlignEnum.CenterCenter
        titleRow.Style.Font = New Font(titleRow.Style.Font, FontStyle.Bold)

        Dim bigTitleRange As CellRange = Me.fgResult.GetCellRange(0, colDef.pam, 0, colDef.pat)
        bigTitleRange.Data = My.Resources.TxtPrixDAchat

        bigTitleRange = Me.fgResult.GetCellRange(0, colDef.pvm, 0, colDef.margePV)
        bigTitleRange.Data = My.Resources.TxtPrixDeVente

        bigTitleRange = Me.fgResult.GetCellRange(0, colDef.pvsm, 0, colDef.remise)
        bigTitleRange.Data = My.Resources.TxtPrixDeVenteSolde

        bigTitleRange = Me.fgResult.GetCellRange(0, colDef.pr1, 0, colDef.mr5)
        bigTitleRange.Data = My.Resources.TxtPrixDeRevente

        ' cache les cols de PR
        For c As Integer = colDef.pr1 To colDef.mr5
            Me.fgResult.Cols(c).Visible = False
        Next

        ' rename column title
        bigTitleRange = Me.fgResult.GetCellRange(0, colDef.fourn, 0, colDef.criteres)
        bigTitleRange.Data = My.Resources.TxtDesignation

        ' The pa column's visibility follows CanViewPA each time the grid is prepared.
        Me.fgResult.Cols(colDef.pa).Visible = slCommun.Utils.CanViewPA()

        ' Runs last so widths reflect the final titles and visibility.
        Me.fgResult.AutoSizeCols()
    End Sub

End Class
