' Displays numeric values in a C1FlexGrid crossed along two CTLDataType dimensions (rows by
' columns); a third can be added as detail rows under sub-total nodes, and a fourth can be picked
' from a side list. Derived controls supply the cell data through the overridable methods, while
' this class owns the layout, the totals, the spreading of edits over groups and selections, the
' reusable line templates, line copy and paste, and printing. The lists are filled first (SetData,
' then PrepareTail or PrepareTailLong), and RefreshControlLayout then builds the grid from the
' nbElemCTL counts and the data* fields. Printing runs StartPrintDoc, PrintModeleHeader,
' PrintControl and EndPrintMode, in that order, around the shared cp and modelInfoTable fields.
Imports Syvoza.slTools.cTools
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid
Imports C1.Data.C1DataView
Imports C1.Data
Imports Syvoza.slBase.defs
Imports Syvoza.slBase
Imports Syvoza.slCommun

Public Class ucCTL
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Trace helper shared by the printing methods to log function entry, exit and variables.
    ''' </summary>
    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr

#Region "Declarations et variables"
    'Information pour le module de print
    Public modelInfoTable As C1.C1Preview.RenderTable

#Region "Membres protégés"
    Protected currentDisplayMode As CTLDisplayMode 'Mode d'affichage: Stock, Commande, Vente, Prevision...
    ''' <summary>
    ''' Set by fgDetail_StartEdit and cleared by fgDetail_LeaveEdit; exposed through isEditing.
    ''' </summary>
    Private editing As Boolean                  'Action sur une cell de la grille vrai quand c'est une saisie
    ''' <summary>
    ''' While True, lbList_SelectedIndexChanged does nothing, so filling the side list does not
    ''' trigger a RefreshGrid for every item added.
    ''' </summary>
    Private initializingList As Boolean = True  'Empeche le déclenchement de fonctions inutiles (le temps de remplir la liste)
    Protected modeVisu As ModeVisualisation       'Mode de visualistion. Voir les modes de fonctionnement => Normal, saisie, création de bon
    Protected typeDeBon As TypeBon
    Protected idMod As Integer
    ''' <summary>
    ''' A non-zero value is reported once through NotEnoughStock by RecalculateGrandTotal, which
    ''' then resets it to 0.
    ''' </summary>
    Protected missingStock As Decimal
    ''' <summary>
    ''' A non-zero value is reported through CanceledReferences by RecalculateGrandTotal, but only
    ''' when missingStock is zero on that call; it is then reset.
    ''' </summary>
    Protected canceledRef As Integer
    ''' <summary>
    ''' True between SetPrintMode and EndPrintMode; it switches DefineStyles to the print style,
    ''' changes ResizeGrid and silences selection handling.
    ''' </summary>
    Private printMode As Boolean                'Mode de visualisation avant impression
    Private printFont As Integer                'Taille de police utilisée pendant l'impression
    Private printOption As slCommun.defs.CPrintOpt
    Private cp As CGridPrinter
    ''' <summary>
    ''' Captions indexed by CTLDataType value; the first slot is empty and RefreshControlLayout and
    ''' FillCTLMGrid read them through the data* fields.
    ''' </summary>
    Protected texteDataCTL() As String = {"", My.Resources.TxtCouleur, My.Resources.TxtTaille, My.Resources.TxtLongueur, My.Resources.TxtMagasin}  'Libélés des différentes valeurs de gestion simultanée de stock
    ''' <summary>
    ''' Element count per CTLDataType value, read everywhere the grid is sized; the Taille and
    ''' Longueur entries are overwritten by PrepareTail and PrepareTailLong. The first slot stays 0,
    ''' and a zero count means that dimension is not used.
    ''' </summary>
    Protected nbElemCTL() As Integer = {0, 5, 23, 7, 4} 'Nombre d'éléments dans chaque valeur
    Protected dataList As CTLDataType = CTLDataType.None     'Valeur CTL contenue dans la liste latérale
    Protected dataLigne As CTLDataType = CTLDataType.None    'Valeur CTL contenue dans les lignes de la grille
    Protected dataCol As CTLDataType = CTLDataType.None      'Valeur CTL contenue dans les colonnes de la grille
    ''' <summary>
    ''' When its element count is non-zero, the grid switches to tree mode: each dataLigne value
    ''' becomes a sub-total node with one child row per dataDet value.
    ''' </summary>
    Protected dataDet As CTLDataType = CTLDataType.None      'Valeur CTL déployée à l'intérieur d'une ligne
    Protected styleST As CellStyle
    Protected styleTotalH As CellStyle
    Protected styleTotalHMoney As CellStyle
    Protected styleTotalHRetro As CellStyle
    Protected styleTotalV As CellStyle
    Protected styleTitreH As CellStyle
    Protected styleTitreV As CellStyle
    Protected styleDis As CellStyle
    Protected styleCellZero As CellStyle
    Protected styleCellNonZero As CellStyle
    Private treeMode As Boolean
    ''' <summary>
    ''' Indexed as (list position, grid row minus fixedRows, grid column minus fixedCols);
    ''' RefreshControlLayout resizes it, and RefreshInfoPanel reads one element to raise
    ''' SelectionData.
    ''' </summary>
    Protected gridData(1, 1, 1) As gridElem              'Données grille   1 = valeurCTL || 2 = valeurCTLDeploiement * nbValeurCTLDeploiement + 1 || 3 = valeurCTL
    ''' <summary>
    ''' When False, every total method returns without touching the grid.
    ''' </summary>
    Protected allowTotalDisplay As Boolean = True
    Protected slCoul As cInfoList
    Protected slTail As cInfoList
    Protected slLong As cInfoList
    Protected slMag As cInfoListDestBon
    ''' <summary>
    ''' isSubTotal treats a node row at this level as a sub-total; left at its default of 0, it
    ''' matches the level-0 nodes inserted by FillCTLMGrid.
    ''' </summary>
    Protected subTotalLevel As Integer                  'Niveau où se trouve les ligne de sous total pour la grille
    ''' <summary>
    ''' Row 0 holds the column titles and row fixedRows - 1 the column totals; data rows start at
    ''' fixedRows. Column fixedCols - 1 likewise holds the row totals.
    ''' </summary>
    Protected fixedRows As Integer = 2                  'Nombre de lignes fixes. Utilisé pour les entetes et les totaux
    Protected fixedCols As Integer = 2
    ''' <summary>
    ''' Set by fgDetail_ValidateEdit for a multi-cell retroactive edit that starts on an empty cell;
    ''' fgDetail_AfterEdit reads it and clears it.
    ''' </summary>
    Private cancelFirstCellEdit As Boolean = False
    ''' <summary>
    ''' Size grid id last read from dvTail; when it changes, CheckGridChange reloads the
    ''' line-template menu for that grid.
    ''' </summary>
    Private currentIdGri As Integer                     'Grille de tailles utilisée
    ''' <summary>
    ''' Set by RefreshControlLayout while it rebuilds the grid, so fgDetail_AfterSelChange ignores
    ''' the selection changes this causes.
    ''' </summary>
    Protected refreshing As Boolean = False             'Un refresh de la grille est en cours
#End Region
#End Region

#Region "Propriétés"
    Public ReadOnly Property isTree() As Boolean
        Get
            isTree = treeMode
        End Get
    End Property

    ''' <summary>
    ''' True when the dimension shown in the side list has elements, which means every value is
    ''' split by a list entry.
    ''' </summary>
    Public ReadOnly Property isCTL() As Boolean
        Get
            isCTL = (nbElemCTL(dataList) <> 0)
        End Get
    End Property

    Public ReadOnly Property isEditing() As Boolean
        Get
            isEditing = editing
        End Get
    End Property

    ''' <summary>
    ''' Enables the line-template features; when False, SetData hides pbLigneType, and
    ''' RefreshInfoPanel and CheckGridChange skip their template steps.
    ''' </summary>
    Protected Property CanUseLigneType() As Boolean
        Get
            Return _useLigneType
        End Get
        Set(ByVal value As Boolean)
            _useLigneType = value
        End Set
    End Property
    Private _useLigneType As Boolean = False
#End Region

#Region "Evenements de la class"
    ''' <summary>
    ''' Selection events carry the clicked cell's data row and its gridData element, or signal that
    ''' there is none; the remaining events report printing headers, stock shortages, cancelled
    ''' references and finished edits to the host.
    ''' </summary>
    Public Event CleanSelectionInfo As EventHandler
    Public Event CleanSelectionData As EventHandler
    Public Event SelectionInfo As EventHandler(Of SelectionInfoEventArgs)
    Public Event SelectionData As EventHandler(Of SelectionDataEventArgs)
    Public Event PrintingCTLHeader As EventHandler(Of PrintCTLHeaderEventArgs)
    Public Event NotEnoughStock As EventHandler(Of NotEnoughStockEventArgs)
    Public Event CanceledReferences As EventHandler(Of CanceledRefEventArgs)
    Public Event AfterEdit As EventHandler
#End Region

