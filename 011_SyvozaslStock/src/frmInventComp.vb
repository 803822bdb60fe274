' Compares an inventory count with the theoretical stock of one store, shows each article's
' difference in a grid, and can post those differences back to stock. A search first reads the
' inventory preparation date. DSInventComp_BeforeFill then builds the data filter from the product
' filter and the check boxes, and FillGrid turns each returned row into quantities, purchase-price
' values and ratios. The grouping combo is forced to flat mode during the fill and restored
' afterwards, and that restore regroups the grid through ChangeGroupingOrder. Printing hides
' columns and later restores them while recording that the result was printed. UpdateStock creates
' a log entry and sends every non-zero article difference inside one transaction.
Imports Syvoza.slTools
Imports Syvoza.slconnect
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports C1.C1Report
Imports C1.Win.C1Ribbon
Imports Syvoza.slBaseGrid
Imports Syvoza.slStVt

Public Class frmInventComp
    Inherits frmBaseRech

    ''' <summary>
    ''' Column indexes of the result grid. The order must match myColList entry by entry, because
    ''' cells are addressed by these values; lastCol is one past the last data column.
    ''' </summary>
    Private Enum colDef
        idArt
        ean
        fourn
        cat
        scat
        model
        couleur
        taille
        longueur
        criteres
        pam
        pa
        pv
        qttTheo
        qttInvent
        qttEcart
        qttRatio
        patTheo
        patInvent
        patEcart
        patRatio
        lastCol
    End Enum

    ''' <summary>
    ''' Column descriptors in colDef order. The four quantity columns and the four purchase-price
    ''' columns carry the Total modifier, so they take part in totals. The criteria column starts
    ''' hidden until the ribbon toggle shows it.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
    New cGridColDesc(My.Resources.ButtonNumero, GetType(Int64)),
    New cGridColDesc(My.Resources.ButtonEAN, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.ButtonFournisseur, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.ButtonCategorie, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.ButtonSousCategorie, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.TxtModele, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.ButtonCoul, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.ButtonTail, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.ButtonLong, cGridColDesc.gridColType.Text),
    New cGridColDesc(My.Resources.ButtonCriteres, cGridColDesc.gridColType.Text, cGridColDesc.gridColModifier.Hidden),
    New cGridColDesc(My.Resources.ButtonPAMoyen, cGridColDesc.gridColType.Curr),
    New cGridColDesc(My.Resources.ButtonDernierPA, cGridColDesc.gridColType.Curr),
    New cGridColDesc(My.Resources.ButtonPV, cGridColDesc.gridColType.Curr),
    New cGridColDesc(My.Resources.ButtonTheo, cGridColDesc.gridColType.FloatNumber, cGridColDesc.gridColModifier.Total),
    New cGridColDesc(My.Resources.ButtonInvent, cGridColDesc.gridColType.FloatNumber, cGridColDesc.gridColModifier.Total),
    New cGridColDesc(My.Resources.ButtonEcart, cGridColDesc.gridColType.FloatNumber, cGridColDesc.gridColModifier.Total),
    New cGridColDesc(My.Resources.ButtonRatio, cGridColDesc.gridColType.Pourc, cGridColDesc.gridColModifier.Total),
    New cGridColDesc(My.Resources.ButtonTheo, cGridColDesc.gridColType.Curr, cGridColDesc.gridColModifier.Total),
    New cGridColDesc(My.Resources.ButtonInvent, cGridColDesc.gridColType.Curr, cGridColDesc.gridColModifier.Total),
    New cGridColDesc(My.Resources.ButtonEcart, cGridColDesc.gridColType.Curr, cGridColDesc.gridColModifier.Total),
    New cGridColDesc(My.Resources.ButtonRatio, cGridColDesc.gridColType.Pourc, cGridColDesc.gridColModifier.Total)}

    ''' <summary>
    ''' Grouping choices in the same order as GroupColsEnum, so a combo index equals the enum value.
    ''' FillGrid relies on this when it saves SelectedIndex, and PostProcessSearch relies on it when
    ''' it restores the index.
    ''' </summary>
    Private listGroup() As ListItem = {New ListItem(My.Resources.TxtAucun, CInt(GroupColsEnum.none)),
        New ListItem(My.Resources.TxtFournisseurs, CInt(GroupColsEnum.fourn)),
        New ListItem(My.Resources.TxtFournisseursCategories, CInt(GroupColsEnum.fournCat)),
        New ListItem(My.Resources.TxtCategories, CInt(GroupColsEnum.cat)),
        New ListItem(My.Resources.TxtCategoriesFournisseurs, CInt(GroupColsEnum.catFourn))}

    ''' <summary>
    ''' id is the supplier, category, model or criterion forced into the filter, depending on
    ''' typeinventaire. dtPrep feeds the title and the report header. idGroup keeps the grouping
    ''' across a search. hasBeenPrinted decides whether the update offers a print. hashModCrit
    ''' caches criteria text per model id until the form closes.
    ''' </summary>
    Private id As Integer = -1, idMag As Int32, typeinventaire As TypeInventaire,
                     idGroup As Integer, dtPrep As Date, hasBeenPrinted As Boolean,
                     hashModCrit As New Dictionary(Of Integer, String)


    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Me.DesignMode = False Then
            ' The designer's filter control is replaced by a quick or full filter built from it.
            ' It is removed from the sizer first and the new instance is added back afterwards, so
            ' the new control takes its place in the layout.
            szDialog.Controls.Remove(UcProdFilter1)
            If slBase.defs.MyPoste.LoadSimpleProductFilter Then
                UcProdFilter1 = New ucProdFilterQuick(UcProdFilter1)
            Else
                UcProdFilter1 = New ucProdFilter(UcProdFilter1)
            End If
            szDialog.Controls.Add(UcProdFilter1)
        End If

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        cmd_ShowCritCol.SmallImage = My.Resources.Criteres_16
        cmd_ShowCritCol.Text = My.Resources.ButtonAfficherLesCriteres
        ' The criteria toggle is created in code rather than in the designer, and it is inserted
        ' at position 8 of the status bar menu.
        stBarMenu.Items.Insert(8, cmd_ShowCritCol)

        ColList = myColList
        fgAllowGrouping = True
        ' Two fixed rows: row 0 carries the merged group titles written in PrepareGrid, and row 1
        ' carries the column captions.
        fixedRows = 2
        frozenCols = 1

        ' Colonnes de total moyen
        AddAverageCol(colDef.qttRatio, colDef.qttEcart, colDef.qttInvent)
        AddAverageCol(colDef.patRatio, colDef.patEcart, colDef.patInvent)

    End Sub

    ''' <summary>
    ''' The store, inventory type and reference id are stored before the base dialog opens.
    ''' InitializeDialog reads all three to preselect the store and to seed the product filter.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idMag As Integer, ByVal typeInvent As TypeInventaire, ByVal idRef As Integer) As DialogResult

        Me.idMag = idMag
        Me.typeinventaire = typeInvent
        id = idRef

        SetIcon(My.Resources.Invent_Compare_16)

        ' Checkout posts cannot post inventory differences to stock, so the button is hidden
        ' there.
        btUpdateStock.Visible = Not slBase.defs.MyPoste.IsCaisse

        ShowDialog = MyBase.ShowDialog()

    End Function

    Protected Overrides Sub InitializeDialog()

        MyBase.InitializeDialog()

        UcProdFilter1.Init(True)

        ' A partial inventory limits the search to counted articles. Supplier, category, model and
        ' criterion inventories force their id into the product filter. Any other type leaves the
        ' filter free.
        Select Case typeinventaire
            Case Syvoza.slStock.TypeInventaire.partiel
                chkFilterInvent.Checked = True
            Case Syvoza.slStock.TypeInventaire.fourn
                UcProdFilter1.ForceIdFourn(id)
            Case Syvoza.slStock.TypeInventaire.cat
                UcProdFilter1.ForceIdCat(id)
            Case Syvoza.slStock.TypeInventaire.model
                UcProdFilter1.ForceIdMod(id)
            Case Syvoza.slStock.TypeInventaire.crit
                UcProdFilter1.ForceIdCrit(id)
        End Select

        ' Display and value members are set before DataSource, so the bound ListItems show Value
        ' and return ID as SelectedValue.
        cbGroupement.DisplayMember = "Value"
        cbGroupement.ValueMember = "ID"
        cbGroupement.DataSource = listGroup

        gMagSelector.MonoSelection = idMag

        ' On a checkout post the store selector is locked to the single store passed to
        ' ShowDialog.
        If slBase.defs.MyPoste.IsCaisse Then
            elemSel.SingleSelection = True
            elemSel.InitSelectionMode()
            elemSel.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Every filter or check box change calls this with False, so the stock update cannot be
    ''' applied to a grid that no longer matches the current criteria.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        Me.btUpdateStock.Enabled = enable

        MyBase.EnableActionButtons(enable)
    End Sub

    ''' <summary>
    ''' Clearing the criteria cache on close makes the next opening reread model criteria.
    ''' </summary>
    Protected Overrides Sub CloseForm()
        MyBase.CloseForm()
        hashModCrit.Clear()
    End Sub

    ''' <summary>
    ''' Column visibility follows post settings and user rights. When CanViewPA is false, the
    ''' purchase-price columns are hidden, including the four value columns computed from the
    ''' average purchase price.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()

        MyBase.PrepareGrid()

        fgResult.Cols(colDef.longueur).Visible = gGlobalOptions.UseLongueur
        fgResult.Cols(colDef.criteres).Visible = cmd_ShowCritCol.Pressed

        fgResult.Cols(colDef.ean).Visible = slBase.defs.MyPoste.ShowEAN
        fgResult.Cols(colDef.pam).Visible = slCommun.Utils.CanViewPA
        fgResult.Cols(colDef.pa).Visible = slCommun.Utils.CanViewPA

        fgResult.Cols(colDef.patTheo).Visible = slCommun.Utils.CanViewPA
        fgResult.Cols(colDef.patInvent).Visible = slCommun.Utils.CanViewPA
        fgResult.Cols(colDef.patEcart).Visible = slCommun.Utils.CanViewPA
        fgResult.Cols(colDef.patRatio).Visible = slCommun.Utils.CanViewPA

        fgResult.Cols(colDef.fourn).Visible = slCommun.Utils.CanShowFourn

        ' Row 0 allows merging, so writing the same title across a range gives one bold header
        ' over the designation, stock and purchase-price groups.
        With fgResult.Rows(0)
            .AllowMerging = True
            .TextAlign = TextAlignEnum.CenterCenter
            .Style.Font = New Font(.Style.Font, FontStyle.Bold)
        End With

        With fgResult.GetCellRange(0, colDef.patTheo, 0, colDef.patRatio)
            .Data = My.Resources.TxtPrixDAchat
        End With
        With fgResult.GetCellRange(0, colDef.qttTheo, 0, colDef.qttRatio)
            .Data = My.Resources.ButtonStock
        End With
        With fgResult.GetCellRange(0, colDef.fourn, 0, colDef.criteres)
            .Data = My.Resources.TxtDesignation
        End With

        fgResult.AutoSizeCols()

    End Sub

    ''' <summary>
    ''' Reads the preparation date of the selected store's inventory through an output parameter. A
    ''' store without one gets an error message, and returning False stops the search.
    ''' </summary>
    Protected Overrides Function PreProcessSearch() As Boolean

        'Recupérer l'heure de préparation de l'inventaire
        Using pex As New cProcExec("InventGetDate")

            pex.AddParam("idMag", elemSel.MonoSelectionId)
            pex.AddParam("datePrep", dtPrep, ParameterDirection.Output)
            pex.Exec()

            dtPrep = pex.DateParamValue("datePrep")

            ' A Nothing date means the procedure returned the default Date value, that is, no
            ' preparation was recorded.
            If dtPrep = Nothing Then
                SyvozaMessage.Show(My.Resources.ErrorLInventaireNAPasEtePreparePourCeMagasin,
                                   My.Resources.TitleEditionDInventaire, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

        End Using

        Text = String.Format(My.Resources.TxtFormatResultatDInventaireAu0, dtPrep.ToShortDateString)

        ' When the search runs before the form is shown, saved options are loaded first, so the
        ' criteria column state is known before FillGrid checks it.
        If Me.Visible = False Then
            LoadDialogOptions()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills the grid flat, one row per article, and returns the article count. It returns zero
    ''' with an empty grid when nothing matches.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer

        ' The grouping is saved and then forced to none. The resulting SelectedIndexChanged
        ' flattens the grid before rows are added, and PostProcessSearch puts the saved grouping
        ' back.
        idGroup = cbGroupement.SelectedIndex
        cbGroupement.SelectedIndex = 0

        'recherche des résultats

        BeginDatabaseSearch()

        DSInventComp.Fill()
        EndDatabaseSearch()

        If dvInventRechArt.Count = 0 Then
            Return 0
        End If


        For i As Integer = 0 To dvInventRechArt.Count - 1
            ' Progress is the fraction of articles already processed, from 0 up to just under 1.
            StepProgressBar(i / dvInventRechArt.Count)

            Dim row As C1.Data.C1DataRow = dvInventRechArt(i)
            Dim fgRow As Row = fgResult.Rows.Add
            With fgRow
                .Item(colDef.idArt) = row("idArt")
                .Item(colDef.ean) = row("codeB_EAN")
                .Item(colDef.fourn) = row("fourn")
                .Item(colDef.model) = row("nomMod")
                .Item(colDef.cat) = row("cat")
                .Item(colDef.scat) = row("SCat")
                .Item(colDef.couleur) = row("couleur")
                .Item(colDef.taille) = row("taille")
                .Item(colDef.longueur) = row("longueur")

                Dim prixAchatMoy As Double = CType(row("prixAchatMoy"), Double)

                .Item(colDef.pam) = prixAchatMoy
                .Item(colDef.pa) = row("dernierPA")
                .Item(colDef.pv) = row("prixVente")

                'stocks
                Dim qttInv As Decimal = CType(row("stoInv"), Decimal)
                Dim qttTheo As Decimal = CType(row("stotheo"), Decimal)
                ' Ecart is theoretical minus counted, and the ratio is ecart over counted. For
                ' example, theoretical 10 and counted 8 give ecart 2 and ratio 0.25. A counted
                ' quantity of 0 gives ratio 0 instead of a division by zero.
                Dim qttEcart As Decimal = qttTheo - qttInv

                .Item(colDef.qttTheo) = qttTheo
                .Item(colDef.qttInvent) = qttInv
                .Item(colDef.qttEcart) = qttEcart

                .Item(colDef.qttRatio) = If(qttInv = 0, 0, qttEcart / qttInv)

                ' Values use the average purchase price: with a price of 5, theoretical 10 and
                ' counted 8 give 50, 40 and an ecart of 10. The value ratio equals the quantity
                ' ratio because both terms are multiplied by the same price.
                .Item(colDef.patTheo) = Convert.ToDouble(qttTheo) * prixAchatMoy
                .Item(colDef.patInvent) = Convert.ToDouble(qttInv) * prixAchatMoy
                .Item(colDef.patEcart) = Convert.ToDouble(qttEcart) * prixAchatMoy
                .Item(colDef.patRatio) = .Item(colDef.qttRatio)

                ' Rows with a difference are colored across every data column: red when fewer were
                ' counted than expected (positive ecart), green when more were counted.
                If qttEcart <> 0 Then
                    Dim c As CellRange = fgResult.GetCellRange(fgRow.Index, 0, fgRow.Index, colDef.lastCol - 1)
                    With c.StyleNew
                        If qttEcart > 0 Then
                            c.StyleDisplay.ForeColor = Color.Red
                        Else
                            c.StyleDisplay.ForeColor = Color.Green
                        End If
                    End With
                End If

                ' Criteria are fetched only when the column is visible. The dictionary keeps one
                ' lookup per model id, so all articles of one model share a single call.
                If fgResult.Cols(colDef.criteres).Visible Then
                    Dim idMod As Integer = row("idMod")
                    If hashModCrit.ContainsKey(idMod) = False Then
                        hashModCrit(idMod) = slCommun.Utils.GetModCrit(row("idMod"))
                    End If
                    .Item(colDef.criteres) = hashModCrit(idMod)
                End If

            End With
        Next

        ' A fresh result has not been printed yet, so a later stock update will offer to print it.
        hasBeenPrinted = False

        Return dvInventRechArt.Count

    End Function

    ''' <summary>
    ''' Restoring the saved index fires SelectedIndexChanged, which regroups the freshly filled
    ''' grid.
    ''' </summary>
    Protected Overrides Function PostProcessSearch() As Boolean
        'Afficher à nouveau les articles par fournisseur
        cbGroupement.SelectedIndex = idGroup
        Return True
    End Function

    ''' <summary>
    ''' Reorders columns, sorts rows and builds subtotal nodes for the chosen grouping. Flat mode
    ''' puts number and EAN back in front and computes only the grand total.
    ''' </summary>
    Private Sub ChangeGroupingOrder(groupMode As GroupColsEnum)

        Dim fg As C1FlexGrid = fgResult

        ' The wait cursor, redraw suspension and tree display run only outside printing and
        ' searching. The block at the end uses the same condition, so BeginUpdate and EndUpdate
        ' always stay paired.
        If Not printingMode And Not searchingMode Then
            Cursor.Current = Cursors.WaitCursor
            fg.BeginUpdate()
        End If

        ' Totals rows from the previous layout are cleared first and then rebuilt by ComputeTotal
        ' for the new one.
        ClearTotalRows()
        If groupMode = GroupColsEnum.none Then

            ' In flat mode the supplier column is kept ahead of the category column.
            If fg.Cols(My.Resources.ButtonFournisseur).Index > fg.Cols(My.Resources.ButtonCategorie).Index Then
                fg.Cols(My.Resources.ButtonFournisseur).Move(fg.Cols(My.Resources.ButtonCategorie).Index)
            End If

            fg.Cols(My.Resources.ButtonNumero).Move(0)
            fg.Cols(My.Resources.ButtonEAN).Move(1)
            fg.Cols.Frozen = 1
            frozenCols = 1
            isTreeMode = False

            If dataRows <> 0 Then
                ComputeTotal()
            End If

            ' After the moves, column 0 is the article number, so the flat grid is sorted by
            ' article.
            fg.Sort(SortFlags.Ascending, 0)

        Else
            ' When leaving flat mode, number and EAN are moved behind the designation columns.
            ' Moving number to 8 and then EAN to 8 leaves number at 7 and EAN at 8. Unfreezing
            ' lets the grouping column come first.
            If isTreeMode = False Then 'Si on passe d'un tableau normal vers un tree
                fg.Cols(My.Resources.ButtonNumero).Move(8)
                fg.Cols(My.Resources.ButtonEAN).Move(8)
                fg.Cols.Frozen = 0
                frozenCols = 0
            End If

            ' The grouping column is moved ahead of the other designation column and used as the
            ' sort key, so its values form the first tree level.
            If groupMode = GroupColsEnum.fourn Or groupMode = GroupColsEnum.fournCat Then
                If fg.Cols(My.Resources.ButtonFournisseur).Index > fg.Cols(My.Resources.ButtonCategorie).Index Then
                    fg.Cols(My.Resources.ButtonFournisseur).Move(fg.Cols(My.Resources.ButtonCategorie).Index)
                End If
                fg.Sort(SortFlags.Ascending, fg.Cols(My.Resources.ButtonFournisseur).Index)
            Else
                If fg.Cols(My.Resources.ButtonCategorie).Index > fg.Cols(My.Resources.ButtonFournisseur).Index Then
                    fg.Cols(My.Resources.ButtonCategorie).Move(fg.Cols(My.Resources.ButtonFournisseur).Index)
                End If
                fg.Sort(SortFlags.Ascending, fg.Cols(My.Resources.ButtonCategorie).Index)
            End If
            ' The second sort covers the designation range from the first unfrozen column up to
            ' longueur, so rows inside each group are also ordered.
            Dim cr As CellRange = fgResult.GetCellRange(firstDataRow, frozenCols, lastDataRow, colDef.longueur)
            fg.Sort(SortFlags.Ascending, cr)

            ' RefreshTotal at frozenCols builds the first level of nodes. Two-level groupings also
            ' build a second level on the next column.
            If dataRows <> 0 Then
                ComputeTotal()
                fg.Tree.Column = frozenCols
                RefreshTotal("{0}", frozenCols)
                If groupMode = GroupColsEnum.catFourn Or groupMode = GroupColsEnum.fournCat Then
                    RefreshTotal("{0}", frozenCols + 1)
                End If

                ' Node ratios are recomputed from the node's own counted and ecart totals,
                ' overwriting what the subtotals placed there. For example, a node with counted 20
                ' and ecart 5 gets 0.25.
                For i As Integer = firstDataRow To fgResult.Rows.Count - 1
                    If fg.Rows(i).IsNode Then
                        fgResult.Item(i, colDef.qttRatio) = CDbl(If(CDec(fgResult.Item(i, colDef.qttInvent)) = 0, 0, CDec(fgResult.Item(i, colDef.qttEcart)) / CDec(fgResult.Item(i, colDef.qttInvent))))
                        fgResult.Item(i, colDef.patRatio) = If(CDbl(fgResult.Item(i, colDef.patInvent)) = 0, 0, CDbl(fgResult.Item(i, colDef.patEcart)) / CDbl(fgResult.Item(i, colDef.patInvent)))
                    End If
                Next

            End If

            isTreeMode = True

        End If

        fg.AutoSizeCols()
        fg.AutoSizeRows()

        If Not printingMode And Not searchingMode Then

            fg.EndUpdate()

            If dataRows <> 0 Then
                DisplayTotalCorrectly()
            End If

            ' The last Show call decides which outline level stays open: single-level groupings
            ' end on the first level, and two-level groupings on the second.
            If groupMode = GroupColsEnum.cat Or groupMode = GroupColsEnum.fourn Then
                fg.Tree.Show(frozenCols + 1)
                fg.Tree.Show(frozenCols)
            Else
                fg.Tree.Show(frozenCols + 1)
            End If


            ' The first data row is selected and the grid gets the focus.
            fgResult.Select(firstDataRow, 0)
            fgResult.Select()

            Cursor.Current = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Posts each article's difference to stock after a manager-rights check and a confirmation
    ''' message.
    ''' </summary>
    Private Sub UpdateStock()

        Dim i As Integer
        Dim qttInvent As Decimal

        ' Without manager rights, the user may switch level. RevertToOldLevel is set before the
        ' switch, and if the second check also fails the method ends without touching stock.
        If gAccessRights.HasAccess(UserAccess.SyvozaManager) = False Then

            RevertToOldLevel = True

            gAccessRights.ChangeLevel()

            If gAccessRights.HasAccess(UserAccess.SyvozaManager) = False Then
                SyvozaMessage.Show(My.Resources.ErrorDroitsDAccesInsuffisants, My.Resources.ErrorDemandezALAdministrateurSyvozaLeDroitDAccesALaSortie, My.Resources.TitleErreurDAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

        End If

        Dim sFilter As String = UcProdFilter1.ShortTextResult
        Dim sMessage As String = My.Resources.TxtATTENTION & vbCrLf
        Dim idLog As Integer

        ' Counts the article rows with a non-zero ecart. Tree nodes are skipped because they hold
        ' group totals. A count of zero means there is nothing to post, and the user is told so.
        Dim difArticleFiltered As Integer = 0
        For i = firstDataRow To fgResult.Rows.Count - 1
            If Me.isTreeMode Then
                If fgResult.Rows(i).IsNode Then
                    Continue For
                End If
            End If

            If CDec(fgResult.Item(i, colDef.qttEcart)) <> 0 Then
                difArticleFiltered += 1
            End If
        Next

        If difArticleFiltered = 0 Then
            SyvozaMessage.Show(My.Resources.TxtAucuneDesReferencesDeLaListeNeContientDEcartEntreLInventaire,
                My.Resources.TxtLaMiseAJourNEstPasNecessaire,
                My.Resources.TitleMiseAJourDuStockApresInventaire,
                SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The message states the scope: the whole stock, counted articles only, or the filter
        ' text. It then adds the reference count and the grand-total ecart from the totals row.
        If sFilter.Length = 0 Then
            If chkFilterInvent.Checked Then
                sMessage += My.Resources.TxtVousAllezMettreAJourUniquementLesProduitsDeLInventaire
            Else
                sMessage += My.Resources.TxtVousAllezMettreAJourTOUTLeStock
            End If
        Else
            sMessage += My.Resources.TxtVousAllezMettreAJourLesArticlesDuStockCorrespondant & vbCrLf & vbCrLf & sFilter

        End If
        sMessage += vbCrLf & String.Format(My.Resources.TxtFormatCeQuiCorrespondA0ReferenceSPourUnEcartTotalDe1Article, difArticleFiltered, fgResult.Item(totalRow, colDef.qttEcart))

        If SyvozaMessage.Show(sMessage, My.Resources.TitleMiseAJourDuStockApresInventaire, SyvozaMessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
            Exit Sub
        End If

        ' sFilter then becomes the log description. It is the full-stock text when unfiltered, and
        ' it gets the partial-inventory prefix when that box is checked. It is sent as a parameter
        ' of size 50.
        If sFilter.Length = 0 AndAlso chkFilterInvent.Checked = False Then
            sFilter = My.Resources.TxtStockComplet
        End If

        If chkFilterInvent.Checked Then
            sFilter = My.Resources.TxtInventairePartiel & sFilter
        End If

        ' txOpen makes the rollback run only after StartTransaction succeeded and before the
        ' commit. Any failure is rethrown wrapped in the stock update error.
        Dim txOpen As Boolean = False
        Try
            '-- Démarrer la transaction
            slConnect.defs.gTxMgr.StartTransaction()
            txOpen = True

            ' The log row is created first, and its id goes to every stock update call, so all
            ' changes of this run are tied to one log entry.
            Using pex As New cProcExec("InventLogCreate")

                pex.AddParam("idMag", elemSel.MonoSelectionId)
                pex.AddParam("dateOp", Now)
                pex.AddParam("desc", sFilter, 50, ParameterDirection.Input)
                pex.AddParam("id", 0, ParameterDirection.Output)
                pex.Exec()

                idLog = pex.IntParamValue("id")

            End Using

            ' One command is reused for every row. Its parameters are added once, typed Long and
            ' Decimal, and their values are swapped per article with ChangeParamValue.
            Using pex As New cProcExec("InventUpdateStock")
                pex.AddParam("idMag", elemSel.MonoSelectionId)
                pex.AddParam("idArt", CLng(0))
                pex.AddParam("ecart", CDec(0))
                pex.AddParam("idLog", idLog)

                For i = firstDataRow To fgResult.Rows.Count - 1
                    If Me.isTreeMode Then
                        If fgResult.Rows(i).IsNode Then
                            Continue For
                        End If
                    End If

                    ' Despite its name, qttInvent receives the row's ecart (theoretical minus
                    ' counted), and that value is what is sent.
                    qttInvent = fgResult.Item(i, colDef.qttEcart)

                    If qttInvent <> 0 Then

                        pex.ChangeParamValue("idArt", CLng(fgResult.Item(i, My.Resources.ButtonNumero)))
                        pex.ChangeParamValue("ecart", qttInvent)
                        pex.Exec()
                    End If
                Next i
            End Using

            ' The operation log records the description, the reference count and the grand-total
            ' ecart under the same idLog, inside the transaction.
            slCommun.Utils.LogOperation(elemSel.MonoSelectionId, String.Format(My.Resources.TxtFormatInventaire01References, sFilter, difArticleFiltered), 0, fgResult.Item(totalRow, colDef.qttEcart), TypeOperation.Inventaire, idLog, True, False)

            '-- Valider la transaction
            gTxMgr.CommitTransaction()
            txOpen = False

            ' The button is disabled after the commit, so the same differences cannot be posted
            ' twice from this grid.
            btUpdateStock.Enabled = False

            ' If the result was never printed, the user is offered a print before the grid is
            ' lost.
            If hasBeenPrinted = False Then
                If SyvozaMessage.Show(My.Resources.TxtLeStockAEteMisAJourAvecSuccesMaisLeResultatDeLaComparaison, My.Resources.TxtVoulezVousLImprimerMaintenant, My.Resources.TitleMiseAJourDuStockApresInventaire, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ProcessPrintGrid()
                End If
            Else
                SyvozaMessage.Show(My.Resources.TxtLeStockAEteMisAJourAvecSucces, My.Resources.TitleMiseAJourDuStockApresInventaire, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            If txOpen Then
                gTxMgr.RollbackTransaction()
            End If
            Throw New cTools.SyvozaException(My.Resources.ErrorErreurDeMiseAJourDuStock, ex)

        End Try

    End Sub

    ''' <summary>
    ''' The report header combines the title, the preparation date and the selected store's name.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        Return My.Resources.TxtAnalyseInventaireDeStockAu & dtPrep.ToShortDateString & " " & elemSel.MonoSelectionName
    End Function

    ''' <summary>
    ''' The header table gets the product filter description and the labels of the checked boxes. In
    ''' flat mode a totals table is added after them.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        If UcProdFilter1.HasFilter Then
            filterTable = UcProdFilter1.GetFilterHeader(cp)
        Else
            filterTable = cp.PrepareHeaderTable
        End If

        Dim s As String = ""
        If chkFilterEcart.Checked Then
            s = My.Resources.TxtArticlesAvecUnEcart
        End If
        If chkFilterInvent.Checked Then
            s &= My.Resources.TxtUniquementLesArticlesInventories
        End If
        cp.AddTableText(filterTable, filterTable.Rows.Count, 0, s, , True)

        ' The totals table is only printed in flat mode.
        If Me.isTreeMode = False Then
            'Écrire sous forme de tableau, les totaux
            Dim totalFgRow As Row = fgResult.Rows(Me.totalRow)

            ' Five-column table: a blank row, captions, a purchase-price row when the user may see
            ' prices, and a quantity row. Quantities use raw ToString, while values and ratios use
            ' the grid's display format.
            Dim renderTable As C1.C1Preview.RenderTable = cp.PrepareTableCols("", 5)
            cp.AddTableColText(renderTable, CGridPrinter.PrintStyleEnum.Normal, New String() {"", "", "", "", ""})
            cp.AddTableColText(renderTable, CGridPrinter.PrintStyleEnum.Normal, New String() {"Totaux", "Théorique", "Inventaire", "Différence", "Ratio"})
            If slCommun.Utils.CanViewPA Then
                cp.AddTableColText(renderTable, CGridPrinter.PrintStyleEnum.Normal, New String() {"Prix Achat:",
                                              fgResult.GetDataDisplay(totalRow, colDef.patTheo),
                                              fgResult.GetDataDisplay(totalRow, colDef.patInvent),
                                              fgResult.GetDataDisplay(totalRow, colDef.patEcart),
                                               fgResult.GetDataDisplay(totalRow, colDef.patRatio)})
            End If
            cp.AddTableColText(renderTable, CGridPrinter.PrintStyleEnum.Normal, New String() {"Quantité:",
                                    totalFgRow(colDef.qttTheo).ToString,
                                              totalFgRow(colDef.qttInvent).ToString,
                                              totalFgRow(colDef.qttEcart).ToString,
                                              fgResult.GetDataDisplay(totalRow, colDef.qttRatio)})

            cp.AddTableObject(filterTable, renderTable)

        End If

    End Sub

    ''' <summary>
    ''' Hides columns for printing. EndProcessPrintGrid undoes this, so the two lists must stay in
    ''' step.
    ''' </summary>
    Protected Overrides Sub PrepareGridForPrint()

        If Me.isTreeMode Then
            fgResult.Tree.Style = TreeStyleFlags.Lines

            ' Two-level groupings hide category through sale price. Category grouping hides
            ' sub-category through sale price and, just below, the supplier. Supplier grouping
            ' hides only the category.
            Select Case CType(cbGroupement.SelectedValue, GroupColsEnum)
                Case GroupColsEnum.fournCat, GroupColsEnum.catFourn
                    fgResult.Tree.Show(frozenCols + 1)
                    For i As Integer = colDef.cat To colDef.pv
                        fgResult.Cols(i).Visible = False
                    Next
                Case GroupColsEnum.cat
                    fgResult.Tree.Show(frozenCols + 1)
                    fgResult.Tree.Show(frozenCols)
                    For i As Integer = colDef.scat To colDef.pv
                        fgResult.Cols(i).Visible = False
                    Next
            End Select

            If CInt(cbGroupement.SelectedValue) = CInt(GroupColsEnum.cat) Then
                fgResult.Cols(My.Resources.ButtonFournisseur).Visible = False
            End If

            If CInt(cbGroupement.SelectedValue) = CInt(GroupColsEnum.fourn) Then
                fgResult.Cols(My.Resources.ButtonCategorie).Visible = False
            End If

        Else
            ' A flat print drops last purchase price, sale price, quantity ratio and all value
            ' columns. The totals table from PrepareHeaders still prints the value totals.
            fgResult.Cols(colDef.pa).Visible = False
            fgResult.Cols(colDef.pv).Visible = False
            fgResult.Cols(colDef.qttRatio).Visible = False
            fgResult.Cols(colDef.patTheo).Visible = False
            fgResult.Cols(colDef.patInvent).Visible = False
            fgResult.Cols(colDef.patEcart).Visible = False
            fgResult.Cols(colDef.patRatio).Visible = False
        End If


        MyBase.PrepareGridForPrint()

    End Sub

    ''' <summary>
    ''' Restores the columns hidden for printing. Those that depend on rights or post settings get
    ''' those checks again, and the tree style returns to CompleteLeaf. The result is then marked as
    ''' printed.
    ''' </summary>
    Protected Overrides Sub EndProcessPrintGrid()

        If Me.isTreeMode = True Then
            For i As Integer = colDef.fourn To colDef.pv
                fgResult.Cols(i).Visible = True
            Next
            fgResult.Cols(My.Resources.ButtonEAN).Visible = slBase.defs.MyPoste.ShowEAN
            fgResult.Cols(My.Resources.ButtonFournisseur).Visible = slCommun.Utils.CanShowFourn
            fgResult.Cols(colDef.criteres).Visible = cmd_ShowCritCol.Pressed
            fgResult.Cols(colDef.pam).Visible = slCommun.Utils.CanViewPA
            fgResult.Cols(colDef.pa).Visible = slCommun.Utils.CanViewPA
            fgResult.Tree.Style = TreeStyleFlags.CompleteLeaf

        Else
            fgResult.Cols(colDef.pa).Visible = slCommun.Utils.CanViewPA
            fgResult.Cols(colDef.pv).Visible = True
            fgResult.Cols(colDef.qttRatio).Visible = True
            fgResult.Cols(colDef.patTheo).Visible = slCommun.Utils.CanViewPA
            fgResult.Cols(colDef.patInvent).Visible = slCommun.Utils.CanViewPA
            fgResult.Cols(colDef.patEcart).Visible = slCommun.Utils.CanViewPA
            fgResult.Cols(colDef.patRatio).Visible = slCommun.Utils.CanViewPA
        End If

        hasBeenPrinted = True

        MyBase.EndProcessPrintGrid()

    End Sub

    ''' <summary>
    ''' Values must keep the order of listGroup, because combo indexes and enum values are used
    ''' interchangeably.
    ''' </summary>
    Private Enum GroupColsEnum
        none
        fourn
        fournCat
        cat
        catFourn
    End Enum

#Region "Controls Handlers"
    Private Sub chkFilterEcart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkFilterEcart.CheckedChanged
        EnableActionButtons(False)
    End Sub

    Private Sub chkFilterInvent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFilterInvent.CheckedChanged
        EnableActionButtons(False)
    End Sub

    Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        EnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' Changes fired while the form is initializing are ignored. Otherwise the grid is regrouped to
    ''' the selected value.
    ''' </summary>
    Private Sub cbGroupement_SelectedIndexChanged(ByVal sender As Object, e As System.EventArgs) Handles cbGroupement.SelectedIndexChanged

        If initializingForm Then
            Exit Sub
        End If

        ChangeGroupingOrder(CType(cbGroupement.SelectedValue, GroupColsEnum))

    End Sub

    Private Sub btUpdateStock_Click(sender As System.Object, e As System.EventArgs) Handles btUpdateStock.Click
        UpdateStock()
    End Sub

#End Region


#Region "Options"

    ''' <summary>
    ''' Created in code and inserted into the status bar by the constructor. Its pressed state is
    ''' saved with the dialog options.
    ''' </summary>
    Private WithEvents cmd_ShowCritCol As New RibbonToggleButton

    ''' <summary>
    ''' The toggle only shows or hides the column. Criteria text is filled only when the column was
    ''' visible during FillGrid, so turning it on after a search leaves the cells empty until the
    ''' next search.
    ''' </summary>
    Private Sub cmd_ShowCritCol_PressedChanged(sender As System.Object, e As System.EventArgs) Handles cmd_ShowCritCol.PressedChanged
        fgResult.Cols(colDef.criteres).Visible = cmd_ShowCritCol.Pressed
    End Sub

#End Region

    ''' <summary>
    ''' Conditions are added to the fill: the product filter text, the store id, and optionally
    ''' non-zero ecart and non-zero counted stock. The ecart condition uses the same
    ''' theoretical-minus-counted difference as FillGrid.
    ''' </summary>
    Private Sub DSInventComp_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSInventComp.BeforeFill

        Dim sFilter As String = UcProdFilter1.Filter

        If sFilter.Length <> 0 Then
            e.Filter.Add(New C1.Data.FilterCondition(DSInventComp, Me.dvInventRechArt.TableViewName, sFilter))
        End If

        e.Filter.Add(New C1.Data.FilterCondition(DSInventComp, Me.dvInventRechArt.TableViewName, "idMag = " & CStr(elemSel.MonoSelectionId)))

        If chkFilterEcart.Checked Then
            e.Filter.Add(New C1.Data.FilterCondition(DSInventComp, Me.dvInventRechArt.TableViewName, "(stoTheo - stoInv) <> 0"))
        End If

        If chkFilterInvent.Checked Then
            e.Filter.Add(New C1.Data.FilterCondition(DSInventComp, Me.dvInventRechArt.TableViewName, "stoInv <> 0"))
        End If

    End Sub

    ''' <summary>
    ''' The pressed state is stored as "True" or "False" text, which LoadDialogOptions reads back
    ''' with CBool, defaulting to "False".
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        slBase.defs.gDialogOptMgr.SetOption(Me, "ShowCritCol", cmd_ShowCritCol.Pressed.ToString)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        cmd_ShowCritCol.Pressed = CBool(slBase.defs.gDialogOptMgr.GetOption(Me, "ShowCritCol", "False"))
    End Sub

End Class
