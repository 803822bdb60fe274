' Searches sold articles over a date range, optionally narrowed to hours within a single day, and
' lists them in a grid, one row per record, with store, description, sold quantity and stock.
' PreProcessSearch checks the options, FillGrid stores the time filter and loads the rows, and
' PostFillGrid hands over to SetGroupingOrder, which sorts the grid and, when several stores are
' selected, builds tree nodes with totals. The buttons then act on that grid: Retro turns
' quantities into transfer documents, FillStockDepot adds a depot stock column and RepartCat
' charts quantities by category. Retro and RepartCat walk tree nodes when several stores are
' selected and plain rows otherwise, and Retro saves the store selection of gMagSelector and
' restores it on each exit.
Imports System.Data.SqlClient
Imports C1.Data
Imports C1.C1Preview
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slBons
Imports Syvoza.slStock
Imports Syvoza.slBons.dcCaisseDataContext
Imports Syvoza.slBase
Imports Syvoza.slBons.clsStat
Imports Syvoza.slBaseGrid

Public Class frmReassort
    Inherits frmBaseRech

    ''' <summary>
    ''' Column descriptors given to the base form; their order must match the colDef indices,
    ''' because every grid access below addresses columns by those numbers.
    ''' </summary>
    Dim myColList As New List(Of cGridColDesc)() From {New cGridColDesc(My.Resources.ButtonSel, cGridColDesc.gridColType.gclTypeCheck, 4), _
                                                        New cGridColDesc(My.Resources.ButtonCode, GetType(Long)), _
                                                        New cGridColDesc(My.Resources.ButtonMagasin, cGridColDesc.gridColType.gclTypeText), _
                                                        New cGridColDesc("idMag", cGridColDesc.gridColType.gclTypeNum, 1), _
                                                        New cGridColDesc(My.Resources.ButtonFournisseur, cGridColDesc.gridColType.gclTypeText), _
                                                        New cGridColDesc(My.Resources.ButtonCategorie, cGridColDesc.gridColType.gclTypeText), _
                                                        New cGridColDesc(My.Resources.ButtonSousCategorie, cGridColDesc.gridColType.gclTypeText), _
                                                        New cGridColDesc("idMod", cGridColDesc.gridColType.gclTypeNum, 1), _
                                                        New cGridColDesc(My.Resources.ButtonModele, cGridColDesc.gridColType.gclTypeText), _
                                                        New cGridColDesc(My.Resources.ButtonCoul, cGridColDesc.gridColType.gclTypeText), _
                                                        New cGridColDesc(My.Resources.ButtonTail, cGridColDesc.gridColType.gclTypeText), _
                                                        New cGridColDesc(My.Resources.ButtonLong, cGridColDesc.gridColType.gclTypeText, 1), _
                                                        New cGridColDesc(My.Resources.ButtonVendue, cGridColDesc.gridColType.gclTypeNumN, 2), _
                                                        New cGridColDesc(My.Resources.ButtonStock, cGridColDesc.gridColType.gclTypeNumN, 2), _
                                                        New cGridColDesc(My.Resources.ButtonDepot, cGridColDesc.gridColType.gclTypeNumN, 3), _
                                                        New cGridColDesc("P.A.T.", cGridColDesc.gridColType.gclPrice, 2)}

    ''' <summary>
    ''' Column indices in fgResult; lastCol equals the 16 entries of myColList. SetGroupingOrder can
    ''' move the code column to position 2, and then index idArt (1) holds the store name, which is
    ''' how grouping by store works.
    ''' </summary>
    Enum colDef
        sel = 0
        idArt = 1
        nomMag = 2
        idMag = 3
        fourn = 4
        cat = 5
        sCat = 6
        idMod = 7
        model = 8
        coul = 9
        tail = 10
        longueur = 11
        qte = 12
        qteStock = 13
        stockDepot = 14
        prixAchat = 15
        lastCol = 16
    End Enum

    Public Sub New()
        InitializeComponent()
        ' The grid keeps 2 fixed rows: row 0 carries the merged group headers set in PrepareGrid.
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.ColList = myColList

        modelCol = colDef.idMod
        fixedRows = 2
        fgAllowEdit = True
        fgAllowGrouping = True
        RequiredAccess = UserAccess.Gest
    End Sub

    ''' <summary>
    ''' Prepares the dialog's defaults before showing it.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        ' Dialog image
        Me.SetIcon(My.Resources.CaisseArtVendus_16)
        ' The hour pickers default to today from midnight until now.
        Me.dtFrom.Value = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
        Me.dtTo.Value = Now
        ' Transfers need a sender and at least one other store, so with a single store in the
        ' selector the two transfer buttons are hidden.
        If gMagSelector.ElemCount = 1 Then
            btCreateRetro.Visible = False
            btCreateCommandeInterne.Visible = False
        End If
        If gIdDepot <= 0 Then
            chkShowDepot.Visible = False
        End If
        ' The hour pickers stay disabled until chkFilterTime is checked.
        Panel1.Enabled = False

        Return MyBase.ShowDialog
    End Function

    ''' <summary>
    ''' Switches the action controls together with the base form's buttons.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        Me.btCreateRetro.Enabled = enable
        Me.btCreateCommandeInterne.Enabled = enable
        Me.chkGroupByMag.Enabled = enable
        ' The depot column is only offered when exactly one store is selected.
        Me.chkShowDepot.Enabled = enable AndAlso gMagSelector.SelectedElemCount = 1
        ' When grouped by store, the node rows carry no category, so the category chart is
        ' disabled.
        Me.btRepartCat.Enabled = enable AndAlso chkGroupByMag.Checked = False

        MyBase.EnableActionButtons(enable)
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        fgResult.Cols(colDef.longueur).Visible = gGlobalOptions.UseLongueur
        Dim dataCellRange As C1.Win.C1FlexGrid.CellRange
        With fgResult.Rows(0)
            .AllowMerging = True
            .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Style.Font = New System.Drawing.Font(.Style.Font, Drawing.FontStyle.Bold)
        End With
        ' Merges the top header cells so Quantity spans sold and stock, and Description spans
        ' supplier through length.
        dataCellRange = fgResult.GetCellRange(0, colDef.qte, 0, colDef.qteStock)
        dataCellRange.Data = My.Resources.ButtonQuantite

        dataCellRange = fgResult.GetCellRange(0, colDef.fourn, 0, colDef.longueur)
        dataCellRange.Data = My.Resources.ButtonDescription

        fgResult.Cols(colDef.fourn).Visible = Not gAdminOptMgr.HasRight(PosteAccess.AccesFicheArticle)
        ' The purchase price column depends on the user's right to view it.
        fgResult.Cols(colDef.prixAchat).Visible = slCommun.Utils.CanViewPA

        fgResult.AutoSizeCols()

    End Sub

    ''' <summary>
    ''' Lays out the results for the current store selection and grouping choice, then recomputes
    ''' totals.
    ''' </summary>
    Private Sub SetGroupingOrder()
        Dim dataCellRange As C1.Win.C1FlexGrid.CellRange
        fgResult.BeginUpdate()
        ClearTotalRows()

        ' Several stores: the checkbox column is hidden, so row selection only exists in
        ' single-store mode, and rows become tree nodes.
        If gMagSelector.SelectedElemCount > 1 Then

            fgResult.Cols(colDef.sel).Visible = False
            If chkGroupByMag.Checked Then
                ' Grouped by store, the code column moves to index 2 so the store name sits at
                ' index 1; otherwise code stays at index 1.
                fgResult.Cols(My.Resources.ButtonCode).Move(2)
            Else
                fgResult.Cols(My.Resources.ButtonCode).Move(1)
            End If
            ' Sorting columns 1 to 2 puts the column at index 1 first, so rows sort by store then
            ' code, or by code then store.
            dataCellRange = fgResult.GetCellRange(firstDataRow, colDef.idArt, lastDataRow, colDef.nomMag)
            fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, dataCellRange)

            If dataRows Then
                ComputeTotal()
                ' The tree is built on index 1, which is the store or the code depending on the
                ' move above.
                fgResult.Tree.Column = colDef.idArt
                RefreshTotal("{0}", colDef.idArt)
            End If
            isTreeMode = True
            ' Grouped by article, each node row copies the supplier-to-length cells from the first
            ' row beneath it, so a collapsed article still shows its description; RepartCat reads
            ' the category from these node rows.
            If Not chkGroupByMag.Checked Then
                Dim crow, ccol As Integer

                For crow = firstDataRow To lastDataRow
                    If fgResult.Rows(crow).IsNode Then
                        For ccol = colDef.fourn To colDef.longueur
                            fgResult(crow, ccol) = fgResult(crow + 1, ccol)
                        Next
                    End If
                Next
            End If

            ' The custom export menu is only offered in single-store mode.
            HideCustomMenu(1)
        Else

            fgResult.Cols(colDef.sel).Visible = True
            isTreeMode = False
            fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, colDef.idArt)
            If dataRows Then
                ComputeTotal()
            End If
            AddCustomMenu(1, My.Resources.TxtExporterEnPHL, Nothing)
        End If
        ' Re-applied here because this method also runs from chkGroupByMag_CheckedChanged.
        Me.btRepartCat.Enabled = Not chkGroupByMag.Checked

        fgResult.EndUpdate()
        fgResult.AutoSizeCols()

        fgResult.Tree.Show(1)
        fgResult.Select(firstDataRow, colDef.idArt)
        fgResult.Select()
    End Sub

    ''' <summary>
    ''' Returns False to cancel the search.
    ''' </summary>
    Protected Overrides Function PreProcessSearch() As Boolean
        ' The hour filter only applies to a one-day range; OK drops it and searches the whole
        ' period, Cancel stops the search.
        If UcDateRange1.StartDateStr <> UcDateRange1.EndDateStr AndAlso chkFilterTime.Checked Then
            If SyvozaMessage.Show(My.Resources.TxtLeFiltrageDesHeuresNEstUtilisableQueSiLaRecherchePorte, _
                               My.Resources.TxtAppuyezSurOKPourContinuerLaRechercheSansTenirCompte, _
                               My.Resources.TxtAppuyezSurCancelPourModifierVosOptions, _
                               SyvozaMessageBoxButtons.OKCancel, _
                               MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
            chkFilterTime.Checked = False
        End If
        ' A new search leaves the depot column unfilled; unchecking runs the handler, which hides
        ' it.
        chkShowDepot.Checked = False
        Return True
    End Function

    ''' <summary>
    ''' Loads the sold articles and adds one grid row per record; returns the row count, 0 when
    ''' nothing matched.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim RowIdx, RowCount As Integer
        Dim dr As C1DataRow
        If chkFilterTime.Checked Then
            ' Both bounds take the start day with the pickers' hour and minute and zero seconds,
            ' for example 09:30 and 12:15 give that day 09:30:00 to 12:15:00.
            slCommun.Utils.SaveTimeFilter(New DateTime(UcDateRange1.StartDate.Year, UcDateRange1.StartDate.Month, UcDateRange1.StartDate.Day, dtFrom.Value.Hour, dtFrom.Value.Minute, 0), _
                                 New DateTime(UcDateRange1.StartDate.Year, UcDateRange1.StartDate.Month, UcDateRange1.StartDate.Day, dtTo.Value.Hour, dtTo.Value.Minute, 0))
        Else
            UcDateRange1.Store()
            ' Drops the hours of an earlier search, so the period stored applies.
            slCommun.SqlUtils.ExecSimpleProc("EmptyTimeFilter", "uId", gDBConfigMgr.userId)
        End If
        ' Puts the code column back at index 1, so writes to colDef.idArt land in it even after a
        ' grouped-by-store view moved it.
        fgResult.Cols("code").Move(1)
        BeginDatabaseSearch()
        DSArticlesVendus.Clear()
        DSArticlesVendus.Fill()
        If dvArticlesVendus.Count = 0 Then
            EndDatabaseSearch()
            Return 0
        End If

        EndDatabaseSearch()

        For RowIdx = 0 To dvArticlesVendus.Count - 1
            ' Fraction done, from 0 up to just under 1.
            StepProgressBar(RowIdx / dvArticlesVendus.Count)
            dr = dvArticlesVendus.Item(RowIdx)

            With fgResult.Rows.Add
                .Item(colDef.sel) = False
                .Item(colDef.nomMag) = dr("nomMag")
                .Item(colDef.idMag) = dr("idMag")
                .Item(colDef.qte) = dr("qte")

                ' Records with article id 0 are shown under category "DIVERS" with only store and
                ' quantity; their description, stock and price cells stay empty.
                If CLng(dr("idArt")) = 0 Then
                    .Item(colDef.idArt) = 0
                    .Item(colDef.cat) = "DIVERS"
                    .Item(colDef.idMod) = 0
                Else
                    .Item(colDef.idArt) = dr("idArt")
                    .Item(colDef.fourn) = dr("fourn")
                    .Item(colDef.model) = dr("Model")
                    .Item(colDef.cat) = dr("cat")
                    .Item(colDef.sCat) = dr("SCat")
                    .Item(colDef.qteStock) = dr("qteStock")
                    .Item(colDef.prixAchat) = dr("PAT")
                    .Item(colDef.coul) = dr("coul")
                    .Item(colDef.tail) = dr("taille")
                    .Item(colDef.longueur) = dr("long")
                    .Item(colDef.idMod) = dr("idMod")
                End If
            End With
        Next

        FillGrid = dvArticlesVendus.Count
    End Function

    ''' <summary>
    ''' Grouping runs only when the search returned rows.
    ''' </summary>
    Protected Overrides Sub PostFillGrid()
        If dataRows Then
            SetGroupingOrder()
        End If
    End Sub

    ''' <summary>
    ''' Builds transfer documents of the given type from the grid's quantities, through
    ''' frmReassortRetro for the pricing mode and frmSaisieCB for entry.
    ''' </summary>
    Private Sub Retro(ByVal typeDeBon As TypeBon)
        Dim retroDest As Integer
        ' Read before the selector is changed by SelectOneElem below.
        Dim idMag As Integer = gMagSelector.SelectedElemId
        gMagSelector.SaveMagSelection()

        ' Several stores: each store node is a destination and the user picks one sending store.
        If gMagSelector.SelectedElemCount <> 1 Then
            Dim magCellRange As C1.Win.C1FlexGrid.CellRange
            Dim node As C1.Win.C1FlexGrid.Node
            Dim helperStr As String = Nothing
            Dim TmpFileName As String

            ' Checking this runs chkGroupByMag_CheckedChanged, which regroups the grid by store so
            ' each node is one destination.
            chkGroupByMag.Checked = True

            ' The outer loop asks again for a sender whenever the inner walk stops early, because
            ' the chosen sender is one of the destinations; node is then not Nothing.
            Do
                If Not gMagSelector.SelectOneElem(helperStr, retroDest, My.Resources.TitleMagasinExpediteur) Then
                    gMagSelector.RestoreMagSelection()
                    Exit Sub
                End If
                node = fgResult.Rows(fixedRows + 1).Node
                Do While Not node Is Nothing
                    magCellRange = node.GetCellRange
                    ' TopRow is the node row itself, so the store id is read from the first data
                    ' row under it.
                    If retroDest = CInt(fgResult(magCellRange.TopRow + 1, colDef.idMag)) Then
                        SyvozaMessage.Show(My.Resources.TxtLExpediteurNePeutEtreUnDesMagasinsDestinatairesSelectionnes, My.Resources.TitleRetrocessionDeStocks)
                        Exit Do
                    End If
                    ' Any destination that is refused ends the whole operation.
                    If Not slCommun.Utils.CanCreateCommandeInterne(CInt(fgResult(magCellRange.TopRow + 1, colDef.idMag))) Then
                        gMagSelector.RestoreMagSelection()
                        Exit Sub
                    End If
                    node = node.GetNode(C1.Win.C1FlexGrid.NodeTypeEnum.NextSibling)
                Loop
            Loop While Not node Is Nothing
            Using frmRetro As New frmReassortRetro()
                If frmRetro.ShowDialog = Windows.Forms.DialogResult.OK Then
                    node = fgResult.Rows(fixedRows + 1).Node
                    Do While Not node Is Nothing
                        magCellRange = node.GetCellRange
                        ' One temporary code file per destination, holding that node's data rows;
                        ' the code column is found by name because it has moved.
                        TmpFileName = My.Computer.FileSystem.GetTempFileName()
                        slCommun.Utils.ExportToPHL(fgResult, magCellRange.TopRow + 1, magCellRange.BottomRow, fgResult.Cols(My.Resources.ButtonCode).Index, colDef.qte, TmpFileName, -1, False, True)
                        Using saisieCB As New frmSaisieCB
                            saisieCB.IdDest = CInt(fgResult(magCellRange.TopRow + 1, colDef.idMag))
                            saisieCB.IdMag = retroDest
                            saisieCB.CodeFileName = TmpFileName
                            saisieCB.InitialTypeRetro = frmRetro.ModeRetro
                            If frmRetro.ModeRetro = TypeRetro.MargePourcentage Then
                                saisieCB.MargeRetro = frmRetro.Marge
                            End If
                            saisieCB.ShowDialog(typeDeBon)
                            ' Each file is deleted once its entry dialog closes.
                            My.Computer.FileSystem.DeleteFile(TmpFileName)
                        End Using
                        node = node.GetNode(C1.Win.C1FlexGrid.NodeTypeEnum.NextSibling)
                    Loop
                End If
            End Using
        Else
            Dim tmpFileName As String

            ' Un seul magasin sélectionné
            If Not slCommun.Utils.CanCreateCommandeInterne(idMag) Then
                gMagSelector.RestoreMagSelection()
                Exit Sub
            End If
            tmpFileName = My.Computer.FileSystem.GetTempFileName()
            ' A partial row selection is exported differently from no selection or every row
            ' checked.
            If HasRowChecked() AndAlso CountCheckedRows() <> dataRows Then
                slCommun.Utils.ExportToPHL(fgResult, firstDataRow, lastDataRow, colDef.idArt, colDef.qte, tmpFileName, 0, True, True)
            Else
                slCommun.Utils.ExportToPHL(fgResult, firstDataRow, lastDataRow, colDef.idArt, colDef.qte, tmpFileName, -1, True, True)
            End If
            Using frmRetro As New frmReassortRetro
                If frmRetro.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Using saisieCB As New frmSaisieCB
                        saisieCB.IdDest = idMag
                        saisieCB.CodeFileName = tmpFileName
                        saisieCB.InitialTypeRetro = frmRetro.ModeRetro
                        If frmRetro.ModeRetro = TypeRetro.MargePourcentage Then
                            saisieCB.MargeRetro = frmRetro.Marge
                        End If
                        saisieCB.ShowDialog(typeDeBon)
                    End Using
                End If
            End Using
            ' Deleted whether the retro dialog was confirmed or not.
            My.Computer.FileSystem.DeleteFile(tmpFileName)
        End If
        gMagSelector.RestoreMagSelection()
    End Sub

    ''' <summary>
    ''' Fetches the depot stock of every data row, one query per row, keeping only the depot figure
    ''' among the three values returned.
    ''' </summary>
    Private Sub FillStockDepot()
        Dim RowIdx As Integer
        fgResult.BeginUpdate()

        Using db As New dcCaisseDataContext(gDBConfigMgr.cxString)
            Dim qteStockGlobal, qteStockDepot, qteStockVitrine As Decimal?
            For RowIdx = firstDataRow To lastDataRow
                db.GetStockArt(fgResult(RowIdx, colDef.idArt), gIdDepot, qteStockGlobal, qteStockDepot, qteStockVitrine)
                fgResult(RowIdx, colDef.stockDepot) = qteStockDepot
            Next
        End Using
        ' Totals are recomputed so the depot total shows the fetched figures.
        ComputeTotal(False)
        fgResult.EndUpdate()
        fgResult.AutoSizeCols()
        ' Show column
        fgResult.Cols(colDef.stockDepot).Visible = True
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return My.Resources.TitleListeDesArticlesVendus
    End Function

    ''' <summary>
    ''' Adds a header line with the hour range when the hour filter is on.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        SetDefaultHeaderTable(UcDateRange1)
        If chkFilterTime.Checked Then
            ' Row index Rows.Count writes one row past the current end of the header table.
            headerTable.Cells(headerTable.Rows.Count, 0).Text = String.Format(My.Resources.TxtFormatFiltrageHoraireDe0A1, dtFrom.Text, dtTo.Text)
        End If
    End Sub

#Region "Handlers"

    Private Sub chkGroupByMag_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGroupByMag.CheckedChanged
        ' With a single store no tree is built, so regrouping is skipped.
        If gMagSelector.SelectedElemCount <> 1 Then
            SetGroupingOrder()
        End If
    End Sub

    Private Sub btCreateRetro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCreateRetro.Click
        Retro(TypeBon.Retrocession)
    End Sub

    Private Sub btCreateCommandeInterne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCreateCommandeInterne.Click
        Retro(TypeBon.CommandeInterne)
    End Sub

    ''' <summary>
    ''' Exports all data rows, using Nothing in place of a file name; nothing happens on an empty
    ''' grid.
    ''' </summary>
    Protected Overrides Sub HandleCustomMenu1()
        If dataRows > 0 Then
            slCommun.Utils.ExportToPHL(fgResult, firstDataRow, lastDataRow, colDef.idArt, colDef.qte, Nothing, -1, False, False)
        End If
    End Sub

    Private Sub chkShowDepot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowDepot.CheckedChanged
        If chkShowDepot.Checked Then
            ' An empty or zero depot total means the column has not been fetched since the last
            ' search; a real zero total also triggers a new fetch.
            If fgResult(totalRow, colDef.stockDepot) Is Nothing OrElse CInt(fgResult(totalRow, colDef.stockDepot)) = 0 Then
                FillStockDepot()
            Else
                fgResult.Cols(colDef.stockDepot).Visible = True
            End If
        Else
            fgResult.Cols(colDef.stockDepot).Visible = False
        End If
    End Sub

    Private Sub btRepartCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRepartCat.Click
        RepartCat()
    End Sub

    ''' <summary>
    ''' Any change of criteria disables the action buttons, so actions can't run on results that no
    ''' longer match.
    ''' </summary>
    Private Sub chkFilterTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilterTime.CheckedChanged
        Panel1.Enabled = chkFilterTime.Checked
        EnableActionButtons(False)
    End Sub

    Private Sub dtFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtFrom.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub dtTo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtTo.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub UcDateRange1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcDateRange1.ValueChanged
        EnableActionButtons(False)
    End Sub

#End Region


    ''' <summary>
    ''' Sums sold quantities per category and shows them as a chart.
    ''' </summary>
    Private Sub RepartCat()
        Dim RowIdx As Integer

        Dim mag As New Dictionary(Of String, Integer)
        Dim n As C1.Win.C1FlexGrid.Node
        Dim r As C1.Win.C1FlexGrid.Row

        ' Several stores: the top-level article nodes are walked, reading the category copied onto
        ' each node row and its quantity cell; otherwise every data row is summed.
        If gMagSelector.SelectedElemCount <> 1 Then
            n = fgResult.Rows(fixedRows + 1).Node
            Do While Not n Is Nothing
                r = n.Row
                ' Example: rows of one category with 3 and 2 sold give that category 5.
                If mag.ContainsKey(CStr(r(colDef.cat))) Then
                    mag(CStr(r(colDef.cat))) += CInt(r(colDef.qte))
                Else
                    mag(CStr(r(colDef.cat))) = CInt(r(colDef.qte))
                End If
                n = n.GetNode(C1.Win.C1FlexGrid.NodeTypeEnum.NextSibling)
            Loop
        Else
            For RowIdx = firstDataRow To lastDataRow
                If mag.ContainsKey(CStr(fgResult(RowIdx, colDef.cat))) Then
                    mag(CStr(fgResult(RowIdx, colDef.cat))) += CInt(fgResult(RowIdx, colDef.qte))
                Else
                    mag(CStr(fgResult(RowIdx, colDef.cat))) = CInt(fgResult(RowIdx, colDef.qte))
                End If
            Next
        End If

        ' The totals become two parallel arrays for frmGraph; with no categories, both arrays are
        ' empty.
        Dim t(mag.Count - 1) As String
        Dim v(mag.Count - 1) As Integer
        Dim idx As Integer = 0

        For Each k As KeyValuePair(Of String, Integer) In mag
            t(idx) = k.Key
            v(idx) = k.Value
            idx += 1
        Next

        Using frm As New frmGraph
            frm.SetData(t, v, 0)
            frm.SetAxesText("Catégorie", "Quantité")
            frm.RotateAxisX()
            frm.SetTitle("Répartition des articles vendus par catégorie")
            frm.ShowDialog()
        End Using
        mag.Clear()
    End Sub

End Class