#Region "Fonctions virtuelles pures"
    ''' <summary>
    ''' Derived controls must override the methods in this region; the base versions throw, except
    ''' SetColFormat, which is an optional hook that does nothing. ProcessCellChange is called after
    ''' the base writes a new value into a data cell.
    ''' </summary>
    Protected Overridable Sub ProcessCellChange(ByVal row As Integer, ByVal col As Integer)
        Throw New SyvozaException("La fonction doit être déclarée dans les classes héritées")
    End Sub

    ''' <summary>
    ''' Receives a change to a value that is not shown in the cell, identified by what; called only
    ''' for cells that hold a value.
    ''' </summary>
    Protected Overridable Sub ProcessCellHiddenChange(ByVal row As Integer, ByVal col As Integer, ByVal what As Integer, ByVal newval As Object)
        Throw New SyvozaException("La fonction doit être déclarée dans les classes héritées")
    End Sub

    ''' <summary>
    ''' Returns the data row behind a cell, or Nothing; RefreshInfoPanel uses it to raise
    ''' SelectionInfo or CleanSelectionInfo.
    ''' </summary>
    Protected Overridable Function CellSelectionInfo(ByVal row As Integer, ByVal col As Integer) As C1DataRow
        Throw New SyvozaException("La fonction doit être déclarée dans les classes héritées")
    End Function

    ''' <summary>
    ''' Called when the side-list selection changes, and for each list entry during multi-list
    ''' printing.
    ''' </summary>
    Protected Overridable Sub RefreshGrid()
        Throw New SyvozaException("La fonction doit être déclarée dans les classes héritées")
    End Sub

    ''' <summary>
    ''' Called in creationBon mode before an empty cell receives a value, so the cell has something
    ''' behind it to update.
    ''' </summary>
    Protected Overridable Sub CreateArticles(ByVal row As Integer, ByVal col As Integer)
        Throw New SyvozaException("La fonction doit être déclarée dans les classes héritées")
    End Sub

    Protected Overridable Sub SetColFormat()
    End Sub

#End Region

#Region "Initialisation de la class"
    ''' <summary>
    ''' Creates empty colour, size and length lists; slMag is not created here and must be set by
    ''' the derived control before the Magasin dimension is used.
    ''' </summary>
    Protected Sub SetData()
        slCoul = New cInfoList
        slTail = New cInfoList
        slLong = New cInfoList

        If CanUseLigneType = False Then
            pbLigneType.Visible = False
        End If
    End Sub
#End Region

#Region "Chargement des données de la grille"

    ''' <summary>
    ''' Fills sl in view order, keeping one entry per distinct name and the id of its first row.
    ''' Returns the count, which callers store in nbElemCTL.
    ''' </summary>
    Protected Shared Function FillCTLList(ByVal dv As C1.Data.C1DataView, ByVal sl As cInfoList,
                                  ByVal idRowName As String, ByVal rowName As String) As Integer
        Dim i As Integer

        sl.Clear()

        For i = 0 To dv.Count - 1
            ' GetIdFromName returning -1 means the name is not yet in the list, so later rows with
            ' the same name are skipped.
            If sl.GetIdFromName(CStr(dv.Item(i)(rowName))) = -1 Then
                sl.Add(CInt(dv.Item(i)(idRowName)), CStr(dv.Item(i)(rowName)))
            End If
        Next
        Return sl.Count

    End Function

    ''' <summary>
    ''' Same as FillCTLList, but the entries are ordered by name through SortedList's default
    ''' comparer rather than in view order; for a duplicated name, the first row's id is kept.
    ''' </summary>
    Protected Shared Function FillAndSortCTLList(ByVal dv As C1.Data.C1DataView, ByVal sl As cInfoList,
                                         ByVal idRowName As String, ByVal rowName As String) As Integer
        Dim j As Integer
        Dim s As SortedList = New SortedList
        Dim key As String

        For j = 0 To dv.Count - 1
            If Not s.ContainsKey(CStr(dv.Item(j)(rowName))) Then
                s.Add(CStr(dv.Item(j)(rowName)), CInt(dv.Item(j)(idRowName)))
            End If
        Next

        sl.Clear()
        For Each key In s.Keys
            sl.Add(CInt(s.Item(key)), key)
        Next

        s.Clear()
        s = Nothing
        FillAndSortCTLList = sl.Count
    End Function

    ''' <summary>
    ''' Merges up to three views, any of which may be Nothing, into one list sorted by name. A name
    ''' found in an earlier view keeps that view's id.
    ''' </summary>
    Protected Shared Function FillAndSortCTLList(ByVal dv1 As C1.Data.C1DataView, ByVal dv2 As C1.Data.C1DataView,
                                        ByVal dv3 As C1.Data.C1DataView, ByVal sl As cInfoList,
                                        ByVal idRowName As String, ByVal rowName As String) As Integer
        Dim j As Integer
        Dim s As SortedList = New SortedList
        Dim key As String

        If Not dv1 Is Nothing Then
            For j = 0 To dv1.Count - 1
                If Not s.ContainsKey(CStr(dv1.Item(j)(rowName))) Then
                    s.Add(CStr(dv1.Item(j)(rowName)), CInt(dv1.Item(j)(idRowName)))
                End If
            Next
        End If

        If Not dv2 Is Nothing Then
            For j = 0 To dv2.Count - 1
                If Not s.ContainsKey(CStr(dv2.Item(j)(rowName))) Then
                    s.Add(CStr(dv2.Item(j).Item(rowName)), CInt(dv2.Item(j).Item(idRowName)))
                End If
            Next
        End If

        If Not dv3 Is Nothing Then
            For j = 0 To dv3.Count - 1
                If Not s.ContainsKey(CStr(dv3.Item(j).Item(rowName))) Then
                    s.Add(CStr(dv3.Item(j).Item(rowName)), CInt(dv3.Item(j).Item(idRowName)))
                End If
            Next
        End If

        sl.Clear()
        For Each key In s.Keys
            sl.Add(CInt(s.Item(key)), key)
        Next

        s.Clear()
        s = Nothing
        FillAndSortCTLList = sl.Count
    End Function
#End Region

#Region "Chargement Longueur et Taille gere en stock"

    ''' <summary>
    ''' Reloads the sizes, and the lengths when the UseLongueur option is on, for model idMod. It
    ''' then rebuilds slTail and slLong and their nbElemCTL counts.
    ''' </summary>
    Protected Sub PrepareTailLong()

        Dim fcs As New FilterConditions
        Dim fci As FilterCondition

        fci = New FilterCondition(DSModCTL, dvTail.TableViewName, "[idMod]=" & idMod)
        fcs.Add(fci)
        ' Clearing the dataset before Fill drops the rows of the previously loaded model.
        DSModCTL.Clear()
        If slCommun.defs.gGlobalOptions.UseLongueur Then
            fci = New FilterCondition(DSModCTL, dvLong.TableViewName, "[idMod]=" & idMod)
            fcs.Add(fci)
            DSModCTL.Fill(fcs, dvTail.TableViewName, dvLong.TableViewName)
        Else
            DSModCTL.Fill(fcs, dvTail.TableViewName)
        End If

        nbElemCTL(CTLDataType.Taille) = FillCTLList(dvTail, slTail, "idTail", "nomTail")
        nbElemCTL(CTLDataType.Longueur) = FillCTLList(dvLong, slLong, "idLong", "nomLong")

    End Sub

    ''' <summary>
    ''' Reloads only the sizes for model idMod and updates slTail and the Taille count.
    ''' </summary>
    Protected Sub PrepareTail()

        Dim fcs As New FilterConditions
        Dim fci As FilterCondition


        fci = New FilterCondition(DSModCTL, dvTail.TableViewName, "[idMod]=" & idMod)
        fcs.Add(fci)
        DSModCTL.Clear()
        DSModCTL.Fill(fcs, dvTail.TableViewName)
        nbElemCTL(CTLDataType.Taille) = FillCTLList(dvTail, slTail, "idTail", "nomTail")

    End Sub

    ''' <summary>
    ''' Reads the size grid id from the first size row, so dvTail must hold at least one row when
    ''' this runs with templates enabled.
    ''' </summary>
    Protected Sub CheckGridChange()
        If CanUseLigneType Then
            If currentIdGri <> CInt(dvTail.Item(0)("idGri1")) Then
                currentIdGri = CInt(dvTail.Item(0)("idGri1"))
                InitLigneType()
            End If
        End If
    End Sub

#End Region

