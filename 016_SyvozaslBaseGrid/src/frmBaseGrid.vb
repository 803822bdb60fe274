' Provides a base dialog that shows search results in a C1FlexGrid and prints, saves, mails or
' exports them, with derived forms supplying the data through overridable hooks. ShowDialog sets
' things up in a fixed order: InitializeDialog, menu and status bar setup, PrepareGrid (columns
' built from ColList), then PostInitializeDialog, with an optional automatic search or print
' before the form is shown. ProcessStartSearch runs FillGrid on a worker thread while the UI
' thread pumps messages and animates a status window, then numbers ranks, adds the grand total,
' sorts and restores the cursor. The shared bounds firstDataRow, lastDataRow and totalRow (-1 when
' empty) describe where data and the total row sit, and every iterator, check helper and total
' routine reads them. Print, PDF, mail and export all wrap their output between
' PrepareGridForPrint and EndProcessPrintGrid, which undo each other.
Option Explicit On

Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmBaseGrid

    ''' <summary>
    ''' Holds three grid column indices: ComputeTotal writes into colAvg of the total row the sum in
    ''' colNum divided by the sum in colDen, so the total shows a ratio of totals rather than a sum
    ''' of per-row ratios.
    ''' </summary>
    Private Class AverageDef
        Public colAvg As Integer
        Public colNum As Integer
        Public colDen As Integer

        Public Sub New(ByVal avg As Integer, ByVal num As Integer, ByVal den As Integer)
            colAvg = avg
            colNum = num
            colDen = den
        End Sub
    End Class

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

    ''' <summary>
    ''' Result of DisplaySaveOptionDialog. ContinuePrint makes SavePdfGrid and EmailGrid build the
    ''' document, and Cancel makes them return. PrintReady matches neither case, so the build is
    ''' skipped and cp is used as it stands; it must already be set when that value is returned.
    ''' </summary>
    Protected Enum SaveOptionResult
        ContinuePrint
        PrintReady
        Cancel
    End Enum

    ''' <summary>
    ''' These four settings are copied onto fgResult by PrepareGrid, so derived forms must set them
    ''' before PrepareGrid runs, for example in InitializeDialog.
    ''' </summary>
    Protected fgAllowSorting As C1.Win.C1FlexGrid.AllowSortingEnum = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
    Protected fgAllowEdit As Boolean
    Protected fgAllowGrouping As Boolean
    Protected fgAllowTreeZoom As Boolean

    ''' <summary>
    ''' When True, PrepareGrid calls SetupSubTotal, each search calls ComputeTotal, and the data
    ''' bounds are shifted around the total row.
    ''' </summary>
    Protected hasTotalRow As Boolean = True
    ''' <summary>
    ''' Number of header rows. PrepareGrid inserts rows until the grid has this many fixed rows, and
    ''' the first data row is set to this index.
    ''' </summary>
    Protected fixedRows As Integer = 1
    Protected frozenCols As Integer
    ''' <summary>
    ''' -1 disables the rank column; otherwise UpdateRankColumn numbers the data rows 1..n in it
    ''' after each fill and sort.
    ''' </summary>
    Protected rankCol As Integer = -1
    Protected totalLabelCol As Integer = -1
    ''' <summary>
    ''' totalRow, firstDataRow and lastDataRow are inclusive grid row indices, all -1 while the grid
    ''' holds no data, so loops over them run only when dataRows is nonzero.
    ''' </summary>
    Protected totalRow As Integer = -1
    Protected firstDataRow As Integer = -1
    Protected lastDataRow As Integer = -1
    ''' <summary>
    ''' When firstSortCol is not -1, ProcessStartSearch sorts the data rows over columns
    ''' firstSortCol..lastSortCol in ascending order after each fill.
    ''' </summary>
    Protected firstSortCol As Integer = -1
    Protected lastSortCol As Integer = -1
    ''' <summary>
    ''' When False, CleanGrid leaves the existing rows in place, so the next FillGrid adds to them
    ''' instead of replacing them.
    ''' </summary>
    Protected clearGridOnFill As Boolean = True
    Protected currentSortCol As Integer
    Protected currentSortOrder As C1.Win.C1FlexGrid.SortFlags = C1.Win.C1FlexGrid.SortFlags.Ascending

    ''' <summary>
    ''' When False, RowColChange no longer calls ChangeRowColPosition, but ChangeRowPosition still
    ''' runs on a real row change.
    ''' </summary>
    Protected handleRowColChange As Boolean = True
    Protected showSort As Boolean = True
    Protected hideStatusBar As Boolean = False
    Protected canSaveRequest As Boolean

    ''' <summary>
    ''' modelCol is the column whose value is passed to the image viewer; -1 hides the image menus.
    ''' selectionCol is the checkbox column read by the check helpers and is set by the ColList
    ''' setter.
    ''' </summary>
    Protected modelCol As Integer = -1
    Protected selectionCol As Integer = -1

    Private _colList As List(Of cGridColDesc)
    ''' <summary>
    ''' Grid column i is built from ColList(i) by PrepareGrid, and PrepareGridForPrint,
    ''' EndProcessPrintGrid and BeforeSort index ColList with grid column numbers, so the list must
    ''' stay in grid column order.
    ''' </summary>
    Protected Property ColList As List(Of cGridColDesc)
        Get
            Return _colList
        End Get

        Set(value As List(Of cGridColDesc))
            Dim selCol As cGridColDesc

            _colList = value
            ' The first descriptor of type SelectColumn gives selectionCol. If none is found,
            ' selectionCol keeps its earlier value (-1 at start). The value must not be Nothing,
            ' since FirstOrDefault is called on it.
            selCol = ColList.FirstOrDefault(Function(x) x.ColType = cGridColDesc.gridColType.SelectColumn)
            If selCol IsNot Nothing Then selectionCol = _colList.IndexOf(selCol)
        End Set
    End Property

    ''' <summary>
    ''' Created in ShowDialog before any search can start; its CancelPressed event is routed to
    ''' CancelSearch.
    ''' </summary>
    Protected WithEvents frmSearchStatus As frmStatus

    ''' <summary>
    ''' Data row count, set from FillGrid's return value and kept in step by AddRow, InsertRow and
    ''' DeleteRow. Several methods test it directly as a Boolean, where any nonzero count counts as
    ''' True.
    ''' </summary>
    Protected dataRows As Integer
    Private ffb As FlexFreezeBottom
    Private isTree As Boolean

    ''' <summary>
    ''' Grid column indices whose descriptor has HasTotal. PrepareGrid rebuilds the list and
    ''' RefreshTotal sums each of them.
    ''' </summary>
    Private totalCols As List(Of Integer) = New List(Of Integer)()
    ''' <summary>
    ''' AverageDef entries added by AddAverageCol and applied to the total row at the end of
    ''' ComputeTotal.
    ''' </summary>
    Private averageCols As ArrayList = New ArrayList()

    ''' <summary>
    ''' Stays True until PrepareGrid has finished in ShowDialog, so the image-window toggle changed
    ''' during setup only records its state.
    ''' </summary>
    Protected initializingForm As Boolean = True
    Protected searchingMode As Boolean
    ''' <summary>
    ''' Disabled means interactive use. Any other value makes ShowDialog print straight away and
    ''' return Abort without showing the form.
    ''' </summary>
    Public PrintMode As defs.AutoPrintMode = defs.AutoPrintMode.Disabled
    Private _autoSearchMode As Boolean = False

    Private _outputFile As String
    ''' <summary>
    ''' Fichier de sortie lorsque l'impression est demandé sans utilisation d'une imprimante
    ''' </summary>
    ''' <value></value>
    ''' <returns>Un nom de fichier unique dans le répertoire de temp</returns>
    ''' <remarks>Le nom est fixé lors de la première lecture et ne peut pas être changé par la suite
    ''' </remarks>
    <ComponentModel.Browsable(False)> _
    Public Property OutputFile() As String
        Get
            ' The name is fixed at first read. GetTempFileName creates a temporary file, which is
            ' deleted at once, and ".pdf" is appended to its name, so the PDF path is unique but
            ' is a different file from the one created.
            If _outputFile Is Nothing Then
                Dim tempName As String = My.Computer.FileSystem.GetTempFileName()
                My.Computer.FileSystem.DeleteFile(tempName)
                _outputFile = tempName & ".pdf"
            End If
            Return _outputFile
        End Get
        Set(value As String)
            _outputFile = value
        End Set
    End Property

    ''' <summary>
    ''' Copy count passed to LaunchPrintDoc in Disabled mode without forced preview and in Printer
    ''' mode; a forced preview prints a single copy.
    ''' </summary>
    Private _nbrPrint As Integer = 1
    <ComponentModel.Browsable(False)> _
    Public Property NbrPrint() As Integer
        Get
            Return _nbrPrint
        End Get
        Set(value As Integer)
            _nbrPrint = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the grid cursor row is negative, that is when no row is current.
    ''' </summary>
    Public ReadOnly Property SelectedRow() As C1.Win.C1FlexGrid.Row
        Get
            If fgResult.Row >= 0 Then
                Return fgResult.Rows(fgResult.Row)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' PrintExtendedReportHeader adds each table to the document and then sets it to Nothing, so
    ''' each is printed once and must be built again before the next print; PrepareHeaders runs just
    ''' before for that.
    ''' </summary>
    Protected headerTable As C1.C1Preview.RenderTable
    Protected filterTable As C1.C1Preview.RenderTable

    ''' <summary>
    ''' Orientation is reset to landscape at the start of each print, PDF save and mail, and
    ''' docTitle is used as the document title for print and mail.
    ''' </summary>
    Protected printOptions As slCommun.defs.CPrintOpt = New slCommun.defs.CPrintOpt()
    ''' <summary>
    ''' printingMode is True from the start of a print, save or mail until InternalEndPrintGrid.
    ''' printingDetail is set by the detail commands and read by PostPrintGrid. skipGridPrint leaves
    ''' the grid itself out of the document.
    ''' </summary>
    Protected printAgain As Boolean
    Protected printingMode As Boolean
    Protected supportPrintingDetail As Boolean
    Protected printingDetail As Boolean
    Protected skipGridPrint As Boolean

    ''' <summary>
    ''' The worker thread writes FillGrid's result into _fillGridResult, and the UI thread reads it
    ''' only after the thread has ended.
    ''' </summary>
    Private fillThread As System.Threading.Thread
    Private _fillGridResult As Integer
    ''' <summary>
    ''' Reset at the start of every search and set by CancelSearch, so overrides such as
    ''' PostProcessSearch can tell a cancelled search from an empty one.
    ''' </summary>
    Protected canceledSearch As Boolean

    ''' <summary>
    ''' Boolean-to-image maps for image columns: the check map shows a check for True and nothing
    ''' for False, and the error map shows a cross for False and nothing for True.
    ''' </summary>
    Private ReadOnly imageMapCheck As Hashtable = New Hashtable()
    Private ReadOnly imageMapError As Hashtable = New Hashtable()
    Private penImage As Bitmap
    ''' <summary>
    ''' Position of the bouncing progress bar. While it is 0 or more, the wait loop in
    ''' ProcessStartSearch animates it; EndDatabaseSearch sets it to -1 to stop the animation.
    ''' </summary>
    Private progress As Integer
    ''' <summary>
    ''' Set by EnableActionButtons; while False, Enter and double-click do not start ZoomGrid.
    ''' </summary>
    Private enableGridActions As Boolean

    Protected allowGridExport As Boolean = True

    Protected cp As CGridPrinter
    Protected forcePrintPreview As Boolean = False

