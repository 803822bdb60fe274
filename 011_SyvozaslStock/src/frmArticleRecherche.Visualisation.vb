' Adapts the article search grid fgResult and its filter controls when the user changes the price
' view, the grouping/cumul mode or the quantity filter. ChangeVisualisation shows or hides price
' columns for CurrentVisu and fills the PR columns on demand. ChangeGroupingOrder reorders
' columns, resets the frozen count, sorts the rows and rebuilds tree totals. ChangeCumul and
' ChangeQttFilter only toggle the surrounding controls. The methods share form state (dataRows,
' frozenCols, isTreeMode, printingMode, searchingMode, firstDataRow, lastDataRow), and dataRows <>
' Nothing guards every step that needs loaded results.
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun
Imports Syvoza.slTools

Partial Public Class frmArticleRecherche
    Inherits slBaseGrid.frmBaseRech

#Region " Display form "

#Region " Visualisation change "
    ''' <summary>
    ''' Sets column visibility for the current price view. Columns are addressed by their colDef
    ''' position, so a change to the grid's column layout must be matched in colDef.
    ''' </summary>
    Private Sub ChangeVisualisation()
        ' Every case sets the same ten price columns; only the PR case also touches pr1 to pr5 and
        ' mr1 to mr5, and for the other cases the loop after the Select hides them by raw index.
        Select Case CurrentVisu
            Case VisuPrixEnum.All
                'Enable des prix
                Me.fgResult.Cols.Item(colDef.pa).Visible = CurrentCumul = CumulEnum.none And slCommun.Utils.CanViewPA()
                ' The total and average purchase columns and both margin columns depend on
                ' canViewPAM, not on CanViewPA, so the two rights can show different subsets.
                Me.fgResult.Cols.Item(colDef.pat).Visible = Me.canViewPAM
                Me.fgResult.Cols.Item(colDef.pam).Visible = Me.canViewPAM
                Me.fgResult.Cols.Item(colDef.pvm).Visible = True
                Me.fgResult.Cols.Item(colDef.pvt).Visible = True
                Me.fgResult.Cols.Item(colDef.pvsm).Visible = True
                Me.fgResult.Cols.Item(colDef.pvst).Visible = True
                Me.fgResult.Cols.Item(colDef.remise).Visible = True
                Me.fgResult.Cols.Item(colDef.margePV).Visible = Me.canViewPAM
                Me.fgResult.Cols.Item(colDef.margePVS).Visible = Me.canViewPAM

            ' A view with no prices hides all ten price columns unconditionally.
            Case VisuPrixEnum.None
                'Disable des prix
                Me.fgResult.Cols.Item(colDef.pa).Visible = False
                Me.fgResult.Cols.Item(colDef.pat).Visible = False
                Me.fgResult.Cols.Item(colDef.pam).Visible = False
                Me.fgResult.Cols.Item(colDef.pvm).Visible = False
                Me.fgResult.Cols.Item(colDef.pvt).Visible = False
                Me.fgResult.Cols.Item(colDef.pvsm).Visible = False
                Me.fgResult.Cols.Item(colDef.pvst).Visible = False
                Me.fgResult.Cols.Item(colDef.remise).Visible = False
                Me.fgResult.Cols.Item(colDef.margePV).Visible = False
                Me.fgResult.Cols.Item(colDef.margePVS).Visible = False

            Case VisuPrixEnum.PA
                'Enable des prix
                Me.fgResult.Cols.Item(colDef.pa).Visible = CurrentCumul = CumulEnum.none And slCommun.Utils.CanViewPA()
                Me.fgResult.Cols.Item(colDef.pat).Visible = Me.canViewPAM
                Me.fgResult.Cols.Item(colDef.pam).Visible = Me.canViewPAM
                'Disable des prix
                Me.fgResult.Cols.Item(colDef.pvm).Visible = False
                Me.fgResult.Cols.Item(colDef.pvt).Visible = False
                Me.fgResult.Cols.Item(colDef.pvsm).Visible = False
                Me.fgResult.Cols.Item(colDef.pvst).Visible = False
                Me.fgResult.Cols.Item(colDef.remise).Visible = False
                Me.fgResult.Cols.Item(colDef.margePV).Visible = False
                Me.fgResult.Cols.Item(colDef.margePVS).Visible = False

            ' This view shows purchase prices plus pvm and pvt, and keeps only the margePV margin
            ' (still gated by canViewPAM). pvsm, pvst, remise and margePVS stay hidden.
            Case VisuPrixEnum.PAPV
                'Enable des prix
                Me.fgResult.Cols.Item(colDef.pa).Visible = CurrentCumul = CumulEnum.none And slCommun.Utils.CanViewPA()
                Me.fgResult.Cols.Item(colDef.pat).Visible = Me.canViewPAM
                Me.fgResult.Cols.Item(colDef.pam).Visible = Me.canViewPAM
                Me.fgResult.Cols.Item(colDef.pvm).Visible = True
                Me.fgResult.Cols.Item(colDef.pvt).Visible = True
                'Disable des prix
                Me.fgResult.Cols.Item(colDef.pvsm).Visible = False
                Me.fgResult.Cols.Item(colDef.pvst).Visible = False
                Me.fgResult.Cols.Item(colDef.remise).Visible = False
                Me.fgResult.Cols.Item(colDef.margePV).Visible = Me.canViewPAM
                Me.fgResult.Cols.Item(colDef.margePVS).Visible = False

            Case VisuPrixEnum.PV
                'Disable des prix
                Me.fgResult.Cols.Item(colDef.pa).Visible = False
                Me.fgResult.Cols.Item(colDef.pat).Visible = False
                Me.fgResult.Cols.Item(colDef.pam).Visible = False
                'Enable des prix
                Me.fgResult.Cols.Item(colDef.pvm).Visible = True
                Me.fgResult.Cols.Item(colDef.pvt).Visible = True
                'Disable des prix
                Me.fgResult.Cols.Item(colDef.pvsm).Visible = False
                Me.fgResult.Cols.Item(colDef.pvst).Visible = False
                Me.fgResult.Cols.Item(colDef.remise).Visible = False
                Me.fgResult.Cols.Item(colDef.margePV).Visible = False
                Me.fgResult.Cols.Item(colDef.margePVS).Visible = False

            Case VisuPrixEnum.PVPVS
                'Disable des prix
                Me.fgResult.Cols.Item(colDef.pa).Visible = False
                Me.fgResult.Cols.Item(colDef.pat).Visible = False
                Me.fgResult.Cols.Item(colDef.pam).Visible = False
                'Enable des prix
                Me.fgResult.Cols.Item(colDef.pvm).Visible = True
                Me.fgResult.Cols.Item(colDef.pvt).Visible = True
                Me.fgResult.Cols.Item(colDef.pvsm).Visible = True
                Me.fgResult.Cols.Item(colDef.pvst).Visible = True
                Me.fgResult.Cols.Item(colDef.remise).Visible = True
                Me.fgResult.Cols.Item(colDef.margePV).Visible = False
                Me.fgResult.Cols.Item(colDef.margePVS).Visible = False

            ' Unlike the other views, pa here ignores CurrentCumul and depends on CanViewPA alone.
            Case VisuPrixEnum.PR
                Me.fgResult.Cols.Item(colDef.pa).Visible = slCommun.Utils.CanViewPA()
                Me.fgResult.Cols.Item(colDef.pat).Visible = False
                Me.fgResult.Cols.Item(colDef.pam).Visible = False
                Me.fgResult.Cols.Item(colDef.pvm).Visible = True
                Me.fgResult.Cols.Item(colDef.pvt).Visible = False
                Me.fgResult.Cols.Item(colDef.pvsm).Visible = False
                Me.fgResult.Cols.Item(colDef.pvst).Visible = False
                Me.fgResult.Cols.Item(colDef.remise).Visible = False
                Me.fgResult.Cols.Item(colDef.margePV).Visible = False
                Me.fgResult.Cols.Item(colDef.margePVS).Visible = False

                ' The five pr columns are always shown in this view, while the five mr columns
                ' follow CanViewPA like pa.
                Me.fgResult.Cols.Item(colDef.pr1).Visible = True
                Me.fgResult.Cols.Item(colDef.pr2).Visible = True
                Me.fgResult.Cols.Item(colDef.pr3).Visible = True
                Me.fgResult.Cols.Item(colDef.pr4).Visible = True
                Me.fgResult.Cols.Item(colDef.pr5).Visible = True
                Me.fgResult.Cols.Item(colDef.mr1).Visible = slCommun.Utils.CanViewPA()
                Me.fgResult.Cols.Item(colDef.mr2).Visible = slCommun.Utils.CanViewPA()
                Me.fgResult.Cols.Item(colDef.mr3).Visible = slCommun.Utils.CanViewPA()
                Me.fgResult.Cols.Item(colDef.mr4).Visible = slCommun.Utils.CanViewPA()
                Me.fgResult.Cols.Item(colDef.mr5).Visible = slCommun.Utils.CanViewPA()

                ' FillPRCols runs only when PRFilled is still false and results are loaded, so
                ' switching to PR on an empty grid fills nothing.
                If Not Me.PRFilled AndAlso Me.dataRows <> Nothing Then
                    Me.FillPRCols()
                End If

        End Select

        ' The hard-coded range 27 to 36 does not go through colDef, so a change in column layout
        ' must update these bounds as well as colDef.
        If CurrentVisu <> VisuPrixEnum.PR Then '? Uniquement si en mode PR
            'Disable des prix PR
            For c As Integer = 27 To 36
                Me.fgResult.Cols.Item(c).Visible = False
            Next
        End If

        ' The selection is reset to the first data row at the first column after the frozen ones,
        ' and the grid then takes the focus.
        If Me.dataRows <> Nothing Then
            Me.fgResult.Select(firstDataRow, fgResult.Cols.Frozen)
            Me.fgResult.Select()
        End If
    End Sub