#Region "Gestion Selection de grille"

    ''' <summary>
    ''' Selects the cell, refreshes the info panel for it, and gives the grid the keyboard focus.
    ''' </summary>
    Public Sub SelectCell(ByVal row As Integer, ByVal col As Integer)
        Me.fgDetail.Select(row, col)
        RefreshInfoPanel(Me.fgDetail.Row, Me.fgDetail.Col)
        Me.fgDetail.Select()
    End Sub

    Public Sub SelectFirstCell()
        ' With the default fixedRows and fixedCols of 2, this selects cell (2, 2), the first data
        ' cell.
        SelectCell(fixedRows, fixedCols)
    End Sub

    ''' <summary>
    ''' Editable grids get wider minimum column widths, 35 instead of 20, along with the matching
    ''' focus colours.
    ''' </summary>
    Public Sub AllowEdit(ByVal allow As Boolean)
        Me.fgDetail.AllowEditing = allow
        If allow Then
            Me.fgDetail.Cols.MinSize = 35
        Else
            Me.fgDetail.Cols.MinSize = 20
        End If

        ' On modifie les couleurs, sinon il ne se voit pas (sur notiing=blanc)
        Me.ChangeFocusColor(allow)

    End Sub

    ''' <summary>
    ''' Light focus colours mark a cell that can be typed into; blue with white text marks one that
    ''' cannot.
    ''' </summary>
    Private Sub ChangeFocusColor(ByVal allow As Boolean)
        If allow Then
            Me.fgDetail.Styles.Focus.BackColor = Color.AliceBlue
            Me.fgDetail.Styles.Focus.ForeColor = Color.Black
        Else
            Me.fgDetail.Styles.Focus.BackColor = Color.Blue
            Me.fgDetail.Styles.Focus.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Loads the print or the display style sheet into the grid and caches the named styles that
    ''' layout and totals apply later. It has to run again whenever printMode changes, because the
    ''' cached styles belong to the sheet just parsed.
    ''' </summary>
    Protected Sub DefineStyles()
        'Reglage font et taille du flex
        'Style Flex grid
        fgDetail.VisualStyle = VisualStyle.Custom

        If printMode Then
            fgDetail.Styles.ParseString(Utils.PrintStyle)
            fgDetail.HighLight = HighLightEnum.Never
        Else
            fgDetail.Styles.ParseString(Utils.DisplayStyle)
        End If

        'Style de ligne et colonne
        styleST = fgDetail.Styles.Item("SousTot")
        styleTotalH = fgDetail.Styles.Item("TotalH")
        styleTotalHMoney = fgDetail.Styles.Item("TotalHDouble")
        styleTotalHRetro = fgDetail.Styles.Item("TotalHRetro")
        styleTotalV = fgDetail.Styles.Item("TotalV")
        styleTitreH = fgDetail.Styles.Item("TitresH")
        styleTitreV = fgDetail.Styles.Item("TitresV")
        styleDis = fgDetail.Styles.Item("Disable")
        styleCellZero = fgDetail.Styles.Item("NormalZero")
        styleCellNonZero = fgDetail.Styles.Item("NormalNonZero")

    End Sub

    ''' <summary>
    ''' Replaces the font of every grid style with one of the given size, keeping the family, style
    ''' and unit.
    ''' </summary>
    Protected Sub SetFont(ByVal fontSize As Integer)
        For Each s As CellStyle In fgDetail.Styles
            s.Font = New Font(s.Font.FontFamily, fontSize, s.Font.Style, s.Font.Unit)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for a new set of dimensions: it stores them, turns tree mode on or off,
    ''' resizes gridData, shows or hides the side list and regenerates the rows and columns. The
    ''' nbElemCTL counts for these dimensions must already be loaded.
    ''' </summary>
    Protected Sub RefreshControlLayout(ByVal list As CTLDataType, ByVal ligne As CTLDataType, ByVal colonne As CTLDataType, ByVal detail As CTLDataType)
        ''Preparation de la liste latterale
        refreshing = True
        fgDetail.BeginUpdate()

        'Mise a jour de la structure de la grille
        dataDet = detail
        dataLigne = ligne
        dataList = list
        dataCol = colonne
        fgDetail.Clear(ClearFlags.Content)


        ' An enum value used as a Boolean: any non-zero detail dimension turns on tree mode.
        If detail Then
            treeMode = True
        Else
            treeMode = False
            pbExpand.Visible = False
            pbShorten.Visible = False
        End If

        'Mis a jour de la grid dim
        Dim sizeiGrid As Integer = ListSize
        ' Each line value takes one sub-total row plus one row per detail value. For example, 2
        ' line values and 3 detail values give (3 + 1) * 2 - 1 = 7, so indices 0 to 7 cover both
        ' groups. With no detail elements this becomes nbElemCTL(ligne) - 1.
        Dim sizejGrid As Integer = (nbElemCTL(detail) + 1) * nbElemCTL(ligne) - 1
        ReDim gridData(sizeiGrid - 1, sizejGrid, nbElemCTL(colonne) - 1)

        'Affichage de la liste de gauche et positionnement de la grille
        If list Then
            Me.lbList.Visible() = True
            Me.lblList.Visible() = True
            Me.fgDetail.Left = Me.lbList.Width + 8
            Me.fgDetail.Width = gbGros.Width - Me.fgDetail.Left - 4
            FillSideList()
            Me.lblList.Text = Me.texteDataCTL(list)
        Else
            Me.lbList.Visible() = False
            Me.lblList.Visible() = False
            Me.fgDetail.Left = Me.gbGros.Left + 4
            Me.fgDetail.Width = gbGros.Width - 8
        End If

        FillCTLMGrid()

        'Fin du reaffichage de la grille
        fgDetail.EndUpdate()
        refreshing = False


    End Sub

    ''' <summary>
    ''' Fills lbList with the labels of the list dimension and selects the first one.
    ''' initializingList stops each change from reaching RefreshGrid.
    ''' </summary>
    Protected Sub FillSideList()

        Me.lbList.Items.Clear()
        initializingList = True
        If isCTL Then
            For i = 0 To nbElemCTL(dataList) - 1
                lbList.Items.Add(GetLabel(Me.dataList, i))
            Next
            lbList.SelectedIndex = 0
        End If
        initializingList = False
    End Sub

    ''' <summary>
    ''' Position of the current side-list entry, or 0 when there is no list, so it can always be
    ''' used as the first gridData index.
    ''' </summary>
    Protected ReadOnly Property ListIndex() As Integer
        Get
            If Not isCTL Then
                ListIndex = 0
            Else
                ListIndex = lbList.SelectedIndex
            End If
        End Get
    End Property

    ''' <summary>
    ''' Number of list entries, or 1 when there is no list, so gridData always has at least one slot
    ''' in its first dimension.
    ''' </summary>
    Protected ReadOnly Property ListSize() As Integer
        Get
            If Not isCTL Then
                ListSize = 1
            Else
                ListSize = Me.nbElemCTL(dataList)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the name at position order in the list of the given dimension; None or any unknown
    ''' value throws.
    ''' </summary>
    Protected Function GetLabel(ByVal data As CTLDataType, ByVal order As Integer) As String

        Select Case data
            Case CTLDataType.Couleur
                GetLabel = Me.slCoul.GetNameFromPos(order)
            Case CTLDataType.Longueur
                GetLabel = Me.slLong.GetNameFromPos(order)
            Case CTLDataType.Taille
                GetLabel = Me.slTail.GetNameFromPos(order)
            Case CTLDataType.Magasin
                GetLabel = Me.slMag.GetNameFromPos(order)
            Case Else
                Throw New SyvozaException("Valeur invalide sl " & CStr(data))
        End Select

    End Function

    ''' <summary>
    ''' Maps a data row to its position in the list of the given dimension, using the id column for
    ''' that dimension. A position below 0 shows an error naming the article but is still returned,
    ''' so callers must check the sign. Magasin returns its position directly, with no message.
    ''' </summary>
    Protected Function GetIndex(ByVal r As C1DataRow, ByVal data As CTLDataType) As Integer
        Dim pos As Integer
        Select Case data
            Case CTLDataType.Couleur
                pos = Me.slCoul.GetPosFromId(CInt(r("idCoul")))
                If pos < 0 Then
                    SyvozaMessage.Show(String.Format(My.Resources.ErrorLArticle0EstLieAUneCouleurIntrouvable, r("idArt")), My.Resources.TitleErreur)
                End If
            Case CTLDataType.Longueur
                pos = Me.slLong.GetPosFromId(CInt(r("idLong")))
                If pos < 0 Then
                    SyvozaMessage.Show(String.Format(My.Resources.ErrorLArticle0EstLieAUneLongueurQuiNeFaitPlusPartieDeLaGrille, r("idArt")), My.Resources.TitleErreur)
                End If
            Case CTLDataType.Taille
                pos = Me.slTail.GetPosFromId(CInt(r("idTail")))
                If pos < 0 Then
                    SyvozaMessage.Show(String.Format(My.Resources.ErrorLArticle0EstLieAUneTailleQuiNeFaitPlusPartieDeLaGrille, r("idArt")), My.Resources.TitleErreur)
                End If
            Case CTLDataType.Magasin
                Return Me.slMag.GetPosFromId(CInt(r("idMag")))
            Case Else
                Throw New SyvozaException("Valeur invalide sl " & CStr(data))
        End Select
        GetIndex = pos
    End Function

    ''' <summary>
    ''' Looks up a name's id and then that id's position in the dimension's list.
    ''' </summary>
    Protected Function GetIndex(ByVal name As String, ByVal data As CTLDataType) As Integer
        Dim pos As Integer
        Select Case data
            Case CTLDataType.Couleur
                pos = Me.slCoul.GetPosFromId(Me.slCoul.GetIdFromName(name))
            Case CTLDataType.Longueur
                pos = Me.slLong.GetPosFromId(Me.slLong.GetIdFromName(name))
            Case CTLDataType.Taille
                pos = Me.slTail.GetPosFromId(Me.slTail.GetIdFromName(name))
            Case CTLDataType.Magasin
                pos = Me.slMag.GetPosFromId(Me.slMag.GetIdFromName(name))
            Case Else
                Throw New SyvozaException("Valeur invalide sl " & CStr(data))
        End Select
        GetIndex = pos
    End Function

    Protected Function GetTableIndexesFromId(ByVal r As C1DataRow, _
                ByRef list As Integer, ByRef line As Integer, ByRef col As Integer) As Boolean

        If isCTL Then
            list = GetIndex(r, Me.dataList)
        Else
            list = 0
        End If
        line = GetIndex(r, Me.dataLigne)
        col = GetIndex(r, Me.dataCol)

        If isTree Then
            line = line * (nbElemCTL(Me.dataDet) + 1) + 1 + GetIndex(r, Me.dataDet)
        End If

        If line < 0 Or list < 0 Or col < 0 Then GetTableIndexesFromId = False Else GetTableIndexesFromId = True
    End Function

    ''' <summary>
    ''' Rebuilds the grid's rows and columns: titles, the total row and column, and either flat rows
    ''' or sub-total nodes with child rows. Data cells are left empty for the derived control to
    ''' fill.
    ''' </summary>
    Protected Overridable Sub FillCTLMGrid()

        Dim i, j As Integer

        'Efface le contenu de la grille et inserer les entetes
        fgDetail.Clear(ClearFlags.Style)
        fgDetail.Tree.Column = 0

        'Taille de la grid et configuration de Bordures
        fgDetail.Rows.Count = fixedRows
        fgDetail.Rows.Fixed = fixedRows
        fgDetail.Cols.Count = nbElemCTL(dataCol) + fixedCols
        fgDetail.Cols.Fixed = fixedCols


        'Positionnement du label général
        fgDetail.Cols.Item(0).AllowEditing = False
        ' The corner caption shows both dimension names, line first then column.
        fgDetail.Cols.Item(0).Caption = texteDataCTL(Me.dataLigne) & "/" & texteDataCTL(Me.dataCol)
        fgDetail.Cols.Item(0).Style = styleTitreV


        'Nom des colonnes
        For i = 0 To nbElemCTL(Me.dataCol) - 1
            fgDetail.Cols.Item(i + fixedCols).Caption = GetLabel(Me.dataCol, i)
        Next

        ' currRow is incremented before each row is inserted, so the first data row lands at
        ' fixedRows.
        Dim currRow As Integer = fixedRows - 1


        'Nom des lignes à afficher avec sous total
        'Si CTL sommation
        For i = 0 To nbElemCTL(Me.dataLigne) - 1
            ' In tree mode, 2 line values with 3 detail values produce rows 2 to 9: a level-0 node
            ' at rows 2 and 6, and level-1 children at 3 to 5 and 7 to 9.
            If isTree Then
                currRow += 1
                fgDetail.Rows.InsertNode(currRow, 0)
                fgDetail.Item(currRow, 0) = GetLabel(Me.dataLigne, i)
                fgDetail.Rows(currRow).AllowDragging = False
                fgDetail.Rows(currRow).Style = styleST
                fgDetail.Rows(currRow).TextAlignFixed = fgDetail.Rows(currRow).TextAlign
                For j = 0 To nbElemCTL(Me.dataDet) - 1
                    currRow += 1
                    fgDetail.Rows.InsertNode(currRow, 1)
                    fgDetail.Item(currRow, 0) = GetLabel(Me.dataDet, j)
                Next j
            Else
                currRow += 1
                fgDetail.Rows.Add()
                fgDetail.Item(currRow, 0) = GetLabel(Me.dataLigne, i)
            End If


        Next
        'Formattage des zones de titre
        fgDetail.Rows.Item(0).Style = styleTitreH
        With fgDetail.Rows.Item(fixedRows - 1)
            .Item(0) = "Total"
            .AllowEditing = False
            .Style = styleTotalH
        End With
        With fgDetail.Cols.Item(fixedCols - 1)
            .AllowEditing = False
            .Caption = "Total"
            .Style = styleTotalV
        End With

        SetColFormat()
        fgDetail.AutoSizeCols()
        ' Collapses the tree to level 0, so only the sub-total rows show until ExpandControl(True)
        ' is called.
        fgDetail.Tree.Show(0)
    End Sub

    ''' <summary>
    ''' In print mode every column is sized; on screen, the fixed columns and the data columns are
    ''' sized separately, and hidden rows are ignored for the data columns.
    ''' </summary>
    Protected Sub ResizeGrid()
        If printMode Then
            fgDetail.AutoSizeCols()
        Else
            fgDetail.AutoSizeCols(0, 0, fgDetail.Rows.Count - 1, fixedCols - 1, 0, AutoSizeFlags.None)
            fgDetail.AutoSizeCols(0, fixedCols, fgDetail.Rows.Count - 1, fgDetail.Cols.Count - 1, 0, AutoSizeFlags.IgnoreHidden)
        End If
    End Sub

    Protected Sub ExpandControl(ByVal expand As Boolean)
        ' True shows the tree down to level 1, which reveals the detail rows; False collapses it
        ' back to the sub-totals.
        fgDetail.Tree.Show(Convert.ToInt32(expand))
        ResizeGrid()
    End Sub

