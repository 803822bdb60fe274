' Shows one model's stock in a grid whose axes are picked from colour, length, size, shop and
' article, and switches the shown value between quantity and several prices. SetData stores the
' stock view and builds the shop list. RefreshControlModel or RefreshControlArticle then choose
' the layout, load each view row into the three-dimensional gridData array through FillGridData,
' and paint it with RefreshGrid. Cell edits change the gridElemStock objects in place, and
' UpdateDataView later writes prices and location back to the view. It finds each row by model,
' article and shop, and the cell handlers subtract two from grid row and column to reach gridData
' indexes.
Imports System.ComponentModel

Imports C1.Win.C1FlexGrid

Imports Syvoza.slBase.defs

Imports Syvoza.slCommun.defs

Imports Syvoza.slTools.cTools
Imports Syvoza.slBase

Imports Syvoza.slStVt

Public Class ucCTLStock

    ''' <summary>
    ''' Raised on double-click with the article id of the current cell, and only when that cell
    ''' holds a stock element.
    ''' </summary>
    Public Event ZoomArticle As EventHandler(Of ZoomArticleEventArgs)

    ''' <summary>
    ''' Stock view kept by SetData: FillGridData reads it, UpdateDataView writes to it, and
    ''' CellSelectionInfo reads from it; rows are located with Find on a key of model id, article id
    ''' and shop id, in that order.
    ''' </summary>
    Private dvSto As C1.Data.C1DataView

    Private _CanChangeGrouping As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads the element under the current cell in the current list page, so grid cell (3, 5) maps
    ''' to gridData(ListIndex, 1, 3); returns 0 when that cell has no stock element.
    ''' </summary>
    Public ReadOnly Property SelectedCode() As Long
        Get
            Dim curStk As gridElemStock

            curStk = DirectCast(gridData(ListIndex, fgDetail.Row - 2, fgDetail.Col - 2), gridElemStock)

            If curStk Is Nothing Then
                Return 0
            Else
                Return curStk.idArt
            End If

        End Get
    End Property

    ''' <summary>
    ''' Set to True by RefreshControlModel whenever more than one shop is listed, the case where
    ''' colour and shop can swap places in the layout.
    ''' </summary>
    Friend Property CanChangeGrouping() As Boolean
        Get
            Return _CanChangeGrouping
        End Get
        Set(ByVal value As Boolean)
            _CanChangeGrouping = value
        End Set
    End Property

#Region "mise en place"

    ''' <summary>
    ''' Editing is enabled here only in Modification mode, but RefreshGrid re-applies it on every
    ''' repaint as any mode other than Consultation.
    ''' </summary>
    Public Sub SetMode(ByVal modeVisu As ModeVisualisation)

        Me.modeVisu = modeVisu

        AllowEdit(modeVisu = ModeVisualisation.Modification)

    End Sub

    ''' <summary>
    ''' Must run before RefreshControlModel, RefreshControlArticle or SelectStockCell, which read
    ''' dvSto and the shop count set here; useFilteredMag chooses between the selected shops and
    ''' every shop of the selector.
    ''' </summary>
    Public Sub SetData(ByRef dv As C1.Data.C1DataView, ByVal idMod As Integer, Optional ByVal useFilteredMag As Boolean = True)

        Dim dvMagTmp As C1.Data.C1DataView

        MyBase.SetData()

        dvSto = dv

        Me.idMod = idMod

        If useFilteredMag Then
            dvMagTmp = gMagSelector.SelectedElemList()
        Else
            dvMagTmp = gMagSelector.ElemList()
        End If

        ' A fresh list on each call, so shop positions used by SelectStockCell reflect only the
        ' shops loaded by this call.
        slMag = New cInfoListDestBon()

        ' The layout choices below and in SelectStockCell only test whether this count is above
        ' one.
        nbElemCTL(CTLDataType.Magasin) = FillCTLList(dvMagTmp, slMag, "id", "raison_sociale")

    End Sub

    ''' <summary>
    ''' Picks one of five orderings of the four axis types from the length and shop counts. For
    ''' example, one length, three shops and groupByMag False give Article, Couleur, Tail, Magasin.
    ''' isCTL is returned True only when several lengths exist.
    ''' </summary>
    Public Sub RefreshControlModel(ByRef isCTL As Boolean, Optional ByVal groupByMag As Boolean = False)

        DefineStyles()

        PrepareTailLong()

        ' The colour count is refreshed on every call because PrepareGrids and PrintModeleHeader
        ' branch on whether it is zero.
        nbElemCTL(CTLDataType.Couleur) = FillAndSortCTLList(dvSto, slCoul, "idCoul", "couleur")

        If nbElemCTL(CTLDataType.Longueur) <= 1 Then
            ' Seule la taille varie d'un modèle à l'autre: on n'affiche que cela

            If nbElemCTL(CTLDataType.Magasin) <= 1 Then
                RefreshControlLayout(CTLDataType.Article, CTLDataType.Couleur, CTLDataType.Tail, CTLDataType.Article)
            Else
                CanChangeGrouping = True
                If groupByMag Then
                    RefreshControlLayout(CTLDataType.Article, CTLDataType.Magasin, CTLDataType.Tail, CTLDataType.Couleur)
                Else
                    RefreshControlLayout(CTLDataType.Article, CTLDataType.Couleur, CTLDataType.Tail, CTLDataType.Magasin)
                End If
            End If

            isCTL = False

        Else

            If nbElemCTL(CTLDataType.Magasin) <= 1 Then
                RefreshControlLayout(CTLDataType.Couleur, CTLDataType.Longueur, CTLDataType.Tail, CTLDataType.Article)
            Else
                CanChangeGrouping = True
                If groupByMag Then
                    RefreshControlLayout(CTLDataType.Couleur, CTLDataType.Longueur, CTLDataType.Tail, CTLDataType.Magasin)
                Else
                    RefreshControlLayout(CTLDataType.Couleur, CTLDataType.Magasin, CTLDataType.Tail, CTLDataType.Longueur)
                End If
            End If

            isCTL = True
        End If

        ' Data is loaded only after the layout is set, then painted.
        FillGridData()

        RefreshGrid()

    End Sub

    ''' <summary>
    ''' Article-oriented variant: zeroing the colour count makes PrepareGrids add the article-code
    ''' row, and makes PrintModeleHeader take colour and length from the first view row.
    ''' </summary>
    Public Sub RefreshControlArticle()

        DefineStyles()

        PrepareTailLong()

        ' Must be set before RefreshControlLayout, since the layout call is what leads to
        ' PrepareGrids.
        nbElemCTL(CTLDataType.Couleur) = 0 ' permet de faire une PrepareGrid sans l'insertion de ligne coul

        If nbElemCTL(CTLDataType.Longueur) <= 1 Then
            ' Seule la taille varie d'un modèle à l'autre: on n'affiche que cela

            RefreshControlLayout(CTLDataType.Article, CTLDataType.Magasin, CTLDataType.Tail, CTLDataType.Article)

        Else

            If nbElemCTL(CTLDataType.Magasin) <= 1 Then
                RefreshControlLayout(CTLDataType.Article, CTLDataType.Longueur, CTLDataType.Tail, CTLDataType.Article)
            Else
                RefreshControlLayout(CTLDataType.Article, CTLDataType.Longueur, CTLDataType.Tail, CTLDataType.Magasin)
            End If
        End If

        FillGridData()

        RefreshGrid()

    End Sub

    ''' <summary>
    ''' Turns ids into grid coordinates by adding two to their list positions; e.g. a size at
    ''' position 3 lands in column 5. With one length, a central post selects row 2 and any other
    ''' post selects its own shop's row.
    ''' </summary>
    Public Sub SelectStockCell(ByVal idTail As Integer, ByVal idLong As Integer)

        If nbElemCTL(CTLDataType.Longueur) <= 1 Then

            If MyPoste.IsCentral Then
                SelectCell(2, slTail.GetPosFromId(idTail) + 2)
            Else
                SelectCell(slMag.GetPosFromId(MyPoste.IdMag) + 2, slTail.GetPosFromId(idTail) + 2)
            End If

        Else

            If nbElemCTL(CTLDataType.Magasin) <= 1 Then

                SelectCell(slLong.GetPosFromId(idLong) + 2, _
                           slTail.GetPosFromId(idTail) + 2)

            Else

                ' With several lengths and several shops, the first data row is selected rather
                ' than a length row.
                SelectCell(2, slTail.GetPosFromId(idTail) + 2)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Article creation does nothing in this control.
    ''' </summary>
    Protected Overrides Sub CreateArticles(ByVal row As Integer, ByVal col As Integer)

    End Sub

#End Region

#Region "Création de la structure de données"

    ''' <summary>
    ''' Each view row is placed at the three indexes returned by GetTableIndexesFromId, and rows for
    ''' which it returns False are skipped. gridData is not cleared here, so a cell with no matching
    ''' row keeps what it held before.
    ''' </summary>
    Private Sub FillGridData()

        Dim i As Integer
        Dim idxTailGrid, idxLongGrid, idxCoulGrid As Integer
        Dim emplace As String
        Dim row As C1.Data.C1DataRow

        emplace = ""

        With dvSto
            For i = 0 To .Count - 1
                row = .Item(i)

                If GetTableIndexesFromId(row, idxTailGrid, idxLongGrid, idxCoulGrid) Then

                    ' Location is packed as "allee|rangee|hauteur"; UpdateDataView splits it back
                    ' on the same separator.
                    emplace = String.Format("{0}|{1}|{2}", .Item(i)("plcAllee"), .Item(i)("plcRangee"), .Item(i)("plcHauteur"))

                    ' CLng, CInt, CDec and CDbl throw on a DBNull field, so each of these columns
                    ' must hold a value in every placed row.
                    gridData(idxTailGrid, idxLongGrid, idxCoulGrid) = _
                        New gridElemStock(CLng(.Item(i)("idArt")), _
                                          CInt(.Item(i)("idMag")), _
                                          CDec(.Item(i)("qtt")), _
                                          CDbl(.Item(i)("PAM")), _
                                          CDbl(.Item(i)("dernierPA")), _
                                          CDbl(.Item(i)("PV")), _
                                          CDbl(.Item(i)("PVSolde")), _
                                          emplace)
                End If

            Next
        End With
    End Sub

