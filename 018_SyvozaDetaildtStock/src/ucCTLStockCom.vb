' A read-only user control that shows one model's stock lines in a grid, laid out by colour,
' size/length and store, using a data view chosen from the voucher type and a date filter. SetData
' stores the model id and filter. SetModeBon uses the filter to pick the table view and fills the
' dataset, and the BeforeFill handler limits the rows it loads. RefreshCtrl chooses a layout from
' the element counts, copies each data row into the three-index gridData array, and then draws the
' grid. RefreshGrid writes either remaining quantities or quantity minus remaining into cells
' offset by two, and CellSelectionInfo maps a cell back to its data row.
Imports System.Windows.Forms

Imports C1.Data
Imports C1.Win.C1FlexGrid

Imports Syvoza.slBase
Imports Syvoza.slBons
Imports Syvoza.slCommun.defs
Imports Syvoza.slStVt
Imports Syvoza.slTools.cTools

Public Class ucCTLStockCom
    Inherits ucCTLBon

    ''' <summary>
    ''' Set only by SetData and read only by SetModeBon, where it picks one of three table view
    ''' names for each voucher type.
    ''' </summary>
    Private comDateRangeType As DateComFilterType

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetData(ByVal idMod As Integer, ByVal filter As DateComFilterType)
        ' The model id and filter are stored before the base SetData runs, so any code the base
        ' triggers already sees them.
        Me.idMod = idMod
        comDateRangeType = filter
        MyBase.SetData()
    End Sub

    Public Overrides Sub SetModeBon(ByVal typeBon As TypeBon, ByVal modevisu As ModeVisualisation)
        Dim selParams(0) As String

        Me.typeDeBon = typeBon
        Me.modeVisu = modevisu
        MyBase.AllowEdit(False)
        Me.dvDetailLigneBon.Sort = "idArt"
        ' If the filter matches none of the three cases, TableViewName keeps its earlier value.
        Select Case Me.typeDeBon
            Case TypeBon.bonTransfertStock
                Select Case comDateRangeType
                    Case DateComFilterType.com
                        Me.dvDetailLigneBon.TableViewName = "ZoomLigneStockCom"
                    Case DateComFilterType.livr
                        Me.dvDetailLigneBon.TableViewName = "ZoomLigneStockComLiv"
                    Case DateComFilterType.regl
                        Me.dvDetailLigneBon.TableViewName = "ZoomLigneStockComRegl"
                End Select

            Case TypeBon.bonRetourVenteModifCTL, TypeBon.devis
                Select Case comDateRangeType
                    Case DateComFilterType.com
                        Me.dvDetailLigneBon.TableViewName = "ZoomLigneStockComGC"
                    Case DateComFilterType.livr
                        Me.dvDetailLigneBon.TableViewName = "ZoomLigneStockComLivGC"
                    Case DateComFilterType.regl
                        Me.dvDetailLigneBon.TableViewName = "ZoomLigneStockComReglGC"
                End Select

            Case Else
                ' Any voucher type other than transfer, customer return or quote is rejected, with
                ' both its name and numeric value in the message.
                Throw New SyvozaException(String.Format("Type de bon {0} ({1}) non traité", Me.typeDeBon, CInt(Me.typeDeBon)))

        End Select
        ' The view name is the fill's only parameter, and Clear drops rows loaded for a view
        ' selected earlier.
        selParams(0) = Me.dvDetailLigneBon.TableViewName
        Me.DSDetailLigneBon.Clear()
        Me.DSDetailLigneBon.Fill(selParams)
    End Sub

    ''' <summary>
    ''' isCTL comes back True only when more than one size/length element was counted.
    ''' </summary>
    Public Sub RefreshCtrl(ByRef isCTL As Boolean)
        RefreshControl(Me.dvDetailLigneBon, isCTL)
    End Sub

    Private Overloads Sub RefreshControl(ByVal dv As C1DataView, ByRef isCTL As Boolean)

        DefineStyles()
        PrepareTailLong()

        nbElemCTL(CTLDataType.Coul) = FillCTLList(dv, slCoul, "idCoul", "couleur")
        ' slMag is rebuilt on every refresh so stores from an earlier selection do not pile up;
        ' the store list comes from a different selector for transfers than for the other types.
        slMag = New cInfoListDestBon
        If Me.typeDeBon = TypeBon.bonTransfertStock Then
            nbElemCTL(CTLDataType.Mag) = FillCTLList(gMagSelector.SelectedElemList, Me.slMag, "id", "raison_sociale")
        Else
            nbElemCTL(CTLDataType.Mag) = FillCTLList(gCliMagSelector.SelectedElemList, Me.slMag, "id", "raison_sociale")
        End If

        ' The size/length dimension is used only when there is more than one element, and the
        ' store dimension only when more than one store is selected; for example, one size with
        ' three stores gives the layout Aucune, Coul, col, Mag.
        If nbElemCTL(CTLDataType.TailleLong) <= 1 Then
            ' on affiche jamais la taille ou la longueur
            If nbElemCTL(CTLDataType.Mag) <= 1 Then
                RefreshControlLayout(CTLDataType.Aucune, CTLDataType.Coul, CTLDataType.col, CTLDataType.Aucune)
            Else
                RefreshControlLayout(CTLDataType.Aucune, CTLDataType.Coul, CTLDataType.col, CTLDataType.Mag)
            End If
            isCTL = False
        Else
            If nbElemCTL(CTLDataType.Mag) <= 1 Then
                RefreshControlLayout(CTLDataType.Coul, CTLDataType.TailleLong, CTLDataType.col, CTLDataType.Aucune)
            Else
                RefreshControlLayout(CTLDataType.Coul, CTLDataType.TailleLong, CTLDataType.col, CTLDataType.Mag)
            End If
            isCTL = True
        End If
        FillGridData(dv)
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Rows for which GetTableIndexesFromId returns False are skipped, and a later row that maps to
    ''' the same three indexes replaces the earlier one.
    ''' </summary>
    Public Sub FillGridData(ByVal dvBon As C1DataView)

        Dim indRow As Integer
        Dim ind1, ind2, ind3 As Integer

        For indRow = 0 To dvBon.Count - 1
            If Me.GetTableIndexesFromId(dvBon.Item(indRow), ind1, ind2, ind3) Then
                Me.gridData(ind1, ind2, ind3) = New gridElemStockCom(dvBon.Item(indRow))
            End If
        Next
    End Sub

    Protected Overrides Sub RefreshGrid()
        ' The voucher type is tested as bit flags against the three handled types, and only the
        ' two quantity modes are drawn here; every other combination is left to the base class.
        If (Me.typeDeBon And (TypeBon.bonRetourVenteModifCTL Or TypeBon.bonTransfertStock Or TypeBon.devis)) <> 0 _
                  And (Me.currentDisplayMode = CTLDisplayMode.qttCom Or Me.currentDisplayMode = CTLDisplayMode.qttRest) Then
            If Me.currentDisplayMode <> CTLDisplayMode.aucune Then
                ' ListIndex selects which slice of the first gridData dimension is shown.
                Dim listIndex As Integer = Me.ListIndex
                SetColFormat()
                Dim i, j As Integer
                Select Case Me.currentDisplayMode
                    Case CTLDisplayMode.qttRest
                        For i = 0 To Me.gridData.GetUpperBound(1)
                            For j = 0 To Me.gridData.GetUpperBound(2)
                                If Me.gridData(listIndex, i, j) Is Nothing Then
                                    ' gridData(list, i, j) is drawn at grid cell (i + 2, j + 2),
                                    ' so the first two rows and columns are left free; an empty
                                    ' slot clears its cell.
                                    Me.fgDetail.Item(i + 2, j + 2) = Nothing
                                Else
                                    Me.fgDetail.Item(i + 2, j + 2) = CType(Me.gridData(listIndex, i, j), gridElemStockCom).qttRest
                                End If
                            Next
                        Next
                    Case CTLDisplayMode.qttCom
                        For i = 0 To Me.gridData.GetUpperBound(1)
                            For j = 0 To Me.gridData.GetUpperBound(2)
                                If Me.gridData(listIndex, i, j) Is Nothing Then
                                    Me.fgDetail.Item(i + 2, j + 2) = Nothing
                                Else
                                    ' For a line with qtt 10 and qttRest 4, this mode shows 6,
                                    ' while the qttRest mode shows 4.
                                    Me.fgDetail.Item(i + 2, j + 2) = Me.gridData(listIndex, i, j).qtt - CType(Me.gridData(listIndex, i, j), gridElemStockCom).qttRest
                                End If
                            Next
                        Next
                    Case Else
                        Dim e As New SyvozaException("valeur invalide")
                        e.AddParam("currentDisplay", CInt(Me.currentDisplayMode))
                        Throw e
                End Select
                ' Totals are recalculated once, after every cell has been written.
                Me.RecalculateTotal()
            End If
        Else
            MyBase.RefreshGrid()
        End If

    End Sub

    Private Sub DSDetailLigneBon_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSDetailLigneBon.BeforeFill
        ' Every fill is limited to the current model; for customer returns and quotes it is
        ' further limited to lines whose idExp equals gIdDepot.
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSDetailLigneBon, dvDetailLigneBon.TableViewName, "[idMod] = " & idMod))
        If Me.typeDeBon = TypeBon.bonRetourVenteModifCTL OrElse Me.typeDeBon = TypeBon.devis Then
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSDetailLigneBon, dvDetailLigneBon.TableViewName, "idExp = " & gIdDepot))
        End If
    End Sub

    Protected Overrides Function CellSelectionInfo(ByVal row As Integer, ByVal col As Integer) As C1.Data.C1DataRow
        Dim indGrid As Integer = Me.ListIndex
        ' This reverses the offset of two used when drawing the grid. It returns Nothing for an
        ' empty cell or when the cell's idLigne is not found in the view.
        If gridData(indGrid, row - 2, col - 2) Is Nothing Then
            CellSelectionInfo = Nothing
        Else
            Dim elem As gridElemStockCom = CType(gridData(indGrid, row - 2, col - 2), gridElemStockCom)
            Dim indRow As Integer = dvDetailLigneBon.Find(elem.idLigne)
            If indRow < 0 Then
                CellSelectionInfo = Nothing
            Else
                CellSelectionInfo = dvDetailLigneBon(indRow)
            End If
        End If
    End Function

End Class