#End Region

#Region "Saisie sur la grille"

    ''' <summary>
    ''' True when a new value must be written to every filled cell of the edited line: in PA or PV
    ''' display mode, with the article option set to grouped.
    ''' </summary>
    Private ReadOnly Property ChangeFullLineData() As Boolean
        Get
            Return (Me.currentDisplayMode = CTLDisplayMode.PA Or _
                    Me.currentDisplayMode = CTLDisplayMode.PV) _
                        And slCommun.defs.gGlobalOptions.ModePAArt = ModeModifArticlePA.grouped
        End Get
    End Property

    ''' <summary>
    ''' Copies the value typed in a sub-total cell to every child row below it in the same column,
    ''' stopping at the next sub-total. In creationBon mode empty children are created first; cells
    ''' that stay empty are skipped.
    ''' </summary>
    Protected Sub SetGroupValues(ByVal row As Integer, ByVal col As Integer)
        Dim i As Integer = row + 1
        Dim val As Double = CDbl(fgDetail.Item(row, col))

        While i < fgDetail.Rows.Count
            If isSubTotal(i) Then
                Exit While
            End If

            If fgDetail.Item(i, col) Is Nothing And Me.modeVisu = ModeVisualisation.creationBon Then
                Me.CreateArticles(i, col)
            End If

            If Not fgDetail.Item(i, col) Is Nothing Then
                fgDetail.Item(i, col) = val
                ProcessCellChange(i, col)
                ' In PA or PV grouped mode, row totals are not recalculated for each child row
                ' here.
                If Not Me.ChangeFullLineData Then
                    RecalculateTotalRow(i)
                End If
            End If

            i += 1
        End While

    End Sub

    ''' <summary>
    ''' Applies a value just typed into a cell to the whole selection and updates the totals. A
    ''' sub-total cell fans out to its children; a grouped PA or PV edit fills the whole line; a
    ''' multi-cell selection fills every selected cell.
    ''' </summary>
    Private Sub SetSelectionValue(ByVal newVal As Double)
        Dim i, j As Integer
        Dim sel As CellRange

        sel = fgDetail.Selection

        If sel.IsSingleCell Then
            ' The typed value is already in the sub-total cell, so SetGroupValues reads it from
            ' there before spreading it to the children.
            If isSubTotal(fgDetail.Row) Then
                SetGroupValues(fgDetail.RowSel, fgDetail.ColSel)
                RecalculateTotal(fgDetail.RowSel, fgDetail.ColSel)
            Else
                If Me.ChangeFullLineData Then
                    For j = fixedCols To fgDetail.Cols.Count - 1
                        If Not fgDetail.Item(fgDetail.Row, j) Is Nothing Then
                            fgDetail.Item(fgDetail.Row, j) = newVal
                            ProcessCellChange(fgDetail.Row, j)
                            RecalculateTotalCol(j, fgDetail.Row)
                        End If
                    Next
                    RecalculateTotalRow(fgDetail.Row)
                    RecalculateGrandTotal()
                Else
                    ProcessCellChange(fgDetail.Row, fgDetail.Col)
                    RecalculateTotal(fgDetail.Row, fgDetail.Col)
                End If
            End If

        Else
            Me.Cursor = Cursors.WaitCursor
            Dim clone As CellRange = fgDetail.Selection
            clone.Normalize()

            ' Sub-total rows inside the selection are skipped, unless the selection ends on one;
            ' then the selected columns of that sub-total and of its children are set.
            For i = clone.TopRow To clone.BottomRow
                If Not isSubTotal(i) Then
                    If Me.ChangeFullLineData Then
                        ' On modifie toute la ligne (Uniquement pour PA et PV groupe)
                        For j = fixedCols To fgDetail.Cols.Count - 1
                            If Not fgDetail.Item(i, j) Is Nothing Then
                                fgDetail.Item(i, j) = newVal
                                ProcessCellChange(i, j)
                            End If
                        Next
                    Else
                        For j = clone.LeftCol To clone.RightCol
                            ' An empty cell only gets the value in creationBon mode, after
                            ' CreateArticles; otherwise it stays empty.
                            If fgDetail.Item(i, j) Is Nothing Then
                                If Me.modeVisu = ModeVisualisation.creationBon Then
                                    CreateArticles(i, j)
                                    fgDetail.Item(i, j) = newVal
                                    ProcessCellChange(i, j)
                                End If
                            Else
                                fgDetail.Item(i, j) = newVal
                                ProcessCellChange(i, j)
                            End If
                        Next
                    End If
                    Me.RecalculateTotalRow(i)
                ElseIf i = clone.BottomRow Then
                    ' On va mettre à jour toute ou parties des sous total (uniquement Colonnes selectionnées)
                    For j = clone.LeftCol To clone.RightCol
                        fgDetail.Item(i, j) = newVal
                        SetGroupValues(i, j)
                    Next
                End If
            Next

            ' On calcule à la main (et non pas RecalculateTotal) pour eviter n-fois le calcul de la grille
            For j = clone.LeftCol To clone.RightCol - 1
                RecalculateTotalCol(j, clone.TopRow, clone.BottomRow, True)
            Next
            RecalculateTotalCol(clone.RightCol, clone.TopRow, clone.BottomRow, False)

            RecalculateGrandTotal()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Sends a change to a value not shown in the cells, identified by what, to every filled cell
    ''' of the selection. A sub-total row applies it to its children, and inside a multi-cell
    ''' selection only when it is the bottom row. No totals are recalculated.
    ''' </summary>
    Public Sub SetSelectionHiddenValue(ByVal what As Integer, ByVal newval As Object)
        Dim i, j As Integer
        Dim sel As CellRange
        Me.Cursor = Cursors.WaitCursor

        sel = fgDetail.Selection

        If sel.IsSingleCell Then
            If isSubTotal(fgDetail.Row) Then
                SetGroupHiddenValues(fgDetail.RowSel, fgDetail.ColSel, what, newval)
            Else
                If Not fgDetail.Item(fgDetail.Row, fgDetail.Col) Is Nothing Then
                    ProcessCellHiddenChange(fgDetail.Row, fgDetail.Col, what, newval)
                End If
            End If
        Else
            Dim clone As CellRange = fgDetail.Selection
            clone.Normalize()

            For i = clone.TopRow To clone.BottomRow
                If Not isSubTotal(i) Then
                    For j = clone.LeftCol To clone.RightCol
                        If Not fgDetail.Item(i, j) Is Nothing Then
                            ProcessCellHiddenChange(i, j, what, newval)
                        End If
                    Next
                ElseIf i = clone.BottomRow Then
                    For j = clone.LeftCol To clone.RightCol
                        SetGroupHiddenValues(i, j, what, newval)
                    Next
                End If
            Next
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies the hidden change to each filled child cell in the column, stopping at the next
    ''' sub-total row.
    ''' </summary>
    Private Sub SetGroupHiddenValues(ByVal row As Integer, ByVal col As Integer, ByVal what As Integer, ByVal newval As Object)
        Dim i As Integer = row + 1
        While i < fgDetail.Rows.Count
            If isSubTotal(i) Then
                Exit While
            End If
            If Not fgDetail.Item(i, col) Is Nothing Then
                ProcessCellHiddenChange(i, col, what, newval)
            End If
            i += 1
        End While
    End Sub

#End Region

#Region "Mouvement sur la grille"
    ''' <summary>
    ''' Refreshes the info panel for the new cell and picks the focus colour: an empty cell outside
    ''' creationBon mode, or a grid that is not editable, gets the non-editable look. Nothing is
    ''' done in print mode.
    ''' </summary>
    Private Sub ChangeSingleCellSelection(ByVal r As Integer, ByVal c As Integer)
        If Not printMode Then
            RefreshInfoPanel(r, c)
            If fgDetail.Item(r, c) Is Nothing And Not (Me.modeVisu = ModeVisualisation.creationBon) Then
                Me.ChangeFocusColor(False)
            Else
                If fgDetail.AllowEditing Then
                    Me.ChangeFocusColor(True)
                Else
                    Me.ChangeFocusColor(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raises the selection events for a grid position. Row and column both non-zero means a cell;
    ''' row 0 with column 0 means the list entry; column 0 alone means a row label; row 0 alone
    ''' means a column label. The SelectionInfo arguments hold the list entry or a colour row label
    ''' in the first slot, a column label in the second, and any other row label in the third.
    ''' </summary>
    Protected Overridable Sub RefreshInfoPanel(ByVal row As Integer, ByVal col As Integer)
        Dim data As C1DataRow = Nothing

        If CanUseLigneType Then
            CheckNewLigneTypeAvailability(row)
        End If

        If row <> 0 And col <> 0 Then
            'Selection d'une cellule
            Dim d As gridElem

            ' A sub-total row has no data of its own, so the first child row with a data row
            ' supplies SelectionInfo, and SelectionData is cleared.
            If isSubTotal(row) Then
                row += 1
                While row < fgDetail.Rows.Count
                    If isSubTotal(row) Then Exit While
                    data = CellSelectionInfo(row, col)
                    If data IsNot Nothing Then Exit While
                    row += 1
                End While
                d = Nothing
            Else
                data = CellSelectionInfo(row, col)
                ' Row 2 at column 3, with the default fixed counts, reads gridData(ListIndex, 0,
                ' 1).
                d = gridData(Me.ListIndex, row - Me.fixedRows, col - Me.fixedCols)
            End If

            If data Is Nothing Then
                RaiseEvent CleanSelectionInfo(Me, New EventArgs())
            Else
                RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs(data))
            End If

            If d Is Nothing Then
                RaiseEvent CleanSelectionData(Me, New EventArgs())
            Else
                RaiseEvent SelectionData(Me, New SelectionDataEventArgs(d))
            End If

        ElseIf col = 0 And row = 0 Then
            'On selectionne les libellés de la liste ou le nom du CTL
            If Me.nbElemCTL(dataList) = 0 Then
                RaiseEvent CleanSelectionInfo(Me, New EventArgs())
            Else
                RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs(CStr(lbList.SelectedItem), "", ""))
            End If
            RaiseEvent CleanSelectionData(Me, New EventArgs())

        ElseIf col = 0 Then
            'selection sur le libellé du premier CTL
            Dim title As String
            ' In tree mode the label comes from the row's sub-total node, so a detail row reports
            ' its parent's line value.
            If Me.nbElemCTL(dataDet) = 0 Then
                title = CStr(fgDetail.Item(row, 0))
            Else
                title = CStr(fgDetail.Item(GetSTotRow(row), 0))
            End If
            If Me.nbElemCTL(dataList) = 0 Then
                If Me.dataLigne = CTLDataType.Couleur Then
                    RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs(title, "", ""))
                Else
                    RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs(CType(Nothing, String), "", title))
                End If
            Else
                RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs(CStr(lbList.SelectedItem), "", title))
            End If
            RaiseEvent CleanSelectionData(Me, New EventArgs())

        ElseIf row = 0 Then
            'selection sur le libellé du second CTL
            Dim title As String = CStr(fgDetail.Item(0, col))
            If Me.nbElemCTL(dataList) = 0 Then
                If Me.dataLigne = CTLDataType.Couleur Then
                    RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs("", title, ""))
                Else
                    RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs(CType(Nothing, String), title, ""))
                End If
            Else
                RaiseEvent SelectionInfo(Me, New SelectionInfoEventArgs(CStr(lbList.SelectedItem), title, ""))
            End If
            RaiseEvent CleanSelectionData(Me, New EventArgs())
        End If
    End Sub
