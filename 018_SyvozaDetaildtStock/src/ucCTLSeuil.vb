' Shows stock thresholds in a grid, one cell per article and store, with three alarm levels beside
' the quantity and an optional ordered quantity. SetData stores the threshold view and the store
' list. RefreshControlModel or RefreshControlArticle then chooses the grid dimensions, copies the
' view into gridData and displays it. RefreshGrid shows stock, threshold or shortfall depending on
' the display mode and on _level. Edits go back into gridData through ProcessCellChange, and
' UpdateDataView copies the three alarms from gridData into dvSeuil, finding each row by idMod,
' idArt and idMag.
Imports Syvoza.slStVt

Public Class ucCTLSeuil

    ''' <summary>
    ''' The threshold rows, set by SetData. FillGridData reads them, and UpdateDataView and
    ''' CellSelectionInfo look them up with Find on the values idMod, idArt, idMag, in that order.
    ''' </summary>
    Private dvSeuil As C1.Data.C1DataView

    ''' <summary>
    ''' Chooses which alarm column (1, 2 or 3) is shown, edited and subtracted. For any other value,
    ''' RefreshGrid leaves threshold and shortfall cells unset and ProcessCellChange ignores edits.
    ''' </summary>
    Private _level As Integer = 1
    ''' <summary>
    ''' When False, FillGridData stores 0 as qttCom, so stock and shortfall displays use qtt alone.
    ''' </summary>
    Private _useQteCom As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property Level() As Integer
        Get
            Return (_level)
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property


    Public Property UseQteCom() As Boolean
        Get
            Return (_useQteCom)
        End Get
        Set(ByVal value As Boolean)
            _useQteCom = value
        End Set
    End Property

    Public Sub SetMode(ByVal modeVisu As slBase.ModeVisualisation)

        Me.modeVisu = modeVisu
        ' RefreshGrid calls AllowEdit again for each display mode, so this setting holds only
        ' until the next refresh.
        AllowEdit(modeVisu = slBase.ModeVisualisation.edit)

    End Sub

    ''' <summary>
    ''' Call SetMode first, because CanUseLigneType is switched on here only when modeVisu is
    ''' already edit, and nothing here switches it off. nbElemCTL(ct_CTL_Mag) receives what FillCTLList
    ''' returns for the store list, which the refresh methods compare to 1.
    ''' </summary>
    Public Sub SetData(ByRef dv As C1.Data.C1DataView, ByVal idMod As Integer, ByVal useFilteredMag As Boolean)

        Dim dvMag As C1.Data.C1DataView

        If modeVisu = slBase.ModeVisualisation.edit Then
            CanUseLigneType = True
        End If

        MyBase.SetData()

        dvSeuil = dv

        Me.idMod = idMod

        ' True takes only the stores selected in the global selector, and False takes its full
        ' list.
        If useFilteredMag Then
            dvMag = slCommun.defs.gMagSelector.SelectedElemList()
        Else
            dvMag = slCommun.defs.gMagSelector.ElemList()
        End If


        ' A new list is built on each call, so stores from an earlier SetData are not kept.
        slMag = New slStVt.cInfoListDestBon
        Me.nbElemCTL(CTLDataType.ct_CTL_Mag) = FillCTLList(dvMag, slMag, "id", "raison_sociale")

    End Sub

    Public Sub RefreshControlModel(ByRef isCTL As Boolean)

        DefineStyles()
        PrepareTailLong()

        ' The colour count comes from dvSeuil here. RefreshControlArticle forces it to 0 instead,
        ' which PrepareGrids and PrintModeleHeader treat as article mode.
        nbElemCTL(CTLDataType.ct_CTL_Coul) = FillAndSortCTLList(dvSeuil, slCoul, "idCoul", "couleur")

        CheckGridChange()

        ' A store dimension is added only when nbElemCTL(ct_CTL_Mag) is above 1. isCTL tells the caller
        ' whether the colour and length layout was chosen.
        If Me.nbElemCTL(CTLDataType.ct_CTL_Long) <= 1 Then

            If Me.nbElemCTL(CTLDataType.ct_CTL_Mag) <= 1 Then
                RefreshControlLayout(CTLDataType.ct_CTL_None, CTLDataType.ct_CTL_Coul, CTLDataType.ct_CTL_Tail, CTLDataType.ct_CTL_None)
            Else
                RefreshControlLayout(CTLDataType.ct_CTL_None, CTLDataType.ct_CTL_Coul, CTLDataType.ct_CTL_Tail, CTLDataType.ct_CTL_Mag)
            End If

            isCTL = False

        Else

            If Me.nbElemCTL(CTLDataType.ct_CTL_Mag) <= 1 Then
                RefreshControlLayout(CTLDataType.ct_CTL_Coul, CTLDataType.ct_CTL_Long, CTLDataType.ct_CTL_Tail, CTLDataType.ct_CTL_None)
            Else
                RefreshControlLayout(CTLDataType.ct_CTL_Coul, CTLDataType.ct_CTL_Long, CTLDataType.ct_CTL_Tail, CTLDataType.ct_CTL_Mag)
            End If

            isCTL = True
        End If

        ' The grid is filled, formatted and displayed only after the layout call above has set the
        ' dimensions. For example, with 1 length and 3 stores the layout is None, Coul, Tail, Mag,
        ' and isCTL comes back False.
        FillGridData()

        SetColFormat()

        RefreshGrid()

    End Sub

    ''' <summary>
    ''' Lays out a single article with no colour dimension and no CheckGridChange or SetColFormat
    ''' step. With 1 length the stores become the second dimension, whatever their count. With 3
    ''' lengths and 1 store the layout is None, Long, Tail, None. With 3 lengths and 4 stores, Mag
    ''' is added as the fourth dimension.
    ''' </summary>
    Public Sub RefreshControlArticle()

        DefineStyles()

        PrepareTailLong()

        ' A colour count of 0 makes PrepareGrids insert the temporary "Code B." row and makes
        ' PrintModeleHeader read colour and length from the first data row.
        Me.nbElemCTL(CTLDataType.ct_CTL_Coul) = 0

        If nbElemCTL(CTLDataType.ct_CTL_Long) <= 1 Then
            RefreshControlLayout(CTLDataType.ct_CTL_None, CTLDataType.ct_CTL_Mag, CTLDataType.ct_CTL_Tail, CTLDataType.ct_CTL_None)
        ElseIf nbElemCTL(CTLDataType.ct_CTL_Mag) <= 1 Then
            RefreshControlLayout(CTLDataType.ct_CTL_None, CTLDataType.ct_CTL_Long, CTLDataType.ct_CTL_Tail, CTLDataType.ct_CTL_None)
        Else
            RefreshControlLayout(CTLDataType.ct_CTL_None, CTLDataType.ct_CTL_Long, CTLDataType.ct_CTL_Tail, CTLDataType.ct_CTL_Mag)
        End If

        FillGridData()

        RefreshGrid()

    End Sub

    Public Sub SelectCell(ByVal idTail As Integer)
        ' The row is always 2. The column is the size's position in slTail plus 2, so the size at
        ' position 0 lands in column 2.
        MyBase.SelectCell(2, slTail.GetPosFromId(idTail) + 2)
    End Sub

    Protected Overrides Sub CreateArticles(ByVal row As Integer, ByVal col As Integer)
        ' rien dans ce cas car autorisé en directe en mode visualisation grâce à SetupArticleRow  
    End Sub

    Private Sub FillGridData()

        Dim i As Integer
        Dim rowCTL As Integer
        Dim colCTL As Integer
        Dim sheetCTL As Integer
        Dim dr As C1.Data.C1DataRow

        ' Rows for which GetTableIndexesFromId returns False are skipped. A later row that maps to
        ' the same cell replaces the earlier one. The first index is the one RefreshGrid reads as
        ' the list index.
        For i = 0 To dvSeuil.Count - 1
            dr = dvSeuil(i)
            If GetTableIndexesFromId(dr, rowCTL, colCTL, sheetCTL) Then
                If _useQteCom Then
                    gridData(rowCTL, colCTL, sheetCTL) = New defs.gridElemSeuil(dr("idArt"), dr("idMag"), dr("qtt"), dr("alarm1"), dr("alarm2"), dr("alarm3"), dr("qttCom"))
                Else
                    gridData(rowCTL, colCTL, sheetCTL) = New defs.gridElemSeuil(dr("idArt"), dr("idMag"), dr("qtt"), dr("alarm1"), dr("alarm2"), dr("alarm3"), 0)
                End If

            End If
        Next

    End Sub

    Protected Overrides Sub RefreshGrid()
        Dim i As Integer
        Dim j As Integer

        ' Nothing is drawn and the cursor is left unchanged until a display mode has been chosen.
        If currentDisplayMode = CTLDisplayMode.ctl_Undefined Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ' Only the slice of gridData for the current list is written, shifted by the fixed rows
        ' and columns. Empty cells are cleared.
        Dim iList As Integer = ListIndex

        Select Case currentDisplayMode
            ' Read-only stock: qtt plus qttCom. For example, qtt 5 and qttCom 3 show 8.
            Case CTLDisplayMode.ctl_StockActif ' 1

                AllowEdit(False)
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(iList, i, j) Is Nothing Then
                            fgDetail(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            fgDetail(i + fixedRows, j + fixedCols) = CType(gridData(iList, i, j), defs.gridElemSeuil).qtt + CType(gridData(iList, i, j), defs.gridElemSeuil).qttCom
                        End If
                    Next
                Next

            ' Editable unless the control is in view mode. The cell shows the alarm selected by
            ' _level, and ProcessCellChange writes edits back to that same alarm.
            Case CTLDisplayMode.ctl_Seuil ' 8

                AllowEdit(modeVisu <> slBase.ModeVisualisation.view)
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(iList, i, j) Is Nothing Then
                            fgDetail(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            Select Case _level
                                Case 1
                                    fgDetail(i + fixedRows, j + fixedCols) = CType(gridData(iList, i, j), defs.gridElemSeuil).alarm1
                                Case 2
                                    fgDetail(i + fixedRows, j + fixedCols) = CType(gridData(iList, i, j), defs.gridElemSeuil).alarm2
                                Case 3
                                    fgDetail(i + fixedRows, j + fixedCols) = CType(gridData(iList, i, j), defs.gridElemSeuil).alarm3
                            End Select
                        End If
                    Next
                Next

            ' Read-only shortfall: qtt plus qttCom minus the selected alarm. For example, qtt 5,
            ' qttCom 0 and alarm2 8 at level 2 show -3.
            Case CTLDisplayMode.ctl_Manque ' 9

                AllowEdit(False)
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(iList, i, j) Is Nothing Then
                            fgDetail(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            Select Case _level
                                Case 1
                                    fgDetail(i + fixedRows, j + fixedCols) = CType(gridData(iList, i, j), defs.gridElemSeuil).qtt + CType(gridData(iList, i, j), defs.gridElemSeuil).qttCom - CType(gridData(iList, i, j), defs.gridElemSeuil).alarm1
                                Case 2
                                    fgDetail(i + fixedRows, j + fixedCols) = CType(gridData(iList, i, j), defs.gridElemSeuil).qtt + CType(gridData(iList, i, j), defs.gridElemSeuil).qttCom - CType(gridData(iList, i, j), defs.gridElemSeuil).alarm2
                                Case 3
                                    fgDetail(i + fixedRows, j + fixedCols) = CType(gridData(iList, i, j), defs.gridElemSeuil).qtt + CType(gridData(iList, i, j), defs.gridElemSeuil).qttCom - CType(gridData(iList, i, j), defs.gridElemSeuil).alarm3
                            End Select
                        End If
                    Next
                Next

            Case Else
                ' The cursor is restored before throwing, because the reset at the end of the
                ' method would be skipped.
                Me.Cursor = Cursors.Arrow
                Dim ex As New slTools.cTools.SyvozaException("valeur invalide")
                ex.AddParam("currentDisplay", currentDisplayMode)
                Throw ex
        End Select

        ' allowTotalDisplay is set to True by ChangeDisplayMode. Otherwise the grid is only
        ' resized.
        If allowTotalDisplay Then
            RecalculateTotal()
        Else
            ResizeGrid()
        End If

        Me.Cursor = Cursors.Arrow

    End Sub

    Protected Overrides Sub SetColFormat()

        Dim i As Integer
        ' The range is the header row just above the data, starting one column left of the first
        ' data column and running to the last column. It gets the total header style.
        Dim r As C1.Win.C1FlexGrid.CellRange = fgDetail.GetCellRange(fixedRows - 1, fixedCols - 1, fixedRows - 1, fgDetail.Cols.Count - 1)

        For i = fixedCols - 1 To fgDetail.Cols.Count - 1
            fgDetail.Cols(i).DataType = GetType(Integer)
            fgDetail.Cols(i).Format = ""
            ' Integer columns with a seven-digit edit mask and no display format.
            fgDetail.Cols(i).EditMask = "#######"
        Next

        r.Style = styleTotalH

    End Sub

    ''' <summary>
    ''' Passing refresh False lets a caller set the mode and enable totals without drawing, for
    ''' example before the grid has been filled.
    ''' </summary>
    Public Overridable Sub ChangeDisplayMode(ByVal mode As CTLDisplayMode, Optional ByVal refresh As Boolean = True)
        currentDisplayMode = mode
        allowTotalDisplay = True
        If refresh Then
            RefreshGrid()
        End If
    End Sub

    Protected Overrides Sub CheckNewLigneTypeAvailability(ByVal row As Integer)

        ' A new line type can be created only from a single selected cell on a row that is not a
        ' subtotal, in threshold mode.
        NouvelleToolStripMenuItem.Enabled = fgDetail.Selection.IsSingleCell AndAlso Not isSubTotal(row) AndAlso currentDisplayMode = CTLDisplayMode.ctl_Seuil

    End Sub

    Public Sub UpdateDataView()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim gridElemSeuil As defs.gridElemSeuil
        Dim krow As Integer
        ' One key array is reused for every lookup. Only the idArt and idMag slots change, while
        ' idMod stays fixed.
        Dim keyVal As Object() = {idMod, Nothing, Nothing}

        ' Every list and every non-empty cell is written, not just the displayed list. Only the
        ' three alarms go back to the view, and quantities are not written.
        For i = 0 To Me.ListSize - 1
            For j = 0 To gridData.GetUpperBound(1)
                For k = 0 To gridData.GetUpperBound(2)
                    If Not gridData(i, j, k) Is Nothing Then
                        gridElemSeuil = CType(gridData(i, j, k), defs.gridElemSeuil)
                        keyVal(1) = gridElemSeuil.idArt
                        keyVal(2) = gridElemSeuil.idMag
                        krow = dvSeuil.Find(keyVal)
                        ' A missing row stops the loop with an exception. Rows already written and
                        ' ended before it stay changed.
                        If krow < 0 Then
                            Dim ex As New slTools.cTools.SyvozaException("impossible de trouver l'article ")
                            ex.AddParam("idArt", gridElemSeuil.idArt)
                            ex.AddParam("idMag", gridElemSeuil.idMag)
                            Throw ex
                        End If
                        dvSeuil(krow)("alarm1") = gridElemSeuil.alarm1
                        dvSeuil(krow)("alarm2") = gridElemSeuil.alarm2
                        dvSeuil(krow)("alarm3") = gridElemSeuil.alarm3
                        ' Each row's edit is ended right after its three alarms are set.
                        dvSeuil(krow).EndEdit()
                    End If
                Next
            Next
        Next
    End Sub

    Protected Overrides Sub ProcessCellChange(ByVal row As Integer, ByVal col As Integer)

        ' Grid row and column minus 2 give the gridData cell, the same offset that SelectCell and
        ' CellSelectionInfo use. For example, row 5, column 3 updates gridData(ListIndex, 3, 1).
        Select Case _level
            Case 1
                CType(gridData(ListIndex, row - 2, col - 2), defs.gridElemSeuil).alarm1 = fgDetail(row, col)
            Case 2
                CType(gridData(ListIndex, row - 2, col - 2), defs.gridElemSeuil).alarm2 = fgDetail(row, col)
            Case 3
                CType(gridData(ListIndex, row - 2, col - 2), defs.gridElemSeuil).alarm3 = fgDetail(row, col)
        End Select

    End Sub

    Protected Overrides Sub ProcessCellHiddenChange(ByVal row As Integer, ByVal col As Integer, ByVal what As Integer, ByVal newval As Object)

    End Sub

    Protected Overrides Function CellSelectionInfo(ByVal row As Integer, ByVal col As Integer) As C1.Data.C1DataRow

        ' Returns Nothing both for an empty cell and for a cell whose key is not in dvSeuil.
        If gridData(ListIndex, row - 2, col - 2) Is Nothing Then
            Return (Nothing)
        Else
            Dim gridElemSeuil As defs.gridElemSeuil = CType(gridData(ListIndex, row - 2, col - 2), defs.gridElemSeuil)
            Dim irow As Integer
            Dim keyVal As Object() = {idMod, gridElemSeuil.idArt, gridElemSeuil.idMag}
            irow = dvSeuil.Find(keyVal)
            If irow < 0 Then
                Return (Nothing)
            Else
                Return (dvSeuil(irow))
            End If

        End If

    End Function

    Protected Overrides Function PrepareGrids() As Boolean
        ' In article mode, the base preparation runs with a temporary row of article ids inserted
        ' at row 1, and that row is removed afterwards.
        If Me.nbElemCTL(CTLDataType.ct_CTL_Coul) = 0 Then
            SetupArticleRow(False)
            PrepareGrids = MyBase.PrepareGrids()
            SetupArticleRow(True)
        Else
            PrepareGrids = MyBase.PrepareGrids()
        End If
    End Function

    ''' <summary>
    ''' With undo True, this only removes row 1, so it must follow a call that inserted that row.
    ''' Otherwise it inserts a header-styled row at 1, labels column 0, and from column 2 onward
    ''' shows the idArt of gridData(0, 1, column - 2), or blank where that cell is empty.
    ''' </summary>
    Private Sub SetupArticleRow(Optional ByVal undo As Boolean = False)

        Dim i As Integer
        Dim row As C1.Win.C1FlexGrid.Row
        Dim gridElemSeuil As defs.gridElemSeuil

        If undo Then
            fgDetail.Rows.Remove(1)
            Exit Sub
        End If

        row = fgDetail.Rows.Insert(1)
        row.Style = styleTotalH
        row(0) = "Code B."
        For i = 2 To fgDetail.Cols.Count - 1
            If gridData(0, 1, i - 2) Is Nothing Then
                row(i) = ""
            Else
                gridElemSeuil = CType(gridData(0, 1, i - 2), defs.gridElemSeuil)
                row(i) = gridElemSeuil.idArt
            End If
        Next

    End Sub

    Public Overrides Sub PrintModeleHeader(ByVal idMod As Integer, ByVal couleur As String, ByVal longueur As String)

        ' In article mode, the colour always comes from the first dvSeuil row, which must exist.
        ' The length is taken from that row only when idLong is non-zero, otherwise the passed
        ' length is kept.
        If Me.nbElemCTL(CTLDataType.ct_CTL_Coul) = 0 Then
            couleur = dvSeuil(0)("couleur")
            If CInt(dvSeuil(0)("idLong")) <> 0 Then
                longueur = dvSeuil(0)("longueur")
            End If

        End If
        MyBase.PrintModeleHeader(idMod, couleur, longueur)
    End Sub

End Class