#End Region

#Region "Modification des données par la Grid"

    ''' <summary>
    ''' row and col are ignored; SelectedCode works from the current cell, and its 0 result means an
    ''' empty cell, so no event is raised.
    ''' </summary>
    Protected Overrides Sub HandleDoubleClick(ByVal row As Integer, ByVal col As Integer)

        Dim idart As Long

        idart = SelectedCode

        If idart = 0 Then Exit Sub

        RaiseEvent ZoomArticle(Me, New ZoomArticleEventArgs(idart))

    End Sub

#End Region

#Region "Mise à jour de la grille"

    ''' <summary>
    ''' Copies one field per display mode from the current list page into the grid, clearing cells
    ''' without an element. Undefined exits before the cursor changes. Any other unknown mode
    ''' restores the cursor and throws with the mode number attached.
    ''' </summary>
    Protected Overrides Sub RefreshGrid()

        Dim idxCur, i, j As Integer

        If currentDisplayMode = CTLDisplayMode.Undefined Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        idxCur = ListIndex
        ' Formats are applied before values are written, so quantities and prices get their column
        ' type and format.
        SetColFormat()

        AllowEdit(modeVisu <> ModeVisualisation.Consultation)

        Select Case currentDisplayMode

            Case CTLDisplayMode.Quantity
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(idxCur, i, j) Is Nothing Then
                            fgDetail.Item(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            With DirectCast(gridData(idxCur, i, j), gridElemStock)
                                fgDetail.Item(i + fixedRows, j + fixedCols) = .qtt
                                ' Zero and non-zero quantities get different styles; the price
                                ' modes always use the non-zero style.
                                If .qtt = 0 Then
                                    fgDetail.SetCellStyle(i + fixedRows, j + fixedCols, styleCellZero)
                                Else
                                    fgDetail.SetCellStyle(i + fixedRows, j + fixedCols, styleCellNonZero)
                                End If
                            End With
                        End If
                    Next
                Next

            Case CTLDisplayMode.purchasePrice
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(idxCur, i, j) Is Nothing Then
                            fgDetail.Item(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            With DirectCast(gridData(idxCur, i, j), gridElemStock)
                                fgDetail.Item(i + fixedRows, j + fixedCols) = .pa
                                fgDetail.SetCellStyle(i + fixedRows, j + fixedCols, styleCellNonZero)
                            End With
                        End If
                    Next
                Next

            Case CTLDisplayMode.averagePurchasePrice
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(idxCur, i, j) Is Nothing Then
                            fgDetail.Item(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            With DirectCast(gridData(idxCur, i, j), gridElemStock)
                                fgDetail.Item(i + fixedRows, j + fixedCols) = .pam
                                fgDetail.SetCellStyle(i + fixedRows, j + fixedCols, styleCellNonZero)
                            End With
                        End If
                    Next
                Next

            Case CTLDisplayMode.sellPrice
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(idxCur, i, j) Is Nothing Then
                            fgDetail.Item(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            With DirectCast(gridData(idxCur, i, j), gridElemStock)
                                fgDetail.Item(i + fixedRows, j + fixedCols) = .pv
                                fgDetail.SetCellStyle(i + fixedRows, j + fixedCols, styleCellNonZero)
                            End With
                        End If
                    Next
                Next

            Case CTLDisplayMode.SoldePriceAlea
                For i = 0 To gridData.GetUpperBound(1)
                    For j = 0 To gridData.GetUpperBound(2)
                        If gridData(idxCur, i, j) Is Nothing Then
                            fgDetail.Item(i + fixedRows, j + fixedCols) = Nothing
                        Else
                            With DirectCast(gridData(idxCur, i, j), gridElemStock)
                                fgDetail.Item(i + fixedRows, j + fixedCols) = .pvs
                                fgDetail.SetCellStyle(i + fixedRows, j + fixedCols, styleCellNonZero)
                            End With
                        End If
                    Next
                Next

            Case Else

                ' Restored here because the throw below skips the reset at the end of the method.
                Me.Cursor = Cursors.Default

                Dim errInvalid As New SyvozaException(My.Resources.ErrorValeurInvalide)
                errInvalid.AddParam("currentDisplay", CInt(currentDisplayMode))

                Throw errInvalid

        End Select

        ' Totals are recomputed only when ChangeDisplayMode enabled them, which is Quantity mode;
        ' otherwise the grid is only resized.
        If allowTotalDisplay Then
            RecalculateTotal()
        Else
            ResizeGrid()
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Formats every column from fixedCols - 1 to the last, and styles the header row at fixedRows
    ''' - 1. Quantity takes type and format from the global options, while every price mode uses
    ''' Double with currency format and an empty edit mask.
    ''' </summary>
    Protected Overrides Sub SetColFormat()

        Dim i As Integer
        Dim curRange As CellRange

        curRange = fgDetail.GetCellRange(fixedRows - 1, fixedCols - 1, fixedRows - 1, fgDetail.Cols.Count - 1)

        Select Case currentDisplayMode

            ' Undefined leaves the existing formats untouched.
            Case CTLDisplayMode.Undefined

            Case CTLDisplayMode.Quantity
                For i = fixedCols - 1 To fgDetail.Cols.Count - 1
                    fgDetail.Cols.Item(i).DataType = gGlobalOptions.QttType
                    fgDetail.Cols.Item(i).Format = gGlobalOptions.QttStringFormat
                Next
                curRange.Style = styleTotalH


            Case Else
                For i = fixedCols - 1 To fgDetail.Cols.Count - 1
                    fgDetail.Cols.Item(i).DataType = GetType(Double)
                    fgDetail.Cols.Item(i).Format = "c"
                    fgDetail.Cols.Item(i).EditMask = ""
                Next
                curRange.Style = styleTotalHMoney

        End Select

    End Sub