#End Region

#Region "Gestion des LigneTypes (Saisie rapide)"
    ''' <summary>
    ''' Rebuilds the template entries that sit in the context menu before ToolStripSeparator2, using
    ''' the templates stored for currentIdGri. Each button's Name holds the template id as text,
    ''' which LigneTypeClick and DeleteLigneType read back. Delete is enabled only if at least one
    ''' template is found, and paste starts disabled.
    ''' </summary>
    Private Sub InitLigneType()
        EffacerToolStripMenuItem.Enabled = False
        CollerToolStripMenuItem.Enabled = False
        While ctxMenuLigneType.Items(0).Name <> ToolStripSeparator2.Name
            ctxMenuLigneType.Items.RemoveAt(0)
        End While
        Using myProc As New Syvoza.slConnect.cProcExec("ListeLignesType")
            myProc.AddParam("idGrille", currentIdGri)
            Dim rdr As System.Data.SqlClient.SqlDataReader = myProc.ExecReader

            While rdr.Read
                EffacerToolStripMenuItem.Enabled = True
                rdr.GetString(1)
                ctxMenuLigneType.Items.Insert(ctxMenuLigneType.Items.IndexOf(ToolStripSeparator2), New ToolStripButton(rdr.GetString(1), Nothing, AddressOf LigneTypeClick, CStr(rdr.GetInt32(0))))
            End While
            rdr.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Adds qtt to a cell instead of replacing its value; a qtt of 0 does nothing. On a sub-total
    ''' row the amount is added to every child cell of the group. In creationBon mode an empty cell
    ''' is created and set to 0 before the addition, so 0 plus 3 gives 3. Totals are left to the
    ''' caller.
    ''' </summary>
    Protected Sub UseLigneTypeValue(ByVal row As Integer, ByVal col As Integer, ByVal qtt As Decimal)
        If qtt <> 0 Then
            If isSubTotal(row) Then
                ' On va mettre à jour toute la colonne
                Dim i As Integer = row + 1
                While i < fgDetail.Rows.Count
                    If isSubTotal(i) Then
                        Exit Sub
                    End If
                    If fgDetail.Item(i, col) Is Nothing And Me.modeVisu = ModeVisualisation.creationBon Then
                        CreateArticles(i, col)
                    End If
                    If Not fgDetail.Item(i, col) Is Nothing Then
                        fgDetail.Item(i, col) = CDec(fgDetail.Item(i, col)) + qtt
                        ProcessCellChange(i, col)
                    End If
                    i += 1
                End While
            Else
                If fgDetail.Item(row, col) Is Nothing And Me.modeVisu = ModeVisualisation.creationBon Then
                    CreateArticles(row, col)
                    fgDetail.Item(row, col) = 0
                End If
                If Not fgDetail.Item(row, col) Is Nothing Then
                    fgDetail.Item(row, col) = CDec(fgDetail.Item(row, col)) + qtt
                    ProcessCellChange(row, col)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the stored template quantities to the current line, one size column at a time. The size
    ''' id is taken from the column caption in row 0, and the procedure returns that size's quantity
    ''' through its output parameter. Runs only when a single cell is selected.
    ''' </summary>
    Private Sub UseLigneType(ByVal idLigneType As Integer)
        If fgDetail.Selection.IsSingleCell Then
            Using l As New Syvoza.slConnect.cProcExec("GetLigneTypeDetail")
                l.AddParam("idLigneType", idLigneType)

                l.AddParam("idTaille", 0)
                l.AddParam("qtt", 0, ParameterDirection.Output)

                For i = fixedCols To fgDetail.Cols.Count - 1
                    l.ChangeParamValue("idTaille", Me.slTail.GetIdFromName(CStr(fgDetail.Item(0, i))))
                    l.Exec()
                    UseLigneTypeValue(fgDetail.Row, i, l.DecParamValue("qtt"))
                Next

                RecalculateTotal()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Lists the template menu entries, lets the user pick one, and then removes it from both the
    ''' menu and the database. Delete is disabled once the separator is the first menu item again.
    ''' </summary>
    Private Sub DeleteLigneType()
        Dim i As Integer = 0
        Dim lst As New List(Of ListItem)
        While ctxMenuLigneType.Items(i).Name <> ToolStripSeparator2.Name
            lst.Add(New ListItem(ctxMenuLigneType.Items(i).Text, CInt(ctxMenuLigneType.Items(i).Name)))
            i += 1
        End While

        Using fl As New frmList
            If fl.ShowDialog(My.Resources.TxtSelectionDeLaLigneTypeAEffacer, lst) = Windows.Forms.DialogResult.OK Then
                Dim idLigneType As Integer = CInt(fl.ResultValue)
                i = 0
                While ctxMenuLigneType.Items(i).Name <> ToolStripSeparator2.Name
                    If CInt(ctxMenuLigneType.Items(i).Name) = idLigneType Then
                        ctxMenuLigneType.Items.RemoveAt(i)
                        SqlUtils.ExecSimpleProc("DeleteLigneType", "id", idLigneType)
                        Exit While
                    End If
                    i += 1
                End While
                If ctxMenuLigneType.Items(0).Name = ToolStripSeparator2.Name Then
                    EffacerToolStripMenuItem.Enabled = False
                End If
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Saves the current line as a new template for the current size grid. A returned id of 0 means
    ''' the name already exists for this grid, and nothing more is saved. Each size column's value
    ''' is stored by size id; an empty cell converts to 0 through CDec.
    ''' </summary>
    Private Sub SaveLigneType()
        Dim lgName As String = cTools.GetInput(My.Resources.TxtNomDeLaLigneType, 32)
        If Not lgName Is Nothing Then 'Si Nothing, on annul
            Dim idLigneType As Integer
            Using addLT As New Syvoza.slConnect.cProcExec("AddLigneType")
                addLT.AddParam("idGrille", currentIdGri)
                addLT.AddParam("nom", lgName)
                addLT.AddParam("id", 0, ParameterDirection.Output)
                addLT.Exec()
                idLigneType = addLT.IntParamValue("id")
                If idLigneType = 0 Then ' Probleme d'insertion
                    SyvozaMessage.Show(My.Resources.TxtCeNomDeLigneTypeExisteDejaPourCetteGrille, My.Resources.TitleGestionDesLignesTypes)
                    Exit Sub
                End If
            End Using

            Using addLTDet As New Syvoza.slConnect.cProcExec("AddLigneTypeDetail")
                addLTDet.AddParam("idLigneType", idLigneType)
                addLTDet.AddParam("idTaille", 0)
                addLTDet.AddParam("qtt", 0)
                Dim i As Integer
                For i = fixedCols To fgDetail.Cols.Count - 1
                    addLTDet.ChangeParamValue("idTaille", slTail.GetIdFromName(CStr(fgDetail.Item(0, i))))
                    addLTDet.ChangeParamValue("qtt", CDec(fgDetail.Item(fgDetail.Row, i)))
                    addLTDet.Exec()
                Next
            End Using


            EffacerToolStripMenuItem.Enabled = True
            ctxMenuLigneType.Items.Insert(ctxMenuLigneType.Items.IndexOf(ToolStripSeparator2), New ToolStripButton(lgName, Nothing, AddressOf LigneTypeClick, CStr(idLigneType)))
        End If
    End Sub

    ''' <summary>
    ''' Multiplies each filled cell of the current line by a whole number the user enters, so a
    ''' coefficient of 4 turns 3 into 12. On a sub-total row the child cells are multiplied instead.
    ''' Values of 1 or less change nothing.
    ''' </summary>
    Protected Sub MultiplyLine()
        Dim val As Integer = 1
        If EnterInteger(My.Resources.EntrezLeCoefficientMultiplicateur, val) Then
            If val > 1 Then
                Dim j As Integer
                Dim i As Integer = fgDetail.Row
                For j = fixedCols To fgDetail.Cols.Count - 1
                    If isSubTotal(i) Then
                        Dim a As Integer = i + 1
                        While a < fgDetail.Rows.Count
                            If isSubTotal(a) Then Exit While
                            If Not fgDetail.Item(a, j) Is Nothing Then
                                fgDetail.Item(a, j) = CDec(fgDetail.Item(a, j)) * val
                                ProcessCellChange(a, j)
                            End If
                            a += 1
                        End While
                    Else
                        If Not fgDetail.Item(i, j) Is Nothing Then
                            fgDetail.Item(i, j) = CDec(fgDetail.Item(i, j)) * val
                            ProcessCellChange(i, j)
                        End If
                    End If
                Next
                RecalculateTotal()
            End If
        End If
    End Sub

    Protected Overridable Sub CheckNewLigneTypeAvailability(ByVal row As Integer)
    End Sub

    Private Sub pbLigneType_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pbLigneType.MouseClick
        ctxMenuLigneType.Show(pbLigneType, e.Location)
    End Sub

    Private Sub NouvelleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NouvelleToolStripMenuItem.Click
        SaveLigneType()
    End Sub

    Private Sub EffacerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EffacerToolStripMenuItem.Click
        DeleteLigneType()
    End Sub

    Private Sub LigneTypeClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UseLigneType(CInt(CType(sender, ToolStripButton).Name))
    End Sub

    Private Sub MultiplierToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MultiplierToolStripMenuItem.Click
        MultiplyLine()
    End Sub
#End Region

#Region "Copier/Coller LigneType"
    ''' <summary>
    ''' Last line copied through CopyLine, keyed by size id; used by PasteLine when the system
    ''' clipboard holds no tab-separated text.
    ''' </summary>
    Dim LigneTypeClipboard As New Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' Copies the current line both into LigneTypeClipboard and to the system clipboard as
    ''' tab-separated text. Empty cells become 0 in the dictionary and an empty field in the text.
    ''' </summary>
    Private Sub CopyLine()
        Dim i As Integer
        Dim sClipboard As String = ""
        LigneTypeClipboard.Clear()
        Clipboard.Clear()
        For i = fixedCols To fgDetail.Cols.Count - 1
            LigneTypeClipboard.Add(slTail.GetIdFromName(CStr(fgDetail.Item(0, i))), CDec(fgDetail.Item(fgDetail.Row, i)))
            sClipboard &= CStr(fgDetail.Item(fgDetail.Row, i)) & vbTab
        Next
        Clipboard.SetText(sClipboard)
        CollerToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Pastes tab-separated text starting at the current cell, one text line per grid row, adding
    ''' each number to the existing cell through UseLigneTypeValue. Empty fields still move to the
    ''' next column. A non-numeric field stops the paste, and values already added stay in place.
    ''' </summary>
    Private Sub PasteLine()
        If Clipboard.ContainsText AndAlso Clipboard.GetText.Contains(vbTab) Then
            Dim tab() As String = Clipboard.GetText.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer = fgDetail.Col
            Dim j As Integer = fgDetail.Row
            Dim ligne As String
            For Each ligne In tab
                Dim tab2() As String = ligne.Split(vbTab)
                Dim val As String
                Dim c As Integer = i
                For Each val In tab2
                    If val.Trim.Length <> 0 Then
                        If Not IsNumeric(val.Trim) Then 'Si la conversion echoue on sort immediatement de tout 
                            j = -1
                            Exit For
                        Else
                            ' Extra fields beyond the last grid column are dropped for that line.
                            If c = fgDetail.Cols.Count Then ' Si on a copié plus de colonnes que de taille dans la grille
                                Exit For
                            End If
                            UseLigneTypeValue(j, c, CDec(val.Trim))
                        End If
                    End If
                    c += 1
                Next
                If j = -1 Then
                    Exit For
                Else
                    ' After a sub-total row, the next text line goes to the next sub-total row,
                    ' skipping the children: pasting at row 2 with children 3 to 5 moves to row 6.
                    If isSubTotal(j) Then
                        ' On passe toutes les lignes de sous total
                        Dim a As Integer = j + 1
                        While a < fgDetail.Rows.Count
                            If isSubTotal(a) Then Exit While
                            a += 1
                        End While
                        j = a
                    Else
                        j += 1
                    End If
                    If j = fgDetail.Rows.Count Then Exit For
                End If
            Next
            RecalculateTotal()
        Else
            ' Without usable clipboard text, the in-memory copy is added column by column, matched
            ' by the size id of each column caption.
            If LigneTypeClipboard.Count <> 0 Then
                For i = fixedCols To fgDetail.Cols.Count - 1
                    UseLigneTypeValue(fgDetail.Row, i, LigneTypeClipboard.Item(slTail.GetIdFromName(CStr(fgDetail.Item(0, i)))))
                Next
                RecalculateTotal()
            End If
        End If

    End Sub

    Private Sub CopierToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopierToolStripMenuItem.Click
        CopyLine()
    End Sub

    Private Sub CollerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollerToolStripMenuItem.Click
        PasteLine()
    End Sub
