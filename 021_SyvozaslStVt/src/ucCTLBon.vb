' Grid control for order lines that shows, per cell, the quantity, purchase price or sale price of
' a gridElemBon held in the three-dimensional gridData array. ChangeDisplayMode stores the mode,
' decides whether totals are shown and, when asked, calls RefreshGrid. RefreshGrid formats the
' columns with SetColFormat and copies the chosen field into fgDetail; ProcessCellChange writes an
' edited cell back into the same element. SetModeBon and UpdateDataView throw unless a derived
' class overrides them.
Imports Syvoza.slCommun.defs
Imports Syvoza.slCommun
Imports Syvoza.slTools.cTools
Imports C1.Win.C1FlexGrid
Imports C1.Data

Partial Public Class ucCTLBon
    Inherits ucCTL

    ''' <summary>
    ''' Base version always throws, so every derived control must supply its own.
    ''' </summary>
    Public Overridable Sub SetModeBon(ByVal typeBon As Syvoza.slBase.TypeBon, ByVal modevisu As Syvoza.slBase.ModeVisualisation)
        Throw New SyvozaException("SetMode doit être surchargée")
    End Sub

    Protected Overrides Sub ProcessCellHiddenChange(ByVal row As Integer, ByVal col As Integer, ByVal what As Integer, ByVal newval As Object)

    End Sub

    Protected Overrides Function CellSelectionInfo(ByVal row As Integer, ByVal col As Integer) As C1DataRow

        Return Nothing

    End Function

    Protected Overrides Sub CreateArticles(ByVal row As Integer, ByVal col As Integer)
        ' Création des lignes correspondant à des article manquants

    End Sub

    Public Overridable Sub UpdateDataView()
        Throw New SyvozaException("UpdateDataView doit être surchargée")
    End Sub

    ''' <summary>
    ''' Fills the grid from gridData for the current list and display mode, then either recalculates
    ''' totals or only resizes the grid.
    ''' </summary>
    Protected Overrides Sub RefreshGrid()
        ' With no display mode there is nothing to show, so it returns before the wait cursor is
        ' set.
        If currentDisplayMode = CTLDisplayMode.None Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' ListIndex picks the first dimension of gridData; the other two dimensions are the grid's
        ' rows and columns.
        Dim lst As Integer = ListIndex
        Dim h As Integer
        Dim l As Integer

        SetColFormat()

        ' Editing is turned off in the line-detail view and turned on in every other view.
        AllowEdit(Not (modeVisu = slBase.ModeVisualisation.DetailLigneBon))

        Select Case currentDisplayMode

            Case CTLDisplayMode.Qte
                ' Grid indices are shifted past the fixed rows and columns, e.g. with 1 fixed row
                ' and 1 fixed column, gridData(lst, 2, 3) goes to fgDetail(3, 4); an empty element
                ' clears its cell.
                For h = 0 To gridData.GetUpperBound(1)
                    For l = 0 To gridData.GetUpperBound(2)
                        If gridData(lst, h, l) Is Nothing Then
                            fgDetail(h + Me.fixedRows, l + Me.fixedCols) = Nothing
                        Else
                            fgDetail(h + Me.fixedRows, l + Me.fixedCols) = CType(gridData(lst, h, l), gridElemBon).qtt
                        End If
                    Next
                Next
            Case CTLDisplayMode.PA
                For h = 0 To gridData.GetUpperBound(1)
                    For l = 0 To gridData.GetUpperBound(2)
                        If gridData(lst, h, l) Is Nothing Then
                            fgDetail(h + Me.fixedRows, l + Me.fixedCols) = Nothing
                        Else
                            fgDetail(h + Me.fixedRows, l + Me.fixedCols) = CType(gridData(lst, h, l), gridElemBon).pa
                        End If
                    Next
                Next
            Case CTLDisplayMode.PV
                For h = 0 To gridData.GetUpperBound(1)
                    For l = 0 To gridData.GetUpperBound(2)
                        If gridData(lst, h, l) Is Nothing Then
                            fgDetail(h + Me.fixedRows, l + Me.fixedCols) = Nothing
                        Else
                            fgDetail(h + Me.fixedRows, l + Me.fixedCols) = CType(gridData(lst, h, l), gridElemBon).pv
                        End If
                    Next
                Next
            ' QteRestant, QteRecue and any other mode land here; the cursor is reset first because
            ' the reset at the end is skipped by the throw.
            Case Else
                Me.Cursor = Cursors.Arrow
                Dim ex As New SyvozaException(My.Resources.ValeurInvalide)
                ex.AddParam("currentDisplay", CInt(currentDisplayMode))
                Throw ex

        End Select
        If allowTotalDisplay Then
            RecalculateTotal()
        Else
            ResizeGrid()
        End If

        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Sets column type and format for the current mode, starting at the last fixed column, and
    ''' styles the header row just above the data.
    ''' </summary>
    Protected Overrides Sub SetColFormat()
        Dim r As CellRange = fgDetail.GetCellRange(Me.fixedRows - 1, Me.fixedCols - 1, Me.fixedRows - 1, fgDetail.Cols.Count - 1)
        Dim c As Integer

        Select Case currentDisplayMode
            Case CTLDisplayMode.PA, CTLDisplayMode.PV
                For c = Me.fixedCols - 1 To fgDetail.Cols.Count - 1
                    fgDetail.Cols(c).DataType = GetType(Double)
                    ' "c" is the .NET currency format string.
                    fgDetail.Cols(c).Format = "c"
                    fgDetail.Cols(c).EditMask = ""
                Next

                r.Style = Me.styleTotalHMoney
            Case CTLDisplayMode.Qte, CTLDisplayMode.QteRestant, CTLDisplayMode.QteRecue
                For c = Me.fixedCols - 1 To fgDetail.Cols.Count - 1
                    ' Quantity columns take their type and format from the global options rather
                    ' than a fixed type.
                    fgDetail.Cols(c).DataType = gGlobalOptions.QttType
                    fgDetail.Cols(c).Format = gGlobalOptions.QttStringFormat
                Next
                r.Style = Me.styleTotalH
        End Select

    End Sub

    Public Overridable Sub ChangeDisplayMode(ByVal mode As CTLDisplayMode)
        ChangeDisplayMode(mode, True)
    End Sub

    ''' <summary>
    ''' Qte, PA and PV turn totals on; every other mode turns them off and clears any existing
    ''' total.
    ''' </summary>
    Public Overridable Sub ChangeDisplayMode(ByVal mode As CTLDisplayMode, ByVal refresh As Boolean)
        currentDisplayMode = mode
        Select Case currentDisplayMode
            Case CTLDisplayMode.Qte
                allowTotalDisplay = True
            Case CTLDisplayMode.PA, CTLDisplayMode.PV
                allowTotalDisplay = True
            Case Else
                allowTotalDisplay = False
                EmptyTotal()
        End Select
        If refresh Then
            RefreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Reverses the offset used by RefreshGrid and stores the edited value in the matching field;
    ''' edits made in other modes are not stored.
    ''' </summary>
    Protected Overrides Sub ProcessCellChange(ByVal row As Integer, ByVal col As Integer)

        Dim lst As Integer = ListIndex
        Dim h As Integer = row - Me.fixedRows
        Dim l As Integer = col - Me.fixedCols
        Select Case currentDisplayMode
            Case CTLDisplayMode.Qte
                CType(gridData(lst, h, l), gridElemBon).qtt = CType(fgDetail(row, col), Decimal)
            Case CTLDisplayMode.PA
                CType(gridData(lst, h, l), gridElemBon).pa = CType(fgDetail(row, col), Double)
            Case CTLDisplayMode.PV
                CType(gridData(lst, h, l), gridElemBon).pv = CType(fgDetail(row, col), Double)
            Case Else

        End Select

    End Sub

End Class