#End Region

    Public Overridable Sub ChangeDisplayMode(ByVal mode As CTLDisplayMode)
        ChangeDisplayMode(mode, True)
    End Sub

    ''' <summary>
    ''' Totals are kept only for Quantity; every other mode empties them. refresh False lets the
    ''' caller change the mode without an immediate repaint.
    ''' </summary>
    Public Overridable Sub ChangeDisplayMode(ByVal mode As CTLDisplayMode, ByVal refresh As Boolean)

        currentDisplayMode = mode

        Select Case currentDisplayMode

            Case CTLDisplayMode.Quantity
                allowTotalDisplay = True

            Case Else
                allowTotalDisplay = False
                EmptyTotal()

        End Select

        If refresh Then RefreshGrid()

    End Sub

#Region "Mise à jour des données"

    ''' <summary>
    ''' Walks every list page and every non-empty cell, finds the matching view row and writes the
    ''' four prices and the location, then commits it with EndEdit. Quantity is not written back
    ''' here. A missing row throws at once, and rows already written stay changed.
    ''' </summary>
    Public Sub UpdateDataView()

        Dim i, j, k, curLine As Integer
        Dim oldrow As gridElemStock
        Dim keysrc() As Object

        ' The model id stays fixed; the article and shop slots are refilled for each element.
        keysrc = New Object() {idMod, Nothing, Nothing}

        For i = 0 To ListSize - 1
            For j = 0 To gridData.GetUpperBound(1)
                For k = 0 To gridData.GetUpperBound(2)
                    If gridData(i, j, k) IsNot Nothing Then
                        oldrow = DirectCast(gridData(i, j, k), gridElemStock)

                        keysrc(1) = oldrow.idArt
                        keysrc(2) = oldrow.idMag
                        curLine = dvSto.Find(keysrc)

                        If curLine < 0 Then
                            Dim errNotFound As New SyvozaException(My.Resources.ErrorImpossibleDeTrouverLArticle)
                            errNotFound.AddParam("idArt", oldrow.idArt)
                            errNotFound.AddParam("idMag", oldrow.idMag)

                            Throw errNotFound
                        End If

                        dvSto.Item(curLine)("dernierPA") = oldrow.pa
                        dvSto.Item(curLine)("PV") = oldrow.pv
                        dvSto.Item(curLine)("PAM") = oldrow.pam
                        dvSto.Item(curLine)("PVSolde") = oldrow.pvs

                        ' An empty location clears all three location fields.
                        If String.IsNullOrEmpty(oldrow.emplacement) Then
                            dvSto.Item(curLine)("plcAllee") = ""
                            dvSto.Item(curLine)("plcRangee") = ""
                            dvSto.Item(curLine)("plcHauteur") = ""
                        Else
                            ' A location with fewer than three parts raises an index error that is
                            ' swallowed. For "A|3", allee and rangee are written and hauteur keeps
                            ' its old value.
                            Try
                                Dim elem() As String = oldrow.emplacement.Split("|"c)

                                dvSto.Item(curLine)("plcAllee") = elem(0)
                                dvSto.Item(curLine)("plcRangee") = elem(1)
                                dvSto.Item(curLine)("plcHauteur") = elem(2)

                            Catch ex As Exception
                            End Try
                        End If

                        dvSto.Item(curLine).EndEdit()
                    End If
                Next
            Next
        Next

    End Sub

#End Region

#Region "Modif in flexgrid"

    ''' <summary>
    ''' The edited cell value becomes the element's quantity; CDec throws if the cell value cannot
    ''' convert to Decimal.
    ''' </summary>
    Protected Overrides Sub ProcessCellChange(ByVal row As Integer, ByVal col As Integer)

        Dim oldstock As gridElemStock

        oldstock = CType(gridData(ListIndex, row - 2, col - 2), gridElemStock)

        oldstock.qtt = CDec(fgDetail.Item(row, col))

    End Sub

    Protected Overrides Sub ProcessCellHiddenChange(ByVal row As Integer, ByVal col As Integer, ByVal what As Integer, ByVal newval As Object)

        ' what is cast to ElemStockPart to choose which part of the element ChangeValue sets.
        DirectCast(gridData(ListIndex, row - 2, col - 2), gridElemStock).ChangeValue(CType(what, ElemStockPart), newval)

    End Sub

    ''' <summary>
    ''' Returns the view row behind a grid cell, or Nothing when the cell is empty or Find returns a
    ''' negative index.
    ''' </summary>
    Protected Overrides Function CellSelectionInfo(ByVal row As Integer, ByVal col As Integer) As C1.Data.C1DataRow

        Dim curidx As Integer
        Dim curstock As gridElemStock
        Dim keysrc() As Object

        If gridData(ListIndex, row - 2, col - 2) Is Nothing Then Return Nothing

        curstock = DirectCast(gridData(ListIndex, row - 2, col - 2), gridElemStock)

        keysrc = New Object() {idMod, curstock.idArt, curstock.idMag}
        curidx = dvSto.Find(keysrc)

        If curidx < 0 Then Return Nothing

        Return dvSto.Item(curidx)

    End Function

    Protected Overrides Function PrepareGrids() As Boolean
        Dim bRet As Boolean

        ' With a zero colour count, the article-code row is inserted at row 1 for the duration of
        ' the base call and removed again after it.
        If nbElemCTL(CTLDataType.Couleur) = 0 Then
            SetupArticleRow(False)
            bRet = MyBase.PrepareGrids()
            SetupArticleRow(True)
        Else
            bRet = MyBase.PrepareGrids()
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Inserting labels row 1 and fills each data column i with the idArt of gridData(0, 0, i - 2),
    ''' taken from the first list page and first data row, or an empty string. Undoing removes row 1
    ''' and resizes.
    ''' </summary>
    Private Sub SetupArticleRow(Optional ByVal undo As Boolean = False)
        Dim cRow As C1.Win.C1FlexGrid.Row
        Dim i As Integer

        If undo Then
            fgDetail.Rows.Remove(1)
            ResizeGrid()
        Else
            cRow = fgDetail.Rows.Insert(1)
            cRow.Style = styleTotalH
            cRow.Item(0) = My.Resources.TxtCodeB

            For i = 2 To fgDetail.Cols.Count - 1
                If gridData(0, 0, i - 2) Is Nothing Then
                    cRow.Item(i) = ""
                Else
                    With DirectCast(gridData(0, 0, i - 2), gridElemStock)
                        cRow.Item(i) = .idArt
                    End With
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' In article mode, colour comes from the first view row; length is taken from that row only
    ''' when its idLong is non-zero, otherwise the passed length is kept.
    ''' </summary>
    Public Overrides Sub PrintModeleHeader(ByVal idMod As Integer, ByVal couleur As String, ByVal longueur As String)

        If nbElemCTL(CTLDataType.Couleur) = 0 Then
            couleur = CType(dvSto.Item(0)("couleur"), String)

            If CInt(dvSto.Item(0)("idLong")) <> 0 Then longueur = CType(dvSto.Item(0)("longueur"), String)
        End If

        MyBase.PrintModeleHeader(idMod, couleur, longueur)

    End Sub

#End Region

End Class

''' <summary>
''' Carries the article id for the ZoomArticle event.
''' </summary>
Public Class ZoomArticleEventArgs

    Inherits EventArgs

    Public Property IdArt() As Long
    Public Sub New(ByVal art As Long)
        Me.IdArt = art
    End Sub
End Class