#End Region

#Region "Totaux"
    ''' <summary>
    ''' Clears the contents of the total row, the total column and every sub-total row, from the
    ''' total column onward; the data cells are kept.
    ''' </summary>
    Protected Sub EmptyTotal()
        Me.fgDetail.GetCellRange(fixedRows - 1, fixedCols - 1, fixedRows - 1, Me.fgDetail.Cols.Count - 1).Clear(ClearFlags.Content)
        Me.fgDetail.GetCellRange(fixedRows - 1, fixedCols - 1, Me.fgDetail.Rows.Count - 1, fixedCols - 1).Clear(ClearFlags.Content)

        'Suppression de l'affichage de tous les sous total
        Dim i As Integer
        For i = fixedRows To Me.fgDetail.Rows.Count - 1
            If isSubTotal(i) Then
                Me.fgDetail.GetCellRange(i, fixedCols - 1, i, Me.fgDetail.Cols.Count - 1).Clear(ClearFlags.Content)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recalculates every data row total, every column total, the totals of the sub-total rows and
    ''' the grand total.
    ''' </summary>
    Protected Sub RecalculateTotal()
        Dim i, j As Integer
        If allowTotalDisplay Then
            For i = fixedRows To fgDetail.Rows.Count - 1
                If Not isSubTotal(i) Then
                    RecalculateTotalRow(i)
                End If
            Next

            For j = fixedCols To fgDetail.Cols.Count - 1
                RecalculateTotalCol(j, fixedRows, fgDetail.Rows.Count - 1, True)
            Next

            ' Done again for the last column without skipping, so the sub-total rows also get
            ' their row totals, once.
            RecalculateTotalCol(fgDetail.Cols.Count - 1, fixedRows, fgDetail.Rows.Count - 1, False)

            RecalculateGrandTotal()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes every sub-total cell from its children, without updating the row totals.
    ''' </summary>
    Protected Sub RecalculateSubTotalRows()
        Dim i, j As Integer
        For i = fixedRows To fgDetail.Rows.Count - 1
            If isSubTotal(i) Then
                For j = fixedCols To fgDetail.Cols.Count - 1
                    CalculateSTotRow(i, j, True)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the total column for every row below the fixed rows, sub-totals included, then
    ''' resizes the columns.
    ''' </summary>
    Protected Sub RecalculateFirstCol()
        Dim i As Integer
        For i = fixedRows To fgDetail.Rows.Count - 1
            RecalculateTotalRow(i)
        Next
        Me.fgDetail.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' The grand total is the row total of the column-total row. After it, at most one pending
    ''' notice is raised: a stock shortage takes precedence, and a pending cancelled-reference count
    ''' waits for a later call.
    ''' </summary>
    Private Sub RecalculateGrandTotal()
        If allowTotalDisplay Then
            RecalculateTotalRow(fixedRows - 1)
            Me.ResizeGrid()
            If missingStock <> 0 Then
                RaiseEvent NotEnoughStock(Me, New NotEnoughStockEventArgs(missingStock))
                missingStock = 0
            ElseIf canceledRef <> 0 Then
                RaiseEvent CanceledReferences(Me, New CanceledRefEventArgs(canceledRef))
                canceledRef = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates only the totals touched by a single edited cell: its row total, its column and
    ''' sub-total, and the grand total.
    ''' </summary>
    Private Sub RecalculateTotal(ByVal row As Integer, ByVal col As Integer)
        If allowTotalDisplay Then
            RecalculateTotalRow(row)
            RecalculateTotalCol(col, row)
            RecalculateGrandTotal()
        End If
    End Sub

    ''' <summary>
    ''' Writes the sum of the data cells into the row's total column; cells of 2, empty and 5 give
    ''' 7. A row with no filled cell gets an empty total. The zero style is applied only when the
    ''' control's Name is UcCTLStock1 and the sum is 0.
    ''' </summary>
    Private Sub RecalculateTotalRow(ByVal row As Integer)
        Dim i As Integer
        Dim tot As Double = 0
        Dim emptyRow As Boolean = True

        If allowTotalDisplay Then
            'Calcul du total de la ligne et remise a zero de la ligne si vide
            For i = fixedCols To fgDetail.Cols.Count - 1
                If Not Me.fgDetail.Item(row, i) Is Nothing Then
                    tot = tot + CDbl(fgDetail.Item(row, i))
                    emptyRow = False
                End If
            Next
            If emptyRow Then
                Me.fgDetail.Item(row, fixedCols - 1) = Nothing
            Else
                Me.fgDetail.Item(row, fixedCols - 1) = CV.CMoney(tot)
                If Name = "UcCTLStock1" And tot = 0 Then
                    Me.fgDetail.SetCellStyle(row, fixedCols - 1, styleCellZero)
                Else
                    Me.fgDetail.SetCellStyle(row, fixedCols - 1, styleCellNonZero)
                End If
            End If
        End If
    End Sub

    Protected Sub RecalculateTotalCol(ByVal col As Integer, ByVal topRow As Integer)
        RecalculateTotalCol(col, topRow, -1, False)
    End Sub

    ''' <summary>
    ''' Recomputes a column total. In tree mode only sub-total rows are summed, so detail values are
    ''' not counted twice: sub-totals of 4 and 6 give 10. The affected sub-totals are refreshed
    ''' first, either the parent of topRow alone when bottomRow is -1, or every sub-total in the
    ''' range plus topRow's parent.
    ''' </summary>
    Protected Sub RecalculateTotalCol(ByVal col As Integer, ByVal topRow As Integer, ByVal bottomRow As Integer, ByVal SkipSTotRow As Boolean)
        Dim i As Integer
        Dim tot As Double = 0
        Dim emptyCol As Boolean = True
        If allowTotalDisplay Then
            fgDetail.BeginUpdate()
            If isTree Then
                If bottomRow = -1 Then
                    ' On a selectionné 1 ligne dans un STOT
                    CalculateSTotRow(GetSTotRow(topRow), col)
                Else
                    ' Plage de ligne selectionné
                    If Not isSubTotal(topRow) Then
                        CalculateSTotRow(GetSTotRow(topRow), col)
                    End If
                    For i = topRow To bottomRow
                        If isSubTotal(i) Then
                            CalculateSTotRow(i, col, SkipSTotRow)
                        End If
                    Next
                End If
                ' Calcul du total de la colonne
                For i = fixedRows To fgDetail.Rows.Count - 1
                    If isSubTotal(i) Then
                        If Not Me.fgDetail.Item(i, col) Is Nothing Then
                            tot = tot + CDbl(fgDetail.Item(i, col))
                            emptyCol = False
                        End If
                    End If
                Next
            Else
                'Calcul du total de la colonne et remise a zero de la colonne si vide
                For i = fixedRows To fgDetail.Rows.Count - 1
                    If Not Me.fgDetail.Item(i, col) Is Nothing Then
                        tot = tot + CDbl(fgDetail.Item(i, col))
                        emptyCol = False
                    End If
                Next
            End If
            If emptyCol Then
                Me.fgDetail.Item(fixedRows - 1, col) = Nothing
            Else
                Me.fgDetail.Item(fixedRows - 1, col) = CV.CMoney(tot)
                If Name = "UcCTLStock1" And tot = 0 Then
                    Me.fgDetail.SetCellStyle(fixedRows - 1, col, styleCellZero)
                Else
                    Me.fgDetail.SetCellStyle(fixedRows - 1, col, styleCellNonZero)
                End If
            End If
            fgDetail.EndUpdate()
        End If
    End Sub

    Protected Sub CalculateSTotRow(ByVal row As Integer, ByVal col As Integer)
        CalculateSTotRow(row, col, False)
    End Sub

    ''' <summary>
    ''' Sets a sub-total cell to the sum of its children in that column, up to the next sub-total
    ''' row; it becomes empty when no child has a value. Unless skipTotalRow is set, the sub-total
    ''' row's own total is then updated.
    ''' </summary>
    Protected Sub CalculateSTotRow(ByVal row As Integer, ByVal col As Integer, ByVal skipTotalRow As Boolean)
        Dim i As Integer
        Dim tot As Double = 0
        Dim emptyCol As Boolean = True

        If allowTotalDisplay Then
            i = row + 1
            While i < fgDetail.Rows.Count
                If isSubTotal(i) Then Exit While
                'Calcul du sous total et remise a zero du sous total si vide
                If Not Me.fgDetail.Item(i, col) Is Nothing Then
                    tot = tot + CDbl(fgDetail.Item(i, col))
                    emptyCol = False
                End If
                i = i + 1
            End While
            If emptyCol Then
                Me.fgDetail.Item(row, col) = Nothing
            Else
                Me.fgDetail.Item(row, col) = CV.CMoney(tot)
                If Name = "UcCTLStock1" And tot = 0 Then
                    Me.fgDetail.SetCellStyle(row, col, styleCellZero)
                Else
                    Me.fgDetail.SetCellStyle(row, col, styleCellNonZero)
                End If
            End If
            If Not skipTotalRow Then
                RecalculateTotalRow(row)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the sum of a group's column without writing it, leaving out the child at row:
    ''' children of 2, 3 and 5 with the 3 left out give 7. Empty cells count as 0.
    ''' </summary>
    Protected Function ComputeSTotRow(ByVal stRow As Integer, ByVal col As Integer, ByVal row As Integer) As Decimal
        Dim i As Integer
        Dim tot As Decimal = 0
        For i = stRow + 1 To fgDetail.Rows.Count - 1
            If isSubTotal(i) Then Exit For
            If i <> row Then
                If Not Me.fgDetail.Item(i, col) Is Nothing Then
                    tot = tot + CDec(fgDetail.Item(i, col))
                End If
            End If

        Next
        Return tot
    End Function

    ''' <summary>
    ''' Walks up from row to the nearest sub-total row, the row itself included. Throws when none is
    ''' found, which happens for any row outside tree mode.
    ''' </summary>
    Protected Function GetSTotRow(ByVal row As Integer) As Integer
        Dim i As Integer
        For i = row To fixedRows Step -1
            If isSubTotal(i) Then Return i
        Next
        Dim e As New SyvozaException("Impossible de trouver le noeud parent!")
        e.AddParam("row", row)
        Throw e
    End Function

    Protected Function isSubTotal(ByVal row As Integer) As Boolean
        If fgDetail.Rows.Item(row).IsNode AndAlso fgDetail.Rows.Item(row).Node.Level = subTotalLevel Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Impression"
    ''' <summary>
    ''' Starts a print job: it switches the grid to print mode and creates the printer that
    ''' PrintModeleHeader and PrintControl use next.
    ''' </summary>
    Public Sub StartPrintDoc(ByVal printOpt As slCommun.defs.CPrintOpt)
        tr.TraceFunctionEntry(True)
        SetPrintMode(printOpt)

        'Création de la feuille d'impression
        cp = New CGridPrinter(printOption.orientation)
        cp.HideZeroOnPrint = True
        tr.TraceFunctionExit()
    End Sub
    ''' <summary>
    ''' Hides the grid while it is restyled for printing, so the user does not see the print layout.
    ''' </summary>
    Public Sub SetPrintMode(ByVal printOpt As slCommun.defs.CPrintOpt)
        printOption = printOpt
        printMode = True
        Me.fgDetail.Visible = False
        DefineStyles()
    End Sub

    Public Sub PrintControl(ByVal forcePreview As Boolean)
        PrintControl(Nothing, forcePreview)
    End Sub

    Public Sub PrintControl(ByVal currentPrinter As CGridPrinter)
        PrintControl(currentPrinter, False)
    End Sub

    ''' <summary>
    ''' Adds this control's grids to the print document, after raising PrintingCTLHeader so the host
    ''' can add its header. When a printer is passed in, it replaces cp. The document is only
    ''' launched here for a single CTL; otherwise the caller launches it once it holds everything.
    ''' </summary>
    Public Sub PrintControl(ByVal currentPrinter As CGridPrinter, ByVal forcePreview As Boolean)
        tr.TraceFunctionEntry(False)

        tr.TraceVar("singleCTL", printOption.singleCTL, TraceLevel.Verbose)

        If Not currentPrinter Is Nothing Then cp = currentPrinter
        RaiseEvent PrintingCTLHeader(Me, New PrintCTLHeaderEventArgs(cp))

        PrepareGrids()

        If printOption.singleCTL Then LaunchPrintDoc(forcePreview)

        tr.TraceFunctionExit()

    End Sub

    Public Sub LaunchPrintDoc(ByVal forcePreview As Boolean)
        tr.TraceFunctionEntry(False)

        ' A preview is shown when the workstation setting asks for one or when the caller forces
        ' it.
        cp.LaunchPrintDoc(printOption.docTitle, MyPoste.DispPrintPrev Or forcePreview, 1)

        Me.fgDetail.Visible = True

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Restores screen mode: it reloads the display styles, shows the grid again and drops the
    ''' print options and printer.
    ''' </summary>
    Public Sub EndPrintMode()
        tr.TraceFunctionEntry(False)

        printMode = False
        DefineStyles()
        printOption = Nothing
        Me.fgDetail.Visible = True
        cp = Nothing

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Puts the model header and the grids into the print document. With a side list there is one
    ''' table per list entry; without one, the grid is placed inside the header table.
    ''' </summary>
    Protected Overridable Function PrepareGrids() As Boolean
        tr.TraceFunctionEntry(False)

        If printOption.expandCTL Then
            ExpandControl(True)
        End If

        ' A non-zero count used as a Boolean means there is a side list.
        If nbElemCTL(Me.dataList) Then
            ' CTL multiples, on imprime chacune à la suite
            cp.AddElement(modelInfoTable)
            modelInfoTable = Nothing

            For i = 0 To ListSize - 1
                ' Changing the selected index goes through lbList_SelectedIndexChanged, which
                ' calls RefreshGrid, so the grid shows that entry's data before it is printed.
                lbList.SelectedIndex = i

                PrepareGrid()

                Dim ctlTable As C1.C1Preview.RenderTable = cp.PrepareCTLTable(CStr(lbList.SelectedItem))
                cp.AddTableGrid(ctlTable, 1, 0, fgDetail, CGridPrinter.PrintGridPosition.pgpNORMAL)
                cp.AddElement(ctlTable)
            Next
            cp.NewLine()

        Else
            ' Pas de CTL = tout sur une page
            PrepareGrid()

            ' i is the header's current row count; row i gets automatic height, row i + 1 spans
            ' every column and receives the grid, and neither may be separated by a page break.
            Dim i As Integer = modelInfoTable.Rows.Count
            modelInfoTable.Rows(i).Height = C1.C1Preview.Unit.Auto
            modelInfoTable.Rows(i).PageBreakBehavior = C1.C1Preview.PageBreakBehaviorEnum.NoBreakBeforeAfter
            modelInfoTable.Cells(i + 1, 0).SpanCols = modelInfoTable.Cols.Count
            modelInfoTable.Rows(i + 1).PageBreakBehavior = C1.C1Preview.PageBreakBehaviorEnum.NoBreakBeforeAfter

            cp.AddTableGrid(modelInfoTable, i + 1, 0, fgDetail, CGridPrinter.PrintGridPosition.pgpNORMAL)
            cp.AddElement(modelInfoTable)
            modelInfoTable = Nothing

        End If

        tr.TraceFunctionExit(True)
        Return True

    End Function

    ''' <summary>
    ''' Sets every grid style to a 9-point font and sizes the columns before the grid is copied into
    ''' the print document.
    ''' </summary>
    Private Sub PrepareGrid()
        'Variables pour l'impression
        printFont = 9
        SetFont(printFont)

        Me.fgDetail.AutoSizeCols()
    End Sub

    Public Overridable Sub PrintModeleHeader(ByVal idMod As Integer)
        PrintModeleHeader(idMod, Nothing, Nothing)
    End Sub

    Public Overridable Sub PrintModeleHeader(ByVal idMod As Integer, ByVal hideFourn As Boolean)
        PrintModeleHeader(idMod, Nothing, Nothing, hideFourn)
    End Sub

    Public Overridable Sub PrintModeleHeader(ByVal idMod As Integer, ByVal couleur As String, ByVal longueur As String)
        PrintModeleHeader(idMod, couleur, longueur, False)
    End Sub

    ''' <summary>
    ''' Loads the model's information and builds the header table with cp, so StartPrintDoc must
    ''' have run first. The supplier is left out when hideFourn is set or when the supplier may not
    ''' be shown, and the image is included only when the workstation prints images.
    ''' </summary>
    Private Sub PrintModeleHeader(ByVal idMod As Integer, ByVal couleur As String, ByVal longueur As String, ByVal hideFourn As Boolean)

        Dim img As String = Nothing
        slCommun.defs.gModInfo.Model = idMod
        If MyPoste.PrintImages Then
            img = slCommun.defs.gModInfo.ModelImageFileName
        End If
        If hideFourn OrElse Not slCommun.Utils.CanShowFourn() Then
            modelInfoTable = cp.PrepareModelHeader(Nothing, _
                            slCommun.defs.gModInfo.ModelCat, _
                            slCommun.defs.gModInfo.ModelSCat, _
                            slCommun.defs.gModInfo.ModelName, couleur, longueur, img)
        Else
            modelInfoTable = cp.PrepareModelHeader(slCommun.defs.gModInfo.ModelFourn, _
                            slCommun.defs.gModInfo.ModelCat, _
                            slCommun.defs.gModInfo.ModelSCat, _
                            slCommun.defs.gModInfo.ModelName, couleur, longueur, img)
        End If
    End Sub
#End Region

#Region "Evénements de la grille"
    Protected Overridable Sub HandleDoubleClick(ByVal row As Integer, ByVal col As Integer)
    End Sub

    ''' <summary>
    ''' Ctrl+C and Ctrl+V copy and paste the current line. Enter on a data cell that cannot be
    ''' edited acts like a double-click, and the selection is put back afterwards.
    ''' </summary>
    Private Sub fgDetail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles fgDetail.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.C
                    CopyLine()
                Case Keys.V
                    PasteLine()
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            If Not fgDetail.AllowEditing Or Not fgDetail.Cols.Item(fgDetail.Col).AllowEditing Then
                If fgDetail.Row >= fixedRows AndAlso fgDetail.Col >= fixedCols Then
                    Dim colsel As Integer = fgDetail.Col
                    Dim rowsel As Integer = fgDetail.Row
                    HandleDoubleClick(fgDetail.Row, fgDetail.Col)
                    fgDetail.Select(rowsel, colsel)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty cells cannot be edited in read-only mode; every other edit sets the editing flag.
    ''' </summary>
    Private Sub fgDetail_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgDetail.StartEdit
        If fgDetail.Item(e.Row, e.Col) Is Nothing And Me.modeVisu = ModeVisualisation.lectureSeule Then
            e.Cancel = True
        Else
            editing = True
        End If
    End Sub

    ''' <summary>
    ''' Handles an edit that starts on an empty cell. In retroactive mode a single cell is refused,
    ''' while a multi-cell edit is let through and flagged so AfterEdit can empty that first cell
    ''' again. In creationBon mode the article is created before the value is accepted.
    ''' </summary>
    Private Sub fgDetail_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgDetail.ValidateEdit
        If fgDetail.Item(e.Row, e.Col) Is Nothing Then
            Select Case Me.modeVisu
                Case ModeVisualisation.saisieRetroactive
                    If fgDetail.Selection.IsSingleCell Then
                        e.Cancel = True
                    Else
                        cancelFirstCellEdit = True
                    End If
                Case ModeVisualisation.creationBon
                    CreateArticles(e.Row, e.Col)
            End Select
        End If
    End Sub

    Private Sub fgDetail_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgDetail.AfterEdit
        RaiseEvent AfterEdit(Me, Nothing)
        ' The typed value is kept, and the empty first cell is restored before the selection is
        ' filled. SetSelectionValue skips empty cells outside creationBon mode, so that cell stays
        ' empty.
        If cancelFirstCellEdit Then
            'Permet d'eviter un msg d'erreur sur la première case d'un multiple sur saisie retroactive 
            Dim tempVal As Double = CDbl(Me.fgDetail.Item(e.Row, e.Col))
            Me.fgDetail.Item(e.Row, e.Col) = Nothing
            cancelFirstCellEdit = False
            SetSelectionValue(tempVal)
        Else
            SetSelectionValue(CDbl(fgDetail.Item(e.Row, e.Col)))
        End If
        Me.ResizeGrid()
        RefreshInfoPanel(e.Row, e.Col)
    End Sub

    Private Sub fgDetail_LeaveEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgDetail.LeaveEdit
        editing = False
    End Sub

    ''' <summary>
    ''' Only double-clicks on data cells are passed to HandleDoubleClick; titles and totals are
    ''' ignored.
    ''' </summary>
    Private Sub fgDetail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgDetail.DoubleClick
        If fgDetail.Row >= fixedRows And fgDetail.Col >= fixedCols Then
            HandleDoubleClick(fgDetail.Row, fgDetail.Col)
        End If
    End Sub

    ''' <summary>
    ''' Raises the info events that match the new selection: one cell, one whole row shown through
    ''' its row label, one whole column shown through its column label, or a block shown as the list
    ''' entry. Nothing happens during a refresh, while the control is hidden, or in print mode.
    ''' </summary>
    Private Sub fgDetail_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgDetail.AfterSelChange
        If refreshing OrElse Not Me.Visible OrElse printMode Then Exit Sub

        If e.NewRange.IsSingleCell Then
            Me.ChangeSingleCellSelection(e.NewRange.r1, e.NewRange.c1)
        ElseIf e.NewRange.BottomRow = e.NewRange.TopRow Then
            RefreshInfoPanel(e.NewRange.BottomRow, 0)
        ElseIf e.NewRange.RightCol = e.NewRange.LeftCol Then
            RefreshInfoPanel(0, e.NewRange.RightCol)
        Else
            RefreshInfoPanel(0, 0)
        End If

        If e.NewRange.IsSingleCell Then Exit Sub

        If fgDetail.AllowEditing Then
            Me.ChangeFocusColor(True)
        Else
            Me.ChangeFocusColor(False)
        End If
    End Sub

    ''' <summary>
    ''' Refuses any selection that reaches into the title or total rows or columns.
    ''' </summary>
    Private Sub fgDetail_BeforeSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgDetail.BeforeSelChange
        If e.NewRange.TopRow <= fixedRows - 1 Or e.NewRange.LeftCol <= fixedCols - 1 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub lbList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbList.SelectedIndexChanged
        If Not initializingList Then
            ChangeListSelection()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the grid for the newly selected list entry, then refreshes the info panel and focus
    ''' colour for the current cell.
    ''' </summary>
    Private Sub ChangeListSelection()
        Me.RefreshGrid()
        Me.ChangeSingleCellSelection(fgDetail.Row, fgDetail.Col)
    End Sub

    Private Sub pbExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbExpand.Click
        Me.ExpandControl(True)
    End Sub

    Private Sub pbShorten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbShorten.Click
        Me.ExpandControl(False)
    End Sub

#End Region


End Class