#Region "Search feature"
    ''' <summary>
    ''' Activation de la recherche automatique
    ''' </summary>
    ''' <remarks>
    ''' Si c'est le cas, le formulaire lance immédiatement la recherche puis la recherche est lancée dès 
    ''' l'affichage.  Une fois la recherche terminée, l'affichage du résultat se fait normalement, puis avec l'option 
    ''' d'impression, l'impression est lancée automatiquement et le formulaire est fermé après impression.
    ''' <para>La recherche automatique se fait avec PrintMode désactivé,  si PrintMode = Disabled, alors on affiche 
    ''' l'impression et si l'on sort du formulaire, alors le formulaire est fermé, sinon celui-ci reste ouvert</para>
    ''' </remarks>
    <ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("Lancement automatique d'une recherche"), _
    ComponentModel.Browsable(True)> _
    Public Overridable Property AutoSearch() As Boolean
        Get
            Return _autoSearchMode
        End Get
        Set(ByVal value As Boolean)
            _autoSearchMode = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the mode also recomputes the data bounds from the current grid. Example with
    ''' fixedRows 1, 10 grid rows and a total row: BelowData gives data rows 1..8 and total row 9,
    ''' while the other position gives total row 1 and data rows 2..9.
    ''' </summary>
    Protected Property isTreeMode As Boolean
        Get
            Return isTree
        End Get
        Set(ByVal value As Boolean)
            isTree = value
            ' With no data all bounds go to -1, so the iterators and loops below do nothing.
            If dataRows = 0 Then
                firstDataRow = -1
                lastDataRow = -1
                totalRow = -1
                Return
            End If
            If fgResult.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData Then
                firstDataRow = fixedRows
                If hasTotalRow Then
                    totalRow = fgResult.Rows.Count - 1
                    lastDataRow = fgResult.Rows.Count - 2
                Else
                    totalRow = -1
                    lastDataRow = fgResult.Rows.Count - 1
                End If
            Else
                If hasTotalRow Then
                    firstDataRow = fixedRows + 1
                    ' With totals above the data, the grand total is the first row after the fixed
                    ' rows, and data starts one row lower.
                    totalRow = fgResult.Rows.Fixed
                Else
                    totalRow = -1
                End If
                lastDataRow = fgResult.Rows.Count - 1
            End If
        End Set
    End Property

    Protected ReadOnly Property AutoPrint() As Boolean
        Get
            Return (PrintMode <> defs.AutoPrintMode.Disabled)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The two image maps are filled here once, and PrepareGrid assigns them to the image columns.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        tr.TraceTimer = True
        imageMapCheck.Add(False, Nothing)
        imageMapCheck.Add(True, My.Resources.check_16)
        imageMapError.Add(True, Nothing)
        imageMapError.Add(False, My.Resources.Cross_16)
    End Sub

    ''' <summary>
    ''' Shadows, so this version runs only when called through a reference typed as this form or a
    ''' derived one. Derived forms set ColList and the other grid settings in InitializeDialog,
    ''' because PrepareGrid follows it.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        tr.TraceFunctionEntry(False)
        Cursor.Current = Cursors.WaitCursor
        InitializeDialog()
        ' Loaded before PrepareGrid, whose ShowPen calls put this image on the header of editable
        ' columns.
        penImage = My.Resources.Pen_16
        Me.frmSearchStatus = New frmStatus()
        frmSearchStatus.ShowProgress = True
        frmSearchStatus.CenterParent = True
        frmSearchStatus.AllowCancel = True
        Me.InitializeMenu()
        Me.InitializeStatusBar()
        PrepareGrid()
        initializingForm = False
        PostInitializeDialog()
        ' ProcessStartSearch returns False only when PostProcessSearch rejects the result; the
        ' form then closes with Abort without being shown. Auto print runs whether or not an auto
        ' search ran, and also returns Abort.
        If AutoSearch AndAlso ProcessStartSearch() = False Then
            Return Windows.Forms.DialogResult.Abort
        ElseIf AutoPrint Then
            ProcessPrintGrid()
            Return Windows.Forms.DialogResult.Abort
        End If
        Cursor.Current = Cursors.Default
        tr.TraceFunctionExit()
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Applique le style visuel d'init et reprend l'enchainement par code
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetVisualStyle()
        MyBase.SetVisualStyle()

        'Les statusBar n'inhérent pas le style ???
        C1StatusBar1.VisualStyle = VisualStyle

        ' The status bar gets the form's style explicitly, and the grid gets its style through the
        ' shared helper.
        Syvoza.slCommun.Utils.SetGridVisualStyle(Me.fgResult)
    End Sub

    ''' <summary>
    ''' Default setup of print options. It runs first in ShowDialog, before the menus and the grid
    ''' are built.
    ''' </summary>
    Protected Overridable Sub InitializeDialog()
        printOptions.orientation = slCommun.defs.EPrintMode.landscape
        printOptions.docTitle = My.Resources.TxtImpression
    End Sub

    ''' <summary>
    ''' Runs after the menus, the status bar and the grid are built, so custom menus added here with
    ''' AddCustomMenu are not hidden again by InitializeMenu.
    ''' </summary>
    Protected Overridable Sub PostInitializeDialog()
    End Sub

    ''' <summary>
    ''' Runs from the form's Load event, which is raised inside MyBase.ShowDialog after
    ''' PostInitializeDialog.
    ''' </summary>
    Protected Overridable Sub LoadDialog()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid layout from ColList: all columns are dropped, one column is added per
    ''' descriptor in list order, total and image columns are recorded, and the header is expanded
    ''' to fixedRows rows.
    ''' </summary>
    Protected Overridable Sub PrepareGrid()
        'pour une nouvelle recherche
        With fgResult
            .AllowEditing = fgAllowEdit
            .AllowSorting = fgAllowSorting
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
            If showSort Then
                .ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.Above
            Else
                .ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
            End If
            ' Only one row is kept, and the descriptors' columns are added to it before the other
            ' header rows are inserted.
            .Cols.Count = 0
            .Cols.Frozen = frozenCols
            .Rows.Count = 1
            totalCols.Clear()

            .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row

            For Each colDesc As cGridColDesc In ColList
                With .Cols.Add()
                    .Caption = colDesc.Caption
                    ' The column name is the caption, so RealIndex, which looks columns up by the
                    ' descriptor's Name, finds a column only where that Name matches a caption set
                    ' here.
                    .Name = colDesc.Caption
                    .DataType = colDesc.DataType
                    .Format = colDesc.Format
                    .Visible = colDesc.Visible
                    .AllowEditing = colDesc.AllowEdit
                    ' A zero TextAlign leaves the grid's own alignment for that column.
                    If colDesc.TextAlign <> 0 Then .TextAlign = colDesc.TextAlign
                    .AllowSorting = colDesc.AllowSorting
                    If colDesc.HasTotal Then totalCols.Add(.Index)
                    ' The pen marks editable columns in the header; the checkbox column is left
                    ' unmarked even when editable.
                    If Me.fgAllowEdit AndAlso colDesc.AllowEdit AndAlso colDesc.ColType <> cGridColDesc.gridColType.SelectColumn Then
                        Me.ShowPen(.Index)
                    End If

                    If colDesc.ColType = slCommun.cGridColDesc.gridColType.ImageMapCheck Then
                        .ImageMap = Me.imageMapCheck
                        .ImageAndText = False
                        .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
                    End If

                    If colDesc.ColType = slCommun.cGridColDesc.gridColType.ImageMapError Then
                        .ImageMap = Me.imageMapError
                        .ImageAndText = False
                        .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
                    End If

                End With
            Next
            ' Inserting at index 0 pushes the row that holds the captions and pen images down, so
            ' it becomes the last fixed row. With fixedRows 3 the loop inserts two rows; with 1 it
            ' inserts none.
            For i As Integer = 2 To Me.fixedRows
                .Rows.Insert(0)
            Next
            .Rows.Fixed = Me.fixedRows
            If Me.totalLabelCol <> -1 Then
                ' Sets the column that shows the outline tree.
                fgResult.Tree.Column = Me.totalLabelCol
            End If
        End With
        If hasTotalRow = True Then
            SetupSubTotal()
        End If
        ' When the keep-width toggle is pressed, column widths stay as loaded by LoadDialogOptions
        ' instead of being resized to content.
        If Me.cmd_keep_col_width.Pressed = False Then Me.fgResult.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Affichage ou non de la toolbar liée à la grid (pour accepter ou non les exports et les impress
    ''' </summary>
    ''' <remarks>Les menus liés à l'image ne sont ni traités, ni affichés</remarks>
    Protected Overridable Sub EnableActionButtons(ByVal enable As Boolean)
        ' The print button stays disabled whatever enable says when there is no station
        ' configuration, or when preview is off and no printer is installed; enableGridActions
        ' still follows enable.
        If slBase.defs.MyPoste Is Nothing OrElse (slBase.defs.MyPoste.DispPrintPrev = False AndAlso slCommun.Utils.HasPrinterInstalled = False) Then
            Me.btPrint.Enabled = False
        Else
            Me.btPrint.Enabled = enable
        End If

        Me.enableGridActions = enable
    End Sub

#Region "Modif d'une grid"
    ''' <summary>
    ''' A second definition for the same target column is ignored, so the first one added is kept.
    ''' </summary>
    Protected Sub AddAverageCol(ByVal colAvg As Integer, ByVal colNum As Integer, ByVal colDen As Integer)
        If Not averageCols.Cast(Of AverageDef)().Any(Function(x) x.colAvg = colAvg) Then
            averageCols.Add(New AverageDef(colAvg, colNum, colDen))
        End If
    End Sub

    Protected Sub CleanAverageCols()
        averageCols.Clear()
    End Sub

    Protected Overridable Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
    End Sub

    'permet de remonter par retour de fonction et de controler la reaction : éviter une resaisie noCDR après abandon
    Private inZoomGrid As Boolean
    ''' <summary>
    ''' inZoomGrid makes a second Enter or double-click ignored while ZoomGrid is still running.
    ''' Nothing happens with an empty grid or while grid actions are disabled.
    ''' </summary>
    Private Sub StartZoomGrid()
        If Me.inZoomGrid Then
            Return
        End If
        If dataRows = 0 OrElse Me.enableGridActions = False Then
            Return
        End If
        If Me.isTreeMode Then
            ' In tree mode, subtotal node rows are passed to ZoomGrid only when fgAllowTreeZoom is
            ' set. The row used is RowSel, the end of the selection.
            If fgResult.Rows(fgResult.RowSel).IsNode And Me.fgAllowTreeZoom = False Then
                Return
            End If
        End If
        Cursor.Current = Cursors.WaitCursor
        Me.inZoomGrid = True
        ZoomGrid(Me.fgResult.Rows(fgResult.RowSel))
        Me.inZoomGrid = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes 1, 2, 3... down the data rows in their current display order; it runs after each fill
    ''' and each sort, so the rank follows the visible order. Example with the total above: data
    ''' rows 2..5 get ranks 1..4.
    ''' </summary>
    Protected Sub UpdateRankColumn()
        Dim rank As Integer = 1
        For r As Integer = firstDataRow To lastDataRow
            fgResult.Item(r, Me.rankCol) = rank
            rank += 1
        Next
    End Sub

    ''' <summary>
    ''' Maps a descriptor number to the grid column of the same name, which differs from the
    ''' descriptor number once columns have been moved.
    ''' </summary>
    Protected Function RealIndex(ByVal colDefNbr As Integer) As Integer
        Return Me.fgResult.Cols(Me.ColList(colDefNbr).Name).Index
    End Function

    ''' <summary>
    ''' A double-click on the header of the checkbox column toggles every row; on a read-only grid
    ''' or column it opens ZoomGrid; on an editable cell it is left to the grid editor.
    ''' </summary>
    Protected Overridable Sub DoubleClickGrid(ByVal r As Integer, ByVal c As Integer)
        If c = Me.selectionCol AndAlso r < Me.fixedRows Then
            CheckAllRows()
        ElseIf fgResult.AllowEditing = False OrElse fgResult.Cols(fgResult.Col).AllowEditing = False Then
            Me.StartZoomGrid()
        End If
    End Sub

    ''' <summary>
    ''' An editable cell that is not a tree node gets a heavy white focus box so it reads as an
    ''' input field. Otherwise the focus cell takes the highlight colours so the whole row looks
    ''' selected, with a light focus box only on editable grids.
    ''' </summary>
    Protected Overridable Sub ChangeRowColPosition()
        If fgResult.Col < 0 Then
            Return
        End If
        If fgResult.Cols(fgResult.Col).AllowEditing AndAlso Me.fgAllowEdit Then
            If Me.isTreeMode = False OrElse fgResult.Rows(fgResult.Row).IsNode = False Then
                fgResult.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
                fgResult.Styles.Focus.BackColor = Color.White
                fgResult.Styles.Focus.ForeColor = Color.Black
                Return
            End If
        End If
        fgResult.Styles.Focus.BackColor = fgResult.Styles.Highlight.BackColor
        fgResult.Styles.Focus.ForeColor = fgResult.Styles.Highlight.ForeColor
        If Me.fgAllowEdit Then
            fgResult.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
        Else
            fgResult.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        End If
    End Sub

    Protected Overridable Sub ChangeRowPosition()
        DisplayModelImage()
    End Sub

    ''' <summary>
    ''' Boolean columns can always start editing because they show checkboxes; other cells can be
    ''' edited only when they already hold a value.
    ''' </summary>
    Protected Overridable Function AllowStartEdit(ByVal r As Integer, ByVal c As Integer) As Boolean
        Return fgResult.Cols(c).DataType Is GetType(Boolean) OrElse fgResult.Item(r, c) IsNot Nothing
    End Function

    Protected Overridable Function ValidateEdit(ByVal r As Integer, ByVal c As Integer, ByVal cbState As C1.Win.C1FlexGrid.CheckEnum) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Adds a data row at the end and moves dataRows and lastDataRow up by one; on an empty grid
    ''' firstDataRow is set to fixedRows.
    ''' </summary>
    Protected Function AddRow() As C1.Win.C1FlexGrid.Row
        Dim added = fgResult.Rows.Add()
        dataRows += 1
        lastDataRow += 1
        If firstDataRow = -1 Then firstDataRow = fixedRows
        Return added
    End Function

    ''' <summary>
    ''' Inserts a data row at index r and moves dataRows and lastDataRow up by one, so r should lie
    ''' within the data range.
    ''' </summary>
    Protected Function InsertRow(ByVal r As Integer) As C1.Win.C1FlexGrid.Row
        Dim added = fgResult.Rows.Insert(r)
        dataRows += 1
        lastDataRow += 1
        If firstDataRow = -1 Then firstDataRow = fixedRows
        Return added
    End Function

    ''' <summary>
    ''' Removing the last data row sets both bounds back to -1.
    ''' </summary>
    Protected Sub DeleteRow(ByVal r As Integer)
        fgResult.Rows.Remove(r)
        dataRows -= 1
        lastDataRow -= 1
        If dataRows = 0 Then
            firstDataRow = -1
            lastDataRow = -1
        End If
    End Sub

    Protected Overridable Sub MouseEnterCell(ByVal row As Integer, ByVal col As Integer)
    End Sub

    ''' <summary>
    ''' Clears any tooltip that an override of MouseEnterCell has set on the grid.
    ''' </summary>
    Protected Overridable Sub MouseLeaveCell()
        tTip.SetToolTip(Me.fgResult, "")
    End Sub

    ''' <summary>
    ''' Iterator methods run lazily: rows are read from the grid when the result is enumerated, and
    ''' the upper bound is read once when the loop starts, so adding or removing rows during
    ''' enumeration shifts the indices.
    ''' </summary>
    Protected Iterator Function NodeRows() As IEnumerable(Of C1.Win.C1FlexGrid.Row)
        If dataRows = 0 Then
            Return
        End If
        For i As Integer = firstDataRow To lastDataRow
            If Me.fgResult.Rows(i).IsNode Then
                Yield Me.fgResult.Rows(i)
            End If
        Next
    End Function

    ''' <summary>
    ''' Leaf rows are the non-node rows between the data bounds, that is the detail lines in tree
    ''' mode.
    ''' </summary>
    Protected Iterator Function LeafRows() As IEnumerable(Of C1.Win.C1FlexGrid.Row)
        If dataRows = 0 Then
            Return
        End If
        For i As Integer = firstDataRow To lastDataRow
            If Not Me.fgResult.Rows(i).IsNode Then
                Yield Me.fgResult.Rows(i)
            End If
        Next
    End Function

    ''' <summary>
    ''' The last fixed row holds the captions, so the pen appears beside the column title.
    ''' </summary>
    Protected Sub ShowPen(ByVal col As Integer)
        Me.fgResult.SetCellImage(Me.fgResult.Rows.Fixed - 1, col, Me.penImage)
    End Sub

    Protected Sub HidePen(ByVal col As Integer)
        Me.fgResult.SetCellImage(Me.fgResult.Rows.Fixed - 1, col, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' Requires selectionCol to be set; an empty cell converts to False through CBool.
    ''' </summary>
    Protected Function HasRowChecked() As Boolean
        If Me.dataRows = 0 Then
            Return False
        End If
        For r As Integer = Me.firstDataRow To Me.lastDataRow
            If CBool(Me.fgResult.Item(r, selectionCol)) Then
                Return True
            End If
        Next
        Return False
    End Function

    Protected Function CountCheckedRows() As Integer
        If Me.dataRows = 0 Then
            Return 0
        End If
        Dim nbr As Integer
        For r As Integer = Me.firstDataRow To Me.lastDataRow
            If CBool(Me.fgResult.Item(r, selectionCol)) Then
                nbr += 1
            End If
        Next
        Return nbr
    End Function

    ''' <summary>
    ''' Every row is set to the opposite of the first data row's state. Example: if the first row is
    ''' unchecked, all rows become checked, even those already checked.
    ''' </summary>
    Protected Overridable Sub CheckAllRows()
        If dataRows = 0 Then Return
        Dim c As Boolean = Not CBool(fgResult.Item(firstDataRow, selectionCol))
        For r As Integer = firstDataRow To lastDataRow
            fgResult.Item(r, selectionCol) = c
        Next
    End Sub

    ''' <summary>
    ''' Yields grid row indices of checked rows, which stay valid only until rows are inserted,
    ''' removed or sorted.
    ''' </summary>
    Protected Iterator Function CheckedRowsId() As IEnumerable(Of Integer)
        Dim nRow As Integer
        If dataRows = 0 Then
            Return
        End If
        For nRow = Me.firstDataRow To Me.lastDataRow
            If CBool(Me.fgResult.Item(nRow, selectionCol)) Then
                Yield nRow
            End If
        Next
    End Function

    Protected Iterator Function CheckedRows() As IEnumerable(Of C1.Win.C1FlexGrid.Row)
        If dataRows = 0 Then
            Return
        End If
        For r As Integer = Me.firstDataRow To Me.lastDataRow
            If CBool(Me.fgResult.Item(r, selectionCol)) Then
                Yield Me.fgResult.Rows(r)
            End If
        Next
    End Function

    ''' <summary>
    ''' In tree mode this also yields subtotal node rows; use LeafRows for detail lines only.
    ''' </summary>
    Protected Iterator Function GridRows() As IEnumerable(Of C1.Win.C1FlexGrid.Row)
        If dataRows = 0 Then
            Return
        End If
        For i As Integer = Me.firstDataRow To Me.lastDataRow
            Yield Me.fgResult.Rows(i)
        Next
    End Function

    ''' <summary>
    ''' With totals below the data, a FlexFreezeBottom is created over fgResult the first time and
    ''' reused afterwards.
    ''' </summary>
    Protected Overridable Sub SetupSubTotal()
        If Me.fgResult.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData AndAlso ffb Is Nothing Then
            ffb = New FlexFreezeBottom(Me.fgResult, 1)
        End If
    End Sub

    'Libère la grille pour un retour en arrière et positionne le focus sur la colonne délignement (on virer sans total...)
    Protected Sub DisplayTotalCorrectly()
        ' Below the data: the cursor goes to the bottom visible row, then to the first visible
        ' data row at its first visible column that is not the checkbox column, and the grid takes
        ' focus. The loop stops at the first visible row even if no column matched.
        If Me.fgResult.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData Then
            If Me.fgResult.BottomRow <= Me.fgResult.Rows.Count - 1 Then
                Me.fgResult.Select(Me.fgResult.BottomRow, 0)
                For r As Integer = firstDataRow To lastDataRow
                    If Me.fgResult.Rows(r).Visible Then
                        For c As Integer = 0 To Me.ColList.Count - 1
                            If Me.fgResult.Cols(c).Visible = True And Me.ColList(c).ColType <> cGridColDesc.gridColType.SelectColumn Then
                                Me.fgResult.Select(r, c)
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                Me.fgResult.Select()
            End If
        Else
            ' With the total above the data, the single frozen row is the total row, so it stays
            ' visible while scrolling; the cursor goes to the first data row at the first unfrozen
            ' column.
            Me.fgResult.Rows.Frozen = 1
            Me.fgResult.Select(Me.firstDataRow, Me.fgResult.Cols.Frozen)
        End If
    End Sub

    ''' <summary>
    ''' Sums every total column into a grand total labelled with the resource text; level and group
    ''' column -1 make C1FlexGrid build one total over all rows.
    ''' </summary>
    Protected Overridable Sub RefreshTotal()
        Me.RefreshTotal(My.Resources.TxtTotal, -1, -1)
    End Sub

    Protected Overridable Sub RefreshTotal(ByVal totalTitle As String, ByVal totalLevel As Integer)
        RefreshTotal(totalTitle, totalLevel, totalLevel)
    End Sub

    ''' <summary>
    ''' Hidden total columns are made visible for the call and hidden again, so their sums are still
    ''' filled in. One Subtotal call is made per total column with the same level and grouping
    ''' column.
    ''' </summary>
    Protected Overridable Sub RefreshTotal(ByVal totalTitle As String, ByVal totalLevel As Integer, ByVal groupOn As Integer)
        tr.TraceFunctionEntry(False)
        With Me.fgResult
            Dim colT As Integer
            For Each colT In totalCols
                If Me.fgResult.Cols(colT).Visible = False Then
                    Me.fgResult.Cols(colT).Visible = True
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, totalLevel, groupOn, colT, totalTitle)
                    Me.fgResult.Cols(colT).Visible = False
                Else
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, totalLevel, groupOn, colT, totalTitle)
                End If
            Next
        End With
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' After clearing subtotal rows the data range covers every row after the fixed rows; a nonzero
    ''' dataRows is treated as True here.
    ''' </summary>
    Protected Sub ClearTotalRows()
        fgResult.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
        If dataRows Then
            firstDataRow = fixedRows
            lastDataRow = fgResult.Rows.Count - 1
        Else
            firstDataRow = -1
            lastDataRow = -1
        End If
        totalRow = -1
    End Sub

    ''' <summary>
    ''' Returns True when a search is already running, when PreProcessSearch cancels, or when
    ''' PostProcessSearch accepts the result. It returns False only when PostProcessSearch rejects
    ''' it, which ShowDialog turns into Abort in auto-search mode.
    ''' </summary>
    Protected Function ProcessStartSearch() As Boolean
        ' The wait loop below calls DoEvents, so a second request can arrive during a search; it
        ' is ignored here.
        If searchingMode Then
            Return True
        End If
        ' Saved before the search and restored only when PostProcessSearch accepts the result.
        Dim previousStatus As String = stBarLabel.Text
        tr.TraceFunctionEntry(False)
        If PreProcessSearch() = False Then
            tr.TraceFunctionExit("Cancel preprocess")
            Return True
        End If
        searchingMode = True
        canceledSearch = False
        Cursor.Current = Cursors.WaitCursor
        stBarSep1.Visible = True
        ' The menu stays disabled until the search has ended and been accepted.
        stBarMenu.Enabled = False
        CleanGrid()
        ' Repaint is suspended while the worker adds rows and resumed by the EndUpdate after
        ' PostFillGrid.
        fgResult.BeginUpdate()
        tr.TraceTime("Fin clean grille")
        If defs.gImageViewer IsNot Nothing Then
            defs.gImageViewer.ClearImage()
        End If
        tr.TraceTime("Remplissage data")
        _fillGridResult = 0
        ' FillGrid runs on a new thread, and its row count comes back through _fillGridResult,
        ' which is reset just before.
        fillThread = New System.Threading.Thread(AddressOf FillGridThread)
        fillThread.Start()
        If Not AutoSearch Then
            frmSearchStatus.DisplayImage = frmStatus.StatusImageEnum.loupe24
            frmSearchStatus.Show(My.Resources.TxtRechercheEnCours)
        End If
        ' The UI thread pumps messages so the status window's Cancel can reach CancelSearch. While
        ' progress is 0 or more, the bar moves every 80 ms; after EndDatabaseSearch the loop only
        ' pumps messages.
        While fillThread.IsAlive
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
            If progress >= 0 Then
                MoveStatus()
                System.Threading.Thread.Sleep(80)
            End If
        End While
        fillThread = Nothing
        ' When the worker was aborted or threw before returning, _fillGridResult is still 0, so
        ' the search is handled as empty.
        dataRows = _fillGridResult
        tr.TraceTime("Fin remplissage data")
        If dataRows = 0 Then
            NoResult()
            EnableActionButtons(False)
        Else
            HasResult()
            ' The bounds are set before totals are added; ComputeTotal moves them down by one when
            ' the total sits above the data.
            firstDataRow = fixedRows
            lastDataRow = fgResult.Rows.Count - 1
            If rankCol <> -1 Then
                UpdateRankColumn()
            End If
            If hasTotalRow Then
                tr.TraceTime("Calcul total")
                ComputeTotal()
                tr.TraceTime("Fin calcul total")
            End If
            EnableActionButtons(True)
        End If
        If firstSortCol <> -1 Then
            ' With the total below the data, lastDataRow was set before the total row was added,
            ' so the sort range leaves the total row out.
            Dim sortRange As C1.Win.C1FlexGrid.CellRange = fgResult.GetCellRange(firstDataRow, firstSortCol, lastDataRow, lastSortCol)
            fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, sortRange)
        End If
        PostFillGrid()
        If Me.cmd_keep_col_width.Pressed = False Then Me.fgResult.AutoSizeCols()
        fgResult.EndUpdate()
        ' Run after EndUpdate so the cursor position and scrolling apply to the repainted grid.
        If hasTotalRow And dataRows <> 0 Then
            DisplayTotalCorrectly()
        End If
        frmSearchStatus.Visible = False
        searchingMode = False
        Cursor.Current = Cursors.Default
        ' When PostProcessSearch returns False, the status label and the disabled menu are left as
        ' they were during the search.
        If PostProcessSearch() Then
            If dataRows <> 0 Then
                ChangeRowColPosition()
                ChangeRowPosition()
                fgResult.Select()
            End If
            SetStatusInfo(previousStatus)
            stBarSep1.Visible = False
            stBarMenu.Enabled = True
            tr.TraceFunctionExit()
            Return True
        Else
            tr.TraceFunctionExit()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs on the worker thread. Abort and interrupt exceptions are swallowed; any other exception
    ''' goes to the global handler. In each of these cases _fillGridResult keeps 0.
    ''' </summary>
    Protected Sub FillGridThread()
        Try
            _fillGridResult = FillGrid()
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As System.Threading.ThreadInterruptedException
        Catch ex As Exception
            Call New slTools.cTools.GlobalExceptionHandler().OnThreadException(New System.Threading.ThreadExceptionEventArgs(ex))
        End Try
    End Sub

    Protected Overridable Sub ComputeTotal()
        ComputeTotal(True)
    End Sub

    ''' <summary>
    ''' With clearGrid False, subtotal rows already in the grid are kept and the grand total is
    ''' added to them.
    ''' </summary>
    Protected Overridable Sub ComputeTotal(ByVal clearGrid As Boolean)
        tr.TraceFunctionEntry(False)
        If clearGrid Then
            fgResult.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
            tr.TraceTime("After clear tot")
        End If

        RefreshTotal()

        tr.TraceTime("after refresh total")

        ' Below the data, the total is the last row and the data bounds do not move. Above the
        ' data, the total is inserted right after the fixed rows: with fixedRows 1 and data rows
        ' 1..5, the total becomes row 1 and the data becomes rows 2..6.
        If fgResult.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData Then
            totalRow = fgResult.Rows.Count - 1
        Else
            totalRow = fgResult.Rows.Fixed
            firstDataRow = fgResult.Rows.Fixed + 1
            lastDataRow = fgResult.Rows.Count - 1
        End If
        ' Averages use the sums already in the total row. Example: numerator total 30 and
        ' denominator total 12 give 2.5; a denominator total of 0 gives 0.
        If averageCols.Count() Then
            Dim av As AverageDef
            Dim r As C1.Win.C1FlexGrid.Row = fgResult.Rows(totalRow)
            For Each av In averageCols
                'si denominateur à 0 on prend 0 'impossibilité de division par zéro
                r.Item(av.colAvg) = If(CDbl(r.Item(av.colDen)) <> 0, CDbl(r.Item(av.colNum)) / CDbl(r.Item(av.colDen)), 0)
            Next
        End If
        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Effectue tout traitement à la première recherche : préparation de la grid, parametres de la recherche...
    ''' </summary>
    ''' <returns>True si la recherche peut commencer, False si elle doit être abandonnée</returns>
    ''' <remarks>Par défaut ne fait rien</remarks>
    Protected Overridable Function PreProcessSearch() As Boolean
        Return True
    End Function

    Protected Overridable Sub PostFillGrid()
    End Sub

    ''' <summary>
    ''' Effectue tout traitement à réaliser une fois le remplissage de la grid terminée (info sur ce qui a été trouvé...
    ''' </summary>
    ''' <returns>True si l'affichage peut continuer, False sinon</returns>
    ''' <remarks>Par défaut ne fait rien</remarks>
    Protected Overridable Function PostProcessSearch() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Removes every row after the fixed rows, clearing subtotal rows first when totals are on, and
    ''' resets all counters and bounds. Without data rows, leftover rows are cut back to fixedRows.
    ''' </summary>
    Protected Sub CleanGrid()
        If Me.clearGridOnFill = False Then
            Return
        End If
        If Me.dataRows Then
            If Me.hasTotalRow Then
                Me.ClearTotalRows()
                ' ClearTotalRows has just set firstDataRow to fixedRows, so the removal starts
                ' right after the headers.
                Me.fgResult.Rows.RemoveRange(Me.firstDataRow, CInt(Me.fgResult.Rows.Count - Me.fixedRows))
                Me.totalRow = -1
            Else
                Me.fgResult.Rows.RemoveRange(Me.firstDataRow, CInt(Me.fgResult.Rows.Count - Me.fixedRows))
            End If
            Me.dataRows = 0
            Me.firstDataRow = -1
            Me.lastDataRow = -1
        Else
            If Me.fgResult.Rows.Count <> Me.fixedRows Then
                Me.fgResult.Rows.Count = Me.fixedRows
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must be overridden. It runs on the worker thread and returns the number of data rows it
    ''' added.
    ''' </summary>
    Protected Overridable Function FillGrid() As Integer
        Throw New slTools.cTools.SyvozaException("FillGrid doit être defini dans la classe dérivée")
    End Function

    Protected Overridable Sub NoResult()
    End Sub

    Protected Overridable Sub HasResult()
    End Sub

#Region "Barre d'info et stbar"

    ''' <summary>
    ''' Restarts the bouncing bar from 0 and shows the search text in the status bar.
    ''' </summary>
    Protected Sub BeginDatabaseSearch()
        progress = 0
        Me.SetStatusInfo(My.Resources.TxtRechercheEnCours)
    End Sub

    ''' <summary>
    ''' Stops the bouncing animation and switches the status window to the display phase, after
    ''' which StepProgressBar can show real progress.
    ''' </summary>
    Protected Sub EndDatabaseSearch()
        progress = -1
        frmSearchStatus.Progress = 0
        frmSearchStatus.Message = My.Resources.TxtAffichageEnCours
        frmSearchStatus.DisplayImage = frmStatus.StatusImageEnum.celleDisque24
        SetStatusInfo(My.Resources.TxtAffichageEnCours)
    End Sub

    ''' <summary>
    ''' Each step adds 2. Values below 100 are shown as they are, and values 100..200 are shown as
    ''' 200 minus the value, so the bar fills then empties; above 200 it restarts at 0. Example: 150
    ''' shows 50.
    ''' </summary>
    Private Sub MoveStatus()
        Try
            progress += 2
            If progress < 100 Then
                Me.frmSearchStatus.Progress = progress
            ElseIf progress <= 200 Then
                Me.frmSearchStatus.Progress = 200 - progress
            Else
                progress = 0
            End If
            Application.DoEvents()
        Catch ex As Exception
            ' pas grave : il se sera interrompu lui même!
        End Try
    End Sub

    ''' <summary>
    ''' ratio is a fraction: 0.37 shows 37.
    ''' </summary>
    Protected Sub StepProgressBar(ByVal ratio As Double)
        frmSearchStatus.Progress = CInt((ratio * 100))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' DoEvents makes the new text repaint at once, even during long work on the UI thread.
    ''' </summary>
    Protected Sub SetStatusInfo(ByVal info As String)
        stBarLabel.Text = info
        Application.DoEvents()
    End Sub

    Private Sub InitializeStatusBar()
        If Me.hideStatusBar Then
            C1StatusBar1.Visible = False
            Return
        End If
        Me.stBarSep1.Visible = False
        stBarLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Masque les entrées de commandes d'impression de détail
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub HidePrintDetailCommand()
        Me.cmd_SavePdfDetail.Visible = False
        Me.cmd_SendDetailMail.Visible = False
    End Sub


#End Region

#Region "Menu"
    ''' <summary>
    ''' The status menu is hidden as a whole only when export is not allowed and there is no model
    ''' column. Otherwise the image toggles are set from the station configuration, which must then
    ''' exist. All three custom menus start hidden.
    ''' </summary>
    Private Sub InitializeMenu()

        Dim displayModelImageFields As Boolean = False

        If allowGridExport = False Then
            Me.cmd_Export.Visible = False
            Me.cmd_ExportExcel.Visible = False
        Else
            displayModelImageFields = True
        End If
        If modelCol = -1 Then
            cmd_PrintModImage.Visible = False
            cmd_ShowModImages.Visible = False
            Me.stBarSepMenuImage.Visible = False
        Else
            displayModelImageFields = True
        End If


        If displayModelImageFields Then
            If slBase.defs.MyPoste.ViewModelImage = True And Not modelCol = -1 Then
                cmd_ShowModImages.Pressed = True
            End If
            cmd_PrintModImage.Pressed = slBase.defs.MyPoste.PrintImages
        Else
            'no options : hide the whole menu
            stBarMenu.Visible = False
        End If

        If supportPrintingDetail = False Then
            HidePrintDetailCommand()
        End If

        Me.HideCustomMenu(1)
        Me.HideCustomMenu(2)
        Me.HideCustomMenu(3)

    End Sub

    ''' <summary>
    ''' Aborts the worker and waits for it to end; FillGridThread swallows the abort, and the wait
    ''' loop then finds the thread dead and goes on with the result it had, usually 0.
    ''' canceledSearch is set only after the join.
    ''' </summary>
    Private Sub CancelSearch()
        frmSearchStatus.Message = "Annulation en cours ..."
        fillThread.Abort()
        fillThread.Join()
        canceledSearch = True

    End Sub

    ''' <summary>
    ''' Only menus 1 to 3 exist; any other number throws. The custom separator stays visible while
    ''' at least one custom menu is visible.
    ''' </summary>
    Protected Sub HideCustomMenu(ByVal menuNumber As Integer)
        Select Case menuNumber
            Case 1
                Me.cmd_Cust1.Visible = False
            Case 2
                Me.cmd_Cust2.Visible = False
            Case 3
                Me.cmd_Cust3.Visible = False
            Case Else
                Throw New slTools.cTools.SyvozaException("Menu inconnu " & menuNumber)
        End Select
        stBarSepMenuCustom.Visible = cmd_Cust1.Visible Or cmd_Cust2.Visible Or cmd_Cust3.Visible

    End Sub

    ''' <summary>
    ''' Shows and labels custom menu 1, 2 or 3; with no image, the menu keeps its previous one.
    ''' Clicks go to the matching HandleCustomMenu override.
    ''' </summary>
    Protected Sub AddCustomMenu(ByVal menuNumber As Integer, ByVal title As String, Optional ByVal img As Image = Nothing)
        Dim menu As C1.Win.C1Ribbon.RibbonButton
        Select Case menuNumber
            Case 1
                menu = cmd_Cust1
            Case 2
                menu = cmd_Cust2
            Case 3
                menu = cmd_Cust3
            Case Else
                Throw New slTools.cTools.SyvozaException("Menu inconnu " & menuNumber)
        End Select
        menu.Text = title
        menu.Visible = True
        If img IsNot Nothing Then
            menu.SmallImage = img
        End If

        stBarSepMenuCustom.Visible = cmd_Cust1.Visible Or cmd_Cust2.Visible Or cmd_Cust3.Visible
    End Sub

    ''' <summary>
    ''' Each call adds a new toggle without checking for duplicates; its tag and new pressed state
    ''' are passed to ColMenuPressed on every change.
    ''' </summary>
    Protected Sub AddColMenu(ByVal lbl As String, ByVal tag As Integer, ByVal isPressed As Boolean)
        Dim mnu As New C1.Win.C1Ribbon.RibbonToggleButton()
        mnu.Text = lbl
        mnu.Pressed = isPressed
        mnu.SmallImage = My.Resources.check_16
        mnu.Tag = tag
        AddHandler mnu.PressedChanged, AddressOf _ColMenuPressed
        Me.stBarMnuColSel.Items.Add(mnu)
        Me.stBarMnuColSel.Visible = True
    End Sub

    Private Sub _ColMenuPressed(ByVal sender As Object, ByVal e As System.EventArgs)
        ColMenuPressed(CInt(DirectCast(sender, C1.Win.C1Ribbon.RibbonToggleButton).Tag), DirectCast(sender, C1.Win.C1Ribbon.RibbonToggleButton).Pressed)
    End Sub

    Protected Overridable Sub ColMenuPressed(ByVal tag As Integer, ByVal isPressed As Boolean)
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' WndProc consumes this message and calls OnCreateFloatingForms; every other message goes to
    ''' the base form.
    ''' </summary>
    Private Const WM_CREATEFLOATINGFORMS As Integer = &H83E7 'WM_APP + 999

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ' Posted rather than run now, so the image window is opened only after the messages queued
        ' during creation have been processed. BeginInvoke posts through the message queue on
        ' every platform (Mono has no user32 PostMessage).
        BeginInvoke(New MethodInvoker(AddressOf OnCreateFloatingForms))
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_CREATEFLOATINGFORMS
                OnCreateFloatingForms()
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Opens the image window only when the image toggle is pressed; the toggle is set from the
    ''' station's ViewModelImage in InitializeMenu.
    ''' </summary>
    Protected Overridable Sub OnCreateFloatingForms()
        If Me.cmd_ShowModImages.Pressed Then
            defs.gImageViewer.ShowImageWindow(Me)
            DisplayModelImage()
        End If
    End Sub

    ''' <summary>
    ''' Sends the model column value of the cursor row, converted to Integer, to the image viewer;
    ''' nothing is sent without data or without a model column.
    ''' </summary>
    Private Sub DisplayModelImage()
        If Me.dataRows = 0 OrElse Me.modelCol = -1 Then
            Return
        End If
        defs.gImageViewer.DisplayModelImage(CInt(Me.fgResult.Item(Me.fgResult.Row, Me.modelCol)))
    End Sub

    ''' <summary>
    ''' Row of the old cursor, or -1 when the old selection spanned several rows, which makes the
    ''' next RowColChange call ChangeRowPosition.
    ''' </summary>
    Private rowBeforeChange As Integer = -1

    ''' <summary>
    ''' Hides the image window before closing; overrides that return False make the Closing handler
    ''' cancel the close.
    ''' </summary>
    Protected Overridable Function AllowClosingForm() As Boolean
        tr.TraceFunctionEntry(False)
        If defs.gImageViewer IsNot Nothing Then
            defs.gImageViewer.HideImageWindow(True)
        End If
        tr.TraceFunctionExit(True)
        Return True
    End Function

    Protected Overridable Sub PrintGraph(Optional ByVal fileName As String = Nothing)
    End Sub

    Protected Overridable Sub ProcessPrintGrid()
        ProcessPrintGrid(False)
    End Sub

    ''' <summary>
    ''' Pdf mode saves the grid straight to OutputFile without the option dialog. Printer mode does
    ''' nothing without a printer. GraphOnPdf first writes the graph to OutputFile plus
    ''' ".graph.pdf", then builds the grid PDF in OutputFile. A False from DisplayPrintOptionDialog
    ''' cancels.
    ''' </summary>
    Protected Overridable Sub ProcessPrintGrid(ByVal forcePreview As Boolean)

        If Me.PrintMode = defs.AutoPrintMode.Pdf Then
            SavePdfGrid(OutputFile)
            Return
        End If

        If Me.PrintMode = defs.AutoPrintMode.Printer AndAlso slCommun.Utils.HasPrinterInstalled() = False Then
            Return
        End If

        If Me.PrintMode = defs.AutoPrintMode.GraphOnPdf Then
            PrintGraph(Me.OutputFile & ".graph.pdf")
        End If

        forcePrintPreview = forcePreview

        ' Reset before the option dialog, so overrides of DisplayPrintOptionDialog start from
        ' landscape each time.
        printOptions.orientation = slCommun.defs.EPrintMode.landscape
        printingMode = True
        If DisplayPrintOptionDialog() = False Then
            printingMode = False
            Return
        End If

        'Le processus dépend du mode d'impression, en auto il n'y a pas de prévisionnage,lacement direct sur l'imprimante
        InternalPrintGrid()
        Select Case Me.PrintMode
            Case defs.AutoPrintMode.Disabled
                ' Shift from F5 or the button forces a single-copy preview; otherwise the station
                ' setting decides whether a preview is shown.
                If forcePreview Then
                    Me.cp.LaunchPrintDoc(printOptions.docTitle, True, 1)
                Else
                    Me.cp.LaunchPrintDoc(printOptions.docTitle, slBase.defs.MyPoste.DispPrintPrev, Me.NbrPrint)
                End If
            Case defs.AutoPrintMode.Printer
                Me.cp.LaunchPrintDoc(printOptions.docTitle, False, Me.NbrPrint)
            Case defs.AutoPrintMode.GraphOnPdf
                Me.cp.BuildPdf(Me.OutputFile)

        End Select
        ' Restores the grid's screen layout and clears the printing flags.
        InternalEndPrintGrid()
    End Sub

    ''' <summary>
    ''' PrepareGridForPrint runs before AddGrid so the checkbox column and pen images are left out
    ''' of the document. The grid is added only when there is data and skipGridPrint is off;
    ''' PostPrintGrid then adds detail pages. The second constructor argument is True only in Pdf
    ''' mode.
    ''' </summary>
    Private Sub InternalPrintGrid()
        Cursor.Current = Cursors.WaitCursor
        PrepareGridForPrint()
        If Me.cmd_keep_col_width.Pressed = False Then Me.fgResult.AutoSizeCols()
        cp = New CGridPrinter(printOptions.orientation, (Me.PrintMode = defs.AutoPrintMode.Pdf))
        PrintHeader()
        If dataRows Then
            If Not Me.skipGridPrint Then
                cp.AddGrid(fgResult, CGridPrinter.PrintGridPosition.SameRowAsPreviousElement)
            End If
        End If
        PostPrintGrid()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Restores the screen layout through EndProcessPrintGrid, releases cp, and clears
    ''' printingDetail and printingMode.
    ''' </summary>
    Private Sub InternalEndPrintGrid()
        Cursor.Current = Cursors.WaitCursor
        Me.EndProcessPrintGrid()
        Cursor.Current = Cursors.Default

        cp = Nothing
        Me.printingDetail = False
        Me.printingMode = False
    End Sub

    ''' <summary>
    ''' Default accepts at once after resetting the printer settings; overrides return False to
    ''' cancel printing.
    ''' </summary>
    Protected Overridable Function DisplayPrintOptionDialog() As Boolean
        slCommun.defs.gPrinters.ResetToDefault()
        Return True
    End Function

    Protected Overridable Function DisplaySaveOptionDialog() As SaveOptionResult
        slCommun.defs.gPrinters.ResetToDefault()
        Return SaveOptionResult.ContinuePrint
    End Function

    ''' <summary>
    ''' BeginUpdate here is ended only by EndProcessPrintGrid, so each call must be followed by one.
    ''' ColList is indexed by grid column number, so it needs an entry for every grid column.
    ''' </summary>
    Protected Overridable Sub PrepareGridForPrint()
        fgResult.BeginUpdate()
        fgResult.Cols.Frozen = 0
        fgResult.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        fgResult.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        If Me.fgAllowEdit Then
            For c As Integer = 0 To fgResult.Cols.Count - 1
                If Me.ColList(c).ColType = cGridColDesc.gridColType.SelectColumn Then
                    fgResult.Cols(c).Visible = False
                End If
                Me.HidePen(c)
            Next
        End If
        If Me.cmd_keep_col_width.Pressed = False Then Me.fgResult.AutoSizeCols()
    End Sub

    Protected Overridable Sub PostPrintGrid()
        ' PrintDetails runs on a thread-pool thread with the progress window as its state, while
        ' ShowDialog blocks the UI thread until that window closes; the window is disposed
        ' afterwards.
        If printingDetail Then
            Using pWin As New ProgressWindow
                pWin.Text = My.Resources.TxtImpression
                pWin.DisplayIcon(ProgressWindow.progressIcon.Printer)
                Me.cp.HideZeroOnPrint = True
                System.Threading.ThreadPool.QueueUserWorkItem(New System.Threading.WaitCallback(AddressOf PrintDetails), pWin)
                pWin.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Overrides receive the ProgressWindow shown by PostPrintGrid as status.
    ''' </summary>
    Protected Overridable Sub PrintDetails(ByVal status As Object)
        Throw New slTools.cTools.SyvozaException("PrintDetails doit être surchargée pour les classes qui le traitent")
    End Sub

    ''' <summary>
    ''' Undoes PrepareGridForPrint: restores frozen columns, the checkbox column's visibility from
    ''' its descriptor, the pens on editable columns and the sort marker, then ends the update and
    ''' puts the cursor back near the total. Highlighting is set to Always rather than to its
    ''' earlier value.
    ''' </summary>
    Protected Overridable Sub EndProcessPrintGrid()
        fgResult.Cols.Frozen = Me.frozenCols
        If Me.fgAllowEdit Then
            For c As Integer = 0 To fgResult.Cols.Count - 1
                If Me.ColList(c).ColType = cGridColDesc.gridColType.SelectColumn Then
                    Me.fgResult.Cols(c).Visible = Me.ColList(c).Visible
                End If
                If fgResult.Cols(c).AllowEditing AndAlso Me.ColList(c).ColType <> cGridColDesc.gridColType.SelectColumn AndAlso Me.fgAllowEdit Then
                    Me.ShowPen(c)
                End If
            Next
        End If
        If showSort Then fgResult.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.Above Else fgResult.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        fgResult.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        If Me.cmd_keep_col_width.Pressed = False Then Me.fgResult.AutoSizeCols()
        fgResult.EndUpdate()
        If hasTotalRow Then DisplayTotalCorrectly()
    End Sub

    ''' <summary>
    ''' PrepareHeaders runs first so it can build headerTable and filterTable before
    ''' PrintExtendedReportHeader adds them; the title text is used as the footer as well.
    ''' </summary>
    Protected Overridable Sub PrintHeader()
        PrepareHeaders()
        Dim txtHeader = GetTextReportHeader()
        cp.AddTitle(txtHeader, IncludeLogoInHeader())
        cp.FooterString = txtHeader
        PrintExtendedReportHeader()
    End Sub

    ''' <summary>
    ''' Initialise les headers et footers
    ''' </summary>
    ''' <remarks>Par défaut ne génère rien</remarks>
    Protected Overridable Sub PrepareHeaders()
    End Sub

    ''' <summary>
    ''' Default header is the form's caption text.
    ''' </summary>
    Protected Overridable Function GetTextReportHeader() As String
        Return Me.Text
    End Function

    Protected Overridable Function IncludeLogoInHeader() As Boolean
        Return False
    End Function

    Protected Overridable Sub PrintExtendedReportHeader()
        If headerTable IsNot Nothing Then
            cp.AddElement(headerTable)
            headerTable = Nothing
        End If

        If filterTable IsNot Nothing Then
            cp.AddElement(filterTable)
            filterTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Export grid to excel : proceed to grid preparation then export, then back to normal
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExportGrid()
        If Me.dataRows = 0 Then Return
        PrepareGridForPrint()
        cExport.ExportGrid(Me.fgResult)
        EndProcessPrintGrid()
    End Sub

    Protected Overridable Sub ExportExcelGrid()
        If Me.dataRows = 0 Then Return
        PrepareGridForPrint()
        cExport.ExportExcelGrid(Me.fgResult)
        EndProcessPrintGrid()
    End Sub

    Protected Overridable Sub EmailGrid()
        ' Without configured email options only an error message is shown. With options set,
        ' nothing happens while the grid is empty.
        If slBase.defs.MyPoste.EmailIsFilled Then
            If Me.dataRows Then
                printOptions.orientation = slCommun.defs.EPrintMode.landscape
                printingMode = True
                Select Case DisplaySaveOptionDialog()
                    Case SaveOptionResult.ContinuePrint
                        InternalPrintGrid()
                    Case SaveOptionResult.Cancel
                        printingMode = False
                        Return
                End Select
                Me.cp.EmailDoc(printOptions.docTitle, GetEmailDestination())
                InternalEndPrintGrid()
            End If
        Else
            SyvozaMessage.Show(My.Resources.TxtVousDevezEntrerVosOptionsDEmailDansLaBoiteDeDialogueDesOptionsAvantDePouvoirUtiliserCetteFonctionnalite, _
            My.Resources.TxtEnvoiDEMail, SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens with an empty grid. fileName is passed to BuildPdf as given, and the menu
    ''' commands pass Nothing.
    ''' </summary>
    Protected Overridable Sub SavePdfGrid(Optional ByVal fileName As String = Nothing)
        If Me.dataRows = 0 Then
            Return
        End If
        printOptions.orientation = slCommun.defs.EPrintMode.landscape
        printingMode = True
        Select Case DisplaySaveOptionDialog()
            Case SaveOptionResult.ContinuePrint
                InternalPrintGrid()
            Case SaveOptionResult.Cancel
                printingMode = False
                Return
        End Select
        Me.cp.BuildPdf(fileName)
        InternalEndPrintGrid()
    End Sub

    Protected Overridable Function GetEmailDestination() As String
        Return ""
    End Function

    ''' <summary>
    ''' Ranks are renumbered in the new order, and the column and direction are kept in
    ''' currentSortCol and currentSortOrder.
    ''' </summary>
    Private Sub fgResult_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles fgResult.AfterSort
        If Not Me.rankCol = -1 And Me.dataRows <> 0 Then
            Me.UpdateRankColumn()
        End If
        currentSortCol = e.Col
        currentSortOrder = e.Order
    End Sub

    Private Sub fgResult_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgResult.BeforeRowColChange
        ' Records the old row only when the old selection covered a single row.
        If e.OldRange.r1 = e.OldRange.r2 Then
            rowBeforeChange = e.OldRange.r1
        Else
            rowBeforeChange = -1
        End If
    End Sub

    Private Sub fgResult_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgResult.RowColChange
        Try
            ' Keeps the cursor off the total row: below the data it moves to the last data row,
            ' above the data to the row just after the total.
            If fgResult.Row = Me.totalRow Then
                If fgResult.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData Then
                    fgResult.Row = Me.lastDataRow
                Else
                    fgResult.Row = Me.totalRow + 1
                End If
            ElseIf Me.dataRows <> 0 And Me.searchingMode = False Then
                If Me.handleRowColChange Then Me.ChangeRowColPosition()
                If rowBeforeChange <> fgResult.Row Then
                    Me.ChangeRowPosition()
                End If
            End If
        Catch ex As Exception
            Call New slTools.cTools.GlobalExceptionHandler().OnThreadException(New System.Threading.ThreadExceptionEventArgs(ex))
        End Try
    End Sub

    Protected Sub fgResult_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgResult.DoubleClick
        Dim row As Integer = fgResult.MouseRow
        Dim col As Integer = fgResult.MouseCol
        ' MouseRow and MouseCol are negative outside the cells, so clicks there are ignored.
        If col >= 0 AndAlso col < fgResult.Cols.Count AndAlso row >= 0 AndAlso row < fgResult.Rows.Count Then
            Me.DoubleClickGrid(row, col)
        End If
    End Sub

    Private Sub fgResult_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles fgResult.KeyDown
        ' Enter on a read-only grid or column starts ZoomGrid, like a double-click.
        If e.KeyCode = Keys.Enter AndAlso (fgResult.AllowEditing = False Or fgResult.Cols(fgResult.Col).AllowEditing = False) Then
            Me.StartZoomGrid()
        End If
    End Sub

    Private Sub fgResult_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles fgResult.BeforeSort
        ' Sorting is refused on columns whose descriptor forbids it and on the rank column, so
        ' ranks keep running 1..n. e.Col indexes ColList directly.
        If Not Me.ColList(e.Col).AllowSorting Or e.Col = Me.rankCol Then
            e.Cancel = True
        End If
    End Sub

    Private Sub fgResult_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.StartEdit
        If Me.AllowStartEdit(e.Row, e.Col) = False Then e.Cancel = True
    End Sub

    Private Sub fgResult_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgResult.ValidateEdit
        If Me.ValidateEdit(e.Row, e.Col, e.Checkbox) = False Then e.Cancel = True
    End Sub

    Private Sub fgResult_MouseEnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgResult.MouseEnterCell
        Me.MouseEnterCell(fgResult.MouseRow, fgResult.MouseCol)
    End Sub

    Private Sub fgResult_MouseLeaveCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgResult.MouseLeaveCell
        Me.MouseLeaveCell()
    End Sub

    Private Sub frmBaseGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadDialog()
    End Sub

    Private Sub frmBaseGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                ' During a cell edit, Escape ends the edit with cancel set instead of closing the
                ' form with Cancel.
                If fgResult.Editor Is Nothing Then
                    Me.DialogResult = DialogResult.Cancel
                Else
                    fgResult.FinishEditing(True)
                End If
                e.Handled = True
            Case Keys.F5
                ' F5 prints only while the print button is enabled and visible; Shift forces the
                ' preview as on the button.
                If btPrint.Enabled = True AndAlso btPrint.Visible Then
                    btPrint.Select()
                    Me.ProcessPrintGrid(e.Shift)
                    fgResult.Select()
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub btPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ' Shift forces a single-copy preview through ProcessPrintGrid(True).
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            'shift ouvre le prevu (en la negligeant si forcé)
            ProcessPrintGrid(True)
        Else
            ProcessPrintGrid()
        End If
    End Sub

    Private Sub frmBaseGrid_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        tr.TraceFunctionEntry(False)
        If Me.AllowClosingForm() = False Then
            tr.TraceMsg("Cancel Close", TraceLevel.Verbose)
            e.Cancel = True
        End If
        tr.TraceFunctionExit()
    End Sub

    Private Sub frmSearchStatus_CancelPressed(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmSearchStatus.CancelPressed
        CancelSearch()
    End Sub

    Private Sub cmd_ShowModImages_PressedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_ShowModImages.PressedChanged
        'Affiche (ach) ou cache (dach) la fenetre
        If cmd_ShowModImages.Pressed Then
            ' During setup only the toggle state is changed; OnCreateFloatingForms opens the
            ' window once the form has been created.
            If Me.initializingForm = False Then
                defs.gImageViewer.ShowImageWindow(Me)
            End If
        Else
            defs.gImageViewer.HideImageWindow(False)
        End If
    End Sub

    Private Sub cmd_PrintModImage_PressedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_PrintModImage.PressedChanged
        ' Writes the toggle state back to the station configuration.
        slBase.defs.MyPoste.PrintImages = cmd_PrintModImage.Pressed
    End Sub

    Private Sub cmd_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Export.Click
        Me.ExportGrid()
    End Sub

    Private Sub cmd_ExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_ExportExcel.Click
        Me.ExportExcelGrid()
    End Sub

    Private Sub cmd_SendMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SendMail.Click
        Me.EmailGrid()
    End Sub

    Private Sub cmd_SendDetailMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SendDetailMail.Click
        ' The detail flag is set only for this call; InternalEndPrintGrid also clears it when
        ' mailing completes.
        Me.printingDetail = True
        Me.EmailGrid()
        Me.printingDetail = False
    End Sub

    Private Sub cmd_SavePdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SavePdf.Click
        SavePdfGrid()
    End Sub

    Private Sub cmd_SavePdfDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SavePdfDetail.Click
        ' Same pattern as the detail mail: PostPrintGrid sees printingDetail and adds the detail
        ' pages.
        Me.printingDetail = True
        SavePdfGrid()
        Me.printingDetail = False
    End Sub

    Private Sub cmd_Cust1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Cust1.Click
        HandleCustomMenu1()
    End Sub

    Private Sub cmd_Cust2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Cust2.Click
        HandleCustomMenu2()
    End Sub

    Private Sub cmd_Cust3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Cust3.Click
        HandleCustomMenu3()
    End Sub

    Protected Overridable Sub HandleCustomMenu1()
    End Sub
    Protected Overridable Sub HandleCustomMenu2()
    End Sub

    Protected Overridable Sub HandleCustomMenu3()
    End Sub

#End Region

    ''' <summary>
    ''' Stores the keep-width flag for child and, when pressed, all column widths in grid column
    ''' order joined with ";", the separator LoadDialogOptions splits on.
    ''' </summary>
    Protected Overloads Sub SaveDialogOptions(ByVal child As Control)
        slBase.defs.gDialogOptMgr.SetOption(child, "KeepColWidth", cmd_keep_col_width.Pressed)
        If cmd_keep_col_width.Pressed Then
            Dim sOpt = New Syvoza.slTools.cStringSeparator(";")
            For i As Integer = 0 To fgResult.Cols.Count - 1
                sOpt.AddElement(fgResult.Cols(i).Width)
            Next
            slBase.defs.gDialogOptMgr.SetOption(child, "ColWidth", sOpt.Build())
        End If
    End Sub

    ''' <summary>
    ''' Must run after PrepareGrid, which drops and recreates every column. Widths are applied from
    ''' column 0 in order, and any conversion error or surplus value stops the loop silently,
    ''' leaving the remaining columns as they are.
    ''' </summary>
    Protected Overloads Sub LoadDialogOptions(ByVal child As Control)
        Dim w As String

        cmd_keep_col_width.Pressed = CBool(slBase.defs.gDialogOptMgr.GetOption(child, "KeepColWidth", "False"))

        If cmd_keep_col_width.Pressed Then
            Try
                w = slBase.defs.gDialogOptMgr.GetOption(child, "ColWidth", "")
                Dim idx As Integer = 0
                For Each ws In w.Split(";"c)
                    fgResult.Cols(idx).Width = CInt(ws)
                    idx += 1
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