#End Region

#Region " Cumul change "
    ''' <summary>
    ''' groupMode none gives a flat list with Numero and EAN frozen at columns 1 and 2. Any other
    ''' mode gives a tree grouped by Fournisseur and/or Categorie, with one frozen column, and
    ''' Numero and EAN moved to index 10.
    ''' </summary>
    Private Sub ChangeGroupingOrder(ByVal groupMode As GroupColsEnum)
        Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Me.fgResult
        Dim rowColRange As C1.Win.C1FlexGrid.CellRange

        ' The wait cursor and BeginUpdate are skipped in printing or searching mode. The block
        ' near the end uses the same test, so BeginUpdate and EndUpdate always come in pairs.
        If Not Me.printingMode And Not Me.searchingMode Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            fg.BeginUpdate()
        End If

        ' Existing total rows are cleared before any column move or sort in both branches.
        Me.ClearTotalRows()

        If groupMode = GroupColsEnum.none Then
            ' Fournisseur is kept before Categorie. If Categorie is at 3 and Fournisseur at 4,
            ' Fournisseur moves to index 3 and Categorie shifts to 4.
            If fg.Cols.Item(My.Resources.ButtonFournisseur).Index > fg.Cols.Item(My.Resources.ButtonCategorie).Index Then
                'Fourn avant Cat : on inverse
                fg.Cols.Item(My.Resources.ButtonFournisseur).Move(fg.Cols.Item(My.Resources.ButtonCategorie).Index)
            End If
            ' Numero is moved first and EAN second, so EAN lands right after it; these two columns
            ' are then the frozen area.
            fg.Cols.Item(My.Resources.ButtonNumero).Move(1)
            fg.Cols.Item(My.Resources.ButtonEAN).Move(2)
            fg.Cols.Frozen = 2
            Me.frozenCols = 2
            ' Clearing isTreeMode makes the next grouped call move Numero and EAN out of the
            ' frozen area again.
            Me.isTreeMode = False
            If Me.dataRows <> Nothing Then
                Me.ComputeTotal()
            End If

            Select Case CurrentCumul
                Case CumulEnum.couleur
                    'Trier par : Num article, Couleur
                    rowColRange = Me.fgResult.GetCellRange(firstDataRow, 3, lastDataRow, 8)
                    fg.Sort(SortFlags.Ascending, rowColRange)

                Case CumulEnum.model
                    'Trier par : Num article, modèle
                    Dim cr As C1.Win.C1FlexGrid.CellRange = Me.fgResult.GetCellRange(firstDataRow, 3, lastDataRow, 7)
                    fg.Sort(SortFlags.Ascending, cr)

                Case CumulEnum.none
                    'Trier par : Num article
                    fg.Sort(SortFlags.Ascending, 1)
            End Select
        Else
            ' Columns are moved only when leaving flat mode. When already in tree mode, switching
            ' between grouping kinds keeps the current layout.
            If Not Me.isTreeMode Then
                fg.Cols.Item(My.Resources.ButtonNumero).Move(10)
                fg.Cols.Item(My.Resources.ButtonEAN).Move(10)
                fg.Cols.Frozen = 1
                Me.frozenCols = 1
            End If

            ' fourn and fournCat lead with Fournisseur; the other modes, including catFourn, lead
            ' with Categorie. The leading column is then sorted first.
            If groupMode = GroupColsEnum.fourn Or _
                groupMode = GroupColsEnum.fournCat Then
                If fg.Cols.Item(My.Resources.ButtonFournisseur).Index > fg.Cols.Item(My.Resources.ButtonCategorie).Index Then
                    'Fourn avant Cat : on inverse
                    fg.Cols.Item(My.Resources.ButtonFournisseur).Move(fg.Cols.Item(My.Resources.ButtonCategorie).Index)
                End If
                fg.Sort(SortFlags.Ascending, fg.Cols.Item(My.Resources.ButtonFournisseur).Index)

            Else
                If fg.Cols.Item(My.Resources.ButtonCategorie).Index > fg.Cols.Item(My.Resources.ButtonFournisseur).Index Then
                    'Cat avant fourn : on inverse
                    fg.Cols.Item(My.Resources.ButtonCategorie).Move(fg.Cols.Item(My.Resources.ButtonFournisseur).Index)
                End If
                fg.Sort(SortFlags.Ascending, fg.Cols.Item(My.Resources.ButtonCategorie).Index)

            End If

            ' A second range sort starting at frozenCols (the group column) orders rows inside
            ' each group. The right bound is 8, 7 or 10 depending on the cumul.
            Select Case CurrentCumul
                Case CumulEnum.couleur
                    'Trier par : Num article, cat ou frs et couleur
                    Dim cr As C1.Win.C1FlexGrid.CellRange = Me.fgResult.GetCellRange(firstDataRow, frozenCols, lastDataRow, 8)
                    fg.Sort(SortFlags.Ascending, cr)
                Case CumulEnum.model
                    'Trier par : Num article, cat ou frs et modele
                    Dim cr As C1.Win.C1FlexGrid.CellRange = Me.fgResult.GetCellRange(firstDataRow, frozenCols, lastDataRow, 7)
                    fg.Sort(SortFlags.Ascending, cr)
                Case CumulEnum.none
                    'Trier par : Num article, cat ou frs et couleur et modele
                    Dim cr As C1.Win.C1FlexGrid.CellRange = Me.fgResult.GetCellRange(firstDataRow, frozenCols, lastDataRow, 10)
                    fg.Sort(SortFlags.Ascending, cr)
            End Select

            ' The tree is anchored on the group column. One total level is built at frozenCols,
            ' and the two-level modes catFourn and fournCat add a second level on the next column.
            If Me.dataRows <> Nothing Then
                Me.ComputeTotal()
                fg.Tree.Column = frozenCols
                Me.RefreshTotal("{0}", frozenCols)
                If groupMode = GroupColsEnum.catFourn Or _
                    groupMode = GroupColsEnum.fournCat Then
                    Me.RefreshTotal("{0}", frozenCols + 1)
                End If
            End If
            ' isTreeMode is set after the totals so the branch at the top of this block sees the
            ' old layout state.
            Me.isTreeMode = True
        End If

        ' Widths and heights are recomputed after the reorder, because the moved columns change
        ' their content.
        fg.AutoSizeCols()
        fg.AutoSizeRows()

        If Not Me.printingMode And Not Me.searchingMode Then
            fg.EndUpdate()

            If Me.dataRows <> Nothing Then
                Me.DisplayTotalCorrectly()
            End If

            ' Both outline levels are shown in turn; the second call, on frozenCols, sets the
            ' level left visible.
            fg.Tree.Show(frozenCols + 1)
            fg.Tree.Show(frozenCols)
            Me.fgResult.Select(firstDataRow, fgResult.Cols.Frozen)
            Me.fgResult.Select()
            Windows.Forms.Cursor.Current = Cursors.Default
        End If
        fg = Nothing
    End Sub

    ''' <summary>
    ''' The interval checkbox, the extended filter panel and custom menus 1 to 3 are available only
    ''' without cumul. Any cumul disables or hides the same items, using the same menu ids.
    ''' </summary>
    Private Sub ChangeCumul()

        If CurrentCumul = CumulEnum.none Then
            Me.chkIntervalle.Enabled = True
            Me.pnlExtFilter.Visible = True
            Me.AddCustomMenu(1, My.Resources.ButtonExporterEnPHL, Nothing)
            Me.AddCustomMenu(2, "Export catalogue", Nothing)
            Me.AddCustomMenu(3, "Démarrer une saisie de code (avec F4)", Nothing)
        Else
            Me.chkIntervalle.Enabled = False
            Me.pnlExtFilter.Visible = False
            Me.HideCustomMenu(1)
            Me.HideCustomMenu(2)
            Me.HideCustomMenu(3)
        End If
    End Sub

#End Region

#Region " Qtt Filter change "
    ''' <summary>
    ''' LessThan and MoreThan show the value box and give it focus. The zero-stock checkbox is shown
    ''' for LessThan and for unlisted filters, and hidden for MoreThan, Zero, Deleted and CanDelete.
    ''' </summary>
    Private Sub ChangeQttFilter()
        Dim curQttFilt As FiltreQttEnum = CurrentQttFilter

        Select Case curQttFilt
            Case FiltreQttEnum.LessThan
                Me.tbQttValue.Visible = True
                Me.tbQttValue.Select()
                Me.chkDisplayStockZero.Visible = True
            Case FiltreQttEnum.MoreThan
                Me.tbQttValue.Visible = True
                Me.tbQttValue.Select()
                Me.chkDisplayStockZero.Visible = False
            Case FiltreQttEnum.Zero
                Me.tbQttValue.Visible = False
                Me.chkDisplayStockZero.Visible = False
            Case FiltreQttEnum.Deleted, _
                FiltreQttEnum.CanDelete
                ' Deleted and CanDelete require all stores to be selected. Otherwise a message is
                ' shown and the combo is reset to All, and the controls are left as they were.
                If Not slCommun.defs.gMagSelector.AllElemSelected Then
                    SyvozaMessage.Show(My.Resources.ErrorCetteOptionNEstDisponibleQueLorsqueTousLesMagasinsSont, My.Resources.TitleMasquageDeReferences)
                    cbFilterQtt.SelectedValue = FiltreQttEnum.All
                Else
                    Me.tbQttValue.Visible = False
                    Me.chkDisplayStockZero.Visible = False
                End If
            ' Any filter not listed above, such as All, hides the value box but offers the
            ' zero-stock checkbox.
            Case Else
                Me.tbQttValue.Visible = False
                Me.chkDisplayStockZero.Visible = True
        End Select
    End Sub

#End Region

#End Region

End Class
