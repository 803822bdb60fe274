' Builds printable documents with the C1 preview engine: A4 pages with 10 mm margins, a three-cell
' footer (date, free text, page counter) and three shared text styles created once per instance.
' Callers add titles, text, rich text, charts and C1FlexGrid grids to the document body. They can
' also ask for preformatted RenderTable objects (headers, filters, model headers, order lines,
' plain column tables), fill their cells with the AddTable helpers and then append them. Every
' style choice goes through SetObjectTextStyle, which maps PrintStyleEnum values onto the shared
' styles or onto fonts built from the shared default font name and size. Grids are converted by
' GetGridRenderArea, and a PageChanged handler records a page change that happens while a grid is
' being placed in a table cell.
Imports System.Drawing.Printing
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase.defs
Imports Syvoza.slBase.defs.defs

''' <summary>
''' Classe pour impression d'une grille C1.
''' </summary>
Public Class CGridPrinter
    Inherits cPrinter

#Region "Constructors"

    ''' <summary>
    ''' Leaves _orientation at ModeAuto, so grids added later may be split across pages both
    ''' horizontally and vertically, and always installs the standard footer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        PrinterLoadPrintDefaults()
        PrinterAddStdFooter()
    End Sub

    ''' <summary>
    ''' Delegates with NoFooter set to False, so the standard footer is used.
    ''' </summary>
    Public Sub New(Orientation As EPrintMode)
        Me.New(Orientation, False)
    End Sub

    ''' <summary>
    ''' With NoFooter, the footer is a table with only 3 mm top padding and no text, instead of the
    ''' standard three-cell footer.
    ''' </summary>
    Public Sub New(Orientation As EPrintMode, NoFooter As Boolean)
        MyBase.New()
        PrinterLoadPrintDefaults()
        If NoFooter Then
            PrinterAddEmptyFooter()
        Else
            PrinterAddStdFooter()
        End If
        _orientation = Orientation

        ' Only ModeLandscape turns the page to landscape here; GetGridRenderArea can still switch
        ' the document to landscape later when a grid cannot be laid out.
        If Orientation = EPrintMode.ModeLandscape Then
            printDoc.PageLayout.PageSettings.Landscape = True
        End If
    End Sub

#End Region

#Region "Declarations"

    ''' <summary>
    ''' Set only by the constructor; GetGridRenderArea reads it to decide whether grids may break
    ''' across pages.
    ''' </summary>
    Private ReadOnly _orientation As EPrintMode = EPrintMode.ModeAuto
    ''' <summary>
    ''' Thin black solid border shared by every boxed table built here.
    ''' </summary>
    Private ReadOnly _borderDef As New LineDef(New Unit("0.2mm"), Color.Black, Drawing2D.DashStyle.Solid)
    ''' <summary>
    ''' True only while AddTableGrid is converting and inserting a grid; PageChanged reads it.
    ''' </summary>
    Private _addingGridToTable As Boolean
    ''' <summary>
    ''' Set by PageChanged during an AddTableGrid call and reset at the start of each call.
    ''' </summary>
    Private _cancelingAdd As Boolean
    ''' <summary>
    ''' Gray background with a bold font two points above the default size; used for title rows and
    ''' by AddParagraphText.
    ''' </summary>
    Private _styleRowTitle As Style
    Private _styleNormal As Style
    Private _styleBold As Style

    ''' <summary>
    ''' Shared by all instances: a change affects styles created by later constructors and fonts
    ''' built later by SetObjectTextStyle, but not the three styles an existing instance already
    ''' created.
    ''' </summary>
    Private Shared _defaultFontName As String = "Tahoma"
    Private Shared _defaultFontSize As Integer = 9
    ''' <summary>
    ''' Bottom spacing, as a unit string, that AddText adds when newLineAfter is True.
    ''' </summary>
    Private _defaultLineSpacing As String = "3mm"
    Private _footerString As String
    ''' <summary>
    ''' Copied into each grid printable at conversion time, so it must be set before AddGrid or
    ''' AddTableGrid to affect that grid.
    ''' </summary>
    Private _hideZeroOnPrint As Boolean = False

    ''' <summary>
    ''' Aliases carry the value of the style they name, so SetObjectTextStyle cannot tell them
    ''' apart: Header, psBold and Grid act exactly as Bold, GrTitre1 as Title. Normal, Color and
    ''' None have no case of their own and end in the normal style.
    ''' </summary>
    Public Enum PrintStyleEnum
        None
        Normal
        Bold
        Underline
        Centered
        Title
        TitleCentered
        Color
        Mag
        Right
        Italic
        eBigBold = Title
        ' Names used by the other parts for the same styles.
        Big = Title
        Titre = Title
        GrTitre1 = Title
        GrTitre2 = Mag
        Header = Bold
        psBold = Bold
        sPrixTTC = Bold
        PrintStyleLabelLeft = Bold
        Grid = Bold
        PrintStyleNone = None
    End Enum

    ''' <summary>
    ''' Only FullWidth and AlignLeft change how GetGridRenderArea lays out a grid; every alias
    ''' equals Centered.
    ''' </summary>
    Public Enum PrintGridPosition
        Centered
        FullWidth
        AlignLeft
        ' The grid follows the previous element in the flow, centred like the default.
        SameRowAsPreviousElement = Centered
        Center = Centered
        pgpNORMAL = Centered
    End Enum

#End Region

#Region "PublicProperties"

    Public Shared Property DefaultFontName As String
        Get
            Return _defaultFontName
        End Get
        Set(ByVal Value As String)
            _defaultFontName = Value
        End Set
    End Property

    Public Shared Property DefaultFontSize As Integer
        Get
            Return _defaultFontSize
        End Get
        Set(ByVal value As Integer)
            _defaultFontSize = value
        End Set
    End Property

    Public Property DefaultLineSpacing As String
        Get
            Return _defaultLineSpacing
        End Get
        Set(value As String)
            _defaultLineSpacing = value
        End Set
    End Property

    ''' <summary>
    ''' The setter also writes the middle cell of the current page footer, so a value set after
    ''' construction still reaches the standard footer; a last-page footer built by
    ''' AddElementToBottom copies the value only when it is built.
    ''' </summary>
    Public Property FooterString As String
        Get
            Return _footerString
        End Get
        Set
            _footerString = Value
            If printDoc.PageLayout.PageFooter IsNot Nothing Then
                CType(printDoc.PageLayout.PageFooter, RenderTable).Cells(0, 1).Text = Value
            End If
        End Set
    End Property

    Public Property HideZeroOnPrint As Boolean
        Get
            Return _hideZeroOnPrint
        End Get
        Set
            _hideZeroOnPrint = Value
        End Set
    End Property

#End Region

#Region "PrintLayoutStuff"

    ''' <summary>
    ''' Runs from every constructor right after the base constructor. The base defaults are applied
    ''' first, then overridden with point units, no user reflow, A4 and 10 mm margins. The three
    ''' child styles are created here, so they exist before any footer, table or text is styled.
    ''' </summary>
    Protected Overrides Sub PrinterLoadPrintDefaults()
        MyBase.PrinterLoadPrintDefaults()
        ' The font is taken from the shared properties as they are at construction time.
        printDoc.Style.Font = New Font(DefaultFontName, DefaultFontSize, FontStyle.Regular)
        With printDoc
            .DefaultUnit = UnitTypeEnum.Point
            .DisableUserReflow = True
            .DocumentInfo.Title = "Impression Detail II"


            With .PageLayout.PageSettings
                .PaperKind = PaperKind.A4
                .TopMargin = "10mm"
                .BottomMargin = "10mm"
                .LeftMargin = "10mm"
                .RightMargin = "10mm"
            End With
        End With

        ' Created as children of the document style, so each inherits whatever it does not set
        ' itself.
        _styleRowTitle = printDoc.Style.Children.Add()
        _styleRowTitle.BackColor = Color.Gainsboro
        _styleRowTitle.Font = New Font(DefaultFontName, DefaultFontSize + 2, FontStyle.Bold)

        _styleBold = printDoc.Style.Children.Add()
        _styleBold.Font = New Font(DefaultFontName, DefaultFontSize, FontStyle.Bold)

        _styleNormal = printDoc.Style.Children.Add()
        _styleNormal.Font = New Font(DefaultFontName, DefaultFontSize, FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' The table is formatted before its top padding is set, because FormatFooterTable resets all
    ''' padding to zero and would erase the 3 mm.
    ''' </summary>
    Private Sub PrinterAddStdFooter()
        Dim footerTable As New RenderTable(printDoc)
        FormatFooterTable(footerTable)
        footerTable.Style.Padding.Top = "3mm"
        printDoc.PageLayout.PageFooter = footerTable
    End Sub

    ''' <summary>
    ''' Fills one row of three cells: the short date at the moment the footer is built, the
    ''' FooterString value and a page counter. The outer columns take 15% each and the middle one
    ''' gets no explicit width. The row uses a fixed 10 pt italic font instead of DefaultFontSize.
    ''' </summary>
    Private Sub FormatFooterTable(footerTable As RenderTable)
        With footerTable
            .Style.Padding.All = "0mm"
            .Style.Padding.Bottom = "3mm"
            .Rows(0).Style.GridLines.Top = LineDef.Default
            .Rows(0).CellStyle.Padding.Left = "5mm"
            .Rows(0).CellStyle.Padding.Right = "5mm"
            .Rows(0).Style.Font = New Font(DefaultFontName, 10, FontStyle.Italic)

            .Cols(0).Width = New Unit("15%parent")

            .Cols(2).Width = New Unit("15%parent")

            .Cells(0, 0).Style.TextAlignHorz = AlignHorzEnum.Left
            ' ToShortDateString follows the current culture, and the date is fixed when the footer
            ' is created, not when pages print.
            .Cells(0, 0).Text = Now.ToShortDateString

            .Cells(0, 1).Style.TextAlignHorz = AlignHorzEnum.Center
            .Cells(0, 1).Text = FooterString

            .Cells(0, 2).Style.TextAlignHorz = AlignHorzEnum.Right
            ' [PageNo] and [PageCount] are tags the C1 preview engine replaces with the page
            ' number and page total when pages are generated.
            .Cells(0, 2).Text = "Page [PageNo] de [PageCount]"
        End With
    End Sub
    ''' <summary>
    ''' No cell is filled, so only the 3 mm top padding of this footer shows.
    ''' </summary>
    Private Sub PrinterAddEmptyFooter()
        Dim footerTable As New RenderTable(printDoc)
        footerTable.Style.Padding.Top = "3mm"
        printDoc.PageLayout.PageFooter = footerTable
    End Sub

    ''' <summary>
    ''' Clears the date only in the regular page footer; a last-page footer from AddElementToBottom
    ''' has already blanked its own date cell.
    ''' </summary>
    Public Sub DoNotPrintDateInFooter()
        If printDoc.PageLayout.PageFooter IsNot Nothing Then
            CType(printDoc.PageLayout.PageFooter, RenderTable).Cells(0, 0).Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds a separate footer for the last page: the standard footer row preceded by a new first
    ''' row that spans every column and holds ro. It casts the current page footer to RenderTable to
    ''' read its shape, and it always returns 0.
    ''' </summary>
    Public Function AddElementToBottom(ro As RenderObject) As Integer
        Dim ft As New RenderTable(printDoc)
        FormatFooterTable(ft)

        With ft
            ' The date cell of this copy is cleared, so the last page shows no date.
            .Cells(0, 0).Text = ""
            ' Two rows means AddInfoToFooter has already appended its info line to the page
            ' footer, so that line is copied here. If AddInfoToFooter runs after this method, it
            ' appends the line to this last-page footer itself.
            If CType(printDoc.PageLayout.PageFooter, RenderTable).Rows.Count = 2 Then
                .Cells(1, 0).SpanCols = CType(printDoc.PageLayout.PageFooter, RenderTable).Cols.Count
                .Cells(1, 0).Text = CType(printDoc.PageLayout.PageFooter, RenderTable).Cells(1, 0).Text
                SetObjectTextStyle(.Cells(1, 0).Style, PrintStyleEnum.Normal)
                SetObjectTextStyle(.Cells(1, 0).Style, PrintStyleEnum.Centered)
            End If
        End With
        ' Inserted after the copy, so the footer row moves to row 1 and a copied info line moves
        ' from row 1 to row 2.
        ft.Rows.Insert(0, 1)
        With ft
            ' Spans the column count of the regular page footer (three for the standard footer),
            ' so ro gets the full width.
            .Cells(0, 0).SpanCols = CType(printDoc.PageLayout.PageFooter, RenderTable).Cols.Count
            .Rows(0).CellStyle.Padding.Bottom = "3mm"

            .Cells(0, 0).RenderObject = ro
        End With

        ' A new PageLayout replaces any earlier last-page layout, so a second call discards the
        ' element added by the first.
        printDoc.PageLayouts.LastPage = New PageLayout
        printDoc.PageLayouts.LastPage.PageFooter = ft

        Return 0
    End Function

    ''' <summary>
    ''' Joins the non-empty values into one line separated by "  -  " and appends it as a new
    ''' full-width, centered row to the page footer and, when present, to the last-page footer. A
    ''' capital that parses as a number is formatted as currency in the current culture; otherwise
    ''' it is printed as given. Example: capital "1000", siret "123", tva and ape empty give
    ''' "Capital: " plus the currency text, then "  -  Siret: 123".
    ''' </summary>
    Public Sub AddInfoToFooter(strCapital As String, siret As String, tva As String, ape As String)
        Dim txt As String = ""
        Dim separ As String = ""

        If Not String.IsNullOrEmpty(strCapital) Then
            txt &= "Capital: "
            Dim testCapital As Double
            If Double.TryParse(strCapital, testCapital) Then
                txt &= String.Format("{0:c}", testCapital)
            Else
                txt &= strCapital
            End If
            separ = "  -  "
        End If

        If Not String.IsNullOrEmpty(siret) Then
            txt &= separ & "Siret: " & siret
            separ = "  -  "
        End If

        If Not String.IsNullOrEmpty(tva) Then
            txt &= separ & "N° TVA: " & tva
            separ = "  -  "
        End If

        If Not String.IsNullOrEmpty(ape) Then
            txt &= separ & "Code APE: " & ape
            separ = "  -  "
        End If

        ' When every value is empty nothing is appended, so the footers keep their row count and
        ' AddElementToBottom finds no second row to copy.
        If txt.Length = 0 Then
            Exit Sub
        End If


        Dim rTable As RenderTable
        Dim index As Integer

        ' On ajoute au pied de page présent
        If printDoc.PageLayout.PageFooter IsNot Nothing Then
            rTable = printDoc.PageLayout.PageFooter
            ' Rows.Count is the index just past the last row; writing a cell there adds the new
            ' row, and the span then covers every column.
            index = rTable.Rows.Count
            rTable.Cells(index, 0).SpanCols = rTable.Cols.Count
            rTable.Cells(index, 0).Text = txt
            ' Normal sets the parent style first, then Centered adds only the horizontal
            ' alignment.
            SetObjectTextStyle(rTable.Cells(index, 0).Style, PrintStyleEnum.Normal)
            SetObjectTextStyle(rTable.Cells(index, 0).Style, PrintStyleEnum.Centered)
        End If

        ' On ajoute au dernier pied de page (meme conditions qu'au pied de page)
        If printDoc.PageLayouts.LastPage IsNot Nothing Then
            If printDoc.PageLayouts.LastPage.PageFooter IsNot Nothing Then
                rTable = printDoc.PageLayouts.LastPage.PageFooter
                index = rTable.Rows.Count
                rTable.Cells(index, 0).SpanCols = rTable.Cols.Count
                rTable.Cells(index, 0).Text = txt
                SetObjectTextStyle(rTable.Cells(index, 0).Style, PrintStyleEnum.Normal)
                SetObjectTextStyle(rTable.Cells(index, 0).Style, PrintStyleEnum.Centered)
            End If
        End If


    End Sub


#End Region

#Region "RenderObjectForPrint"

    ''' <summary>
    ''' conteneur pour l'en-tete de page contenant titre et filtres
    ''' </summary>
    ''' <returns>Rendertable de l'en-tete</returns>
    Public Function PrepareHeaderTable() As RenderTable
        ' Short form that gives the narrower, 75% header.
        Return PrepareHeaderTable(False)
    End Function
    ''' <summary>
    ''' Returns an empty boxed container, 98% or 75% of its parent width, centered, gray, never
    ''' split horizontally, with 5 mm below it. The Prepare methods below start from it and add
    ''' columns and text.
    ''' </summary>
    Public Function PrepareHeaderTable(isLargeHeader As Boolean) As RenderTable
        Dim rTable As New RenderTable(printDoc)

        With rTable
            If isLargeHeader Then
                .Width = New Unit("98%parent")
            Else
                .Width = New Unit("75%parent")
            End If

            .SplitHorzBehavior = SplitBehaviorEnum.Never
            .Style.BackColor = Color.Gainsboro
            .Style.Spacing.All = 0
            .Style.Spacing.Bottom = "5mm"
            .Style.FlowAlign = FlowAlignEnum.Center
            .CellStyle.Padding.Left = "1mm"
            .CellStyle.Padding.Right = 0
            .CellStyle.Padding.Top = 0
            .CellStyle.Padding.Bottom = "1mm"
            .Style.Borders.All = _borderDef
        End With

        Return rTable
    End Function

    ''' <summary>
    ''' conteneur pour les filtres statistique
    ''' </summary>
    ''' <param name="title">titre du tableau</param>
    ''' <param name="statJour">Ajout des lignes de statistique de ventes</param>
    ''' <param name="regl">Ajout des lignes de stat de settlements</param>
    ''' <returns>Rendertable contenant le tableau rempli</returns>
    Public Function PrepareStatHeaderTable(title As String, statJour As Boolean, regl As Boolean) As RenderTable
        ' The title row spans all four columns and takes the title style. Rows 1 to 4 get labels
        ' in columns 0 and 2, and columns 1 and 3 are left empty and bold for the caller's values.
        ' The widths add up to 100%, and with both flags False only the title row is filled.
        Dim rTable As RenderTable = PrepareHeaderTable(True)
        With rTable
            .Cols.Count = 4

            .Cols(0).Width = New Unit("15%parent")
            .Cols(2).Width = New Unit("15%parent")

            .Cols(1).Width = New Unit("35%parent")
            .Cols(3).Width = New Unit("35%parent")

            .Cells(0, 0).SpanCols = .Cols.Count
            .Cells(0, 0).Text = title
            .Rows(0).Style.Parent = _styleRowTitle
            .Rows(0).Style.AmbientParent = _styleRowTitle


            If statJour Then
                SetObjectTextStyle(.Cols(1).Style, PrintStyleEnum.Bold)
                .Cells(1, 0).Text = "Remises: "
                .Cells(2, 0).Text = "Nbre ventes: "
                .Cells(3, 0).Text = "Nbre pièces: "
                .Cells(4, 0).Text = "Nbre pces/vte: "
            End If

            If regl Then
                SetObjectTextStyle(.Cols(3).Style, PrintStyleEnum.Bold)
                .Cells(1, 2).Text = "Espèces: "
                .Cells(2, 2).Text = "Chèques: "
                .Cells(3, 2).Text = "C. Crédit: "
                .Cells(4, 2).Text = "Av/Ac: "
            End If


        End With

        Return rTable
    End Function

    ''' <summary>
    ''' conteneur pour les filtres article
    ''' </summary>
    ''' <param name="cb">Code barre a mettre dans le tableau de filtres</param>
    ''' <returns>Rendertable contenant le tableau rempli</returns>
    Public Function PrepareFilterTable(cb As Long) As RenderTable
        ' Two-column box with the label in column 0 and the barcode in column 1, printed bold; VB
        ' converts the Long to text when it is assigned.
        Dim rTable As RenderTable = PrepareHeaderTable()
        With rTable
            .Cols.Count = 2

            .Cols(0).Width = New Unit("10%parent")
            .Cols(1).Width = New Unit("90%parent")

            .Cells(0, 0).Text = "Code Barre:"
            .Cells(0, 1).Text = cb
            SetObjectTextStyle(.Cols(1).Style, PrintStyleEnum.Bold)

        End With

        Return rTable

    End Function

    ''' <summary>
    ''' conteneur pour les filtres article
    ''' </summary>
    ''' <param name="fourn">Fournisseur</param>
    ''' <param name="cat">catégorie</param>
    ''' <param name="scat">Sous-Catégorie</param>
    ''' <param name="model">Modèle</param>
    ''' <param name="crit">Critère</param>
    ''' <param name="obs">Observation</param>
    ''' <returns>Rendertable contenant le tableau rempli</returns>
    Public Function PrepareFilterTable(fourn As String, cat As String, scat As String, model As String, crit As String, obs As String) As RenderTable
        ' Fills up to three rows of label/value pairs in four columns, with the values in columns
        ' 1 and 3 in bold. The supplier pair is written only when Utils.CanShowFourn returns True,
        ' and the criterion pair only for a non-empty crit.
        Dim rTable As RenderTable = PrepareHeaderTable()
        With rTable
            .Cols.Count = 4

            .Cols(0).Width = New Unit("17%parent")
            .Cols(1).Width = New Unit("33%parent")
            .Cols(2).Width = New Unit("16%parent")
            .Cols(3).Width = New Unit("34%parent")

            If Utils.CanShowFourn() Then
                .Cells(0, 0).Text = "Fournisseur:"
            End If
            .Cells(1, 0).Text = "Catégorie:"
            If Utils.CanShowFourn() Then
                .Cells(0, 1).Text = fourn
            End If
            .Cells(1, 1).Text = cat
            .Cells(0, 2).Text = "Modèle:"
            .Cells(1, 2).Text = "Sous Cat.:"
            .Cells(2, 2).Text = "Observation:"
            .Cells(0, 3).Text = model
            .Cells(1, 3).Text = scat
            .Cells(2, 3).Text = obs
            ' crit.Length is converted to Boolean, so any length above zero counts as True; the
            ' Nothing test comes first, so Length is never read on a null string.
            If crit IsNot Nothing AndAlso crit.Length Then
                .Cells(2, 0).Text = "Critère:"
                .Cells(2, 1).Text = crit
            End If
            SetObjectTextStyle(.Cols(1).Style, PrintStyleEnum.Bold)
            SetObjectTextStyle(.Cols(3).Style, PrintStyleEnum.Bold)

        End With

        Return rTable

    End Function

    ''' <summary>
    ''' Preparation d'un tableau pour une colonne
    ''' </summary>
    ''' <param name="couleur">Couleur de la colonne</param>
    ''' <returns>RenderTable prêt a recevoir les éléments de la colonnes</returns>
    Public Function PrepareCTLTable(couleur As String) As RenderTable
        ' Two-row box. Row 0 shows the colour label and value on dark gray in the two middle
        ' columns, and row 1 is left for the caller's content and may split across pages. Row 0
        ' asks for a page break before it and row 1 for one after it, so each colour block starts
        ' a page and whatever follows starts on the next.
        Dim rTable As New RenderTable(printDoc)
        With rTable
            .Width = New Unit("98%parent")
            .SplitHorzBehavior = SplitBehaviorEnum.Never

            .Style.Spacing.All = 0
            .Style.Spacing.Bottom = "2mm"
            .Style.FlowAlign = FlowAlignEnum.Center


            .CellStyle.Padding.Left = "1mm"
            .CellStyle.Padding.Right = "1mm"
            .CellStyle.Padding.Top = 0
            .CellStyle.Padding.Bottom = 0

            .Cols.Count = 4

            .Cols(0).Width = New Unit("35%parent")
            .Cols(1).Width = New Unit("10%parent")
            .Cols(2).Width = New Unit("20%parent")
            .Cols(3).Width = New Unit("35%parent")

            .Style.Borders.All = _borderDef

            .Cells(0, 1).Text = "Couleur:"
            .Cells(0, 2).Text = couleur

            SetObjectTextStyle(.Cols(2).Style, PrintStyleEnum.Bold)

            .Cells(0, 1).Style.BackColor = Color.DarkGray
            .Cells(0, 2).Style.BackColor = Color.DarkGray

            .Rows.Count = 2
            .Rows(0).PageBreakBehavior = PageBreakBehaviorEnum.Before
            .Rows(1).PageBreakBehavior = PageBreakBehaviorEnum.After
            .Rows(1).SplitBehavior = SplitBehaviorEnum.SplitIfNeeded
            .Rows(1).Style.Spacing.Top = "1mm"

        End With

        Return rTable
    End Function

    ''' <summary>
    ''' Three columns, with widths given only for columns 1 and 2 and the middle one in bold; 8 mm
    ''' of spacing follows the table.
    ''' </summary>
    Public Function PrepareAdressHeader() As RenderTable
        Dim rTable As New RenderTable(printDoc)
        With rTable
            .Width = New Unit("98%parent")
            .Cols.Count = 3
            .Cols(1).Width = New Unit("10%parent")
            .Cols(2).Width = New Unit("33%parent")
            .Style.Spacing.All = 0
            .Style.Spacing.Bottom = "8mm"
            SetObjectTextStyle(.Cols(1).Style, PrintStyleEnum.Bold)
        End With

        Return rTable
    End Function

    ''' <summary>
    ''' A full-width table that may split neither horizontally nor vertically, so it is kept in one
    ''' piece.
    ''' </summary>
    Public Function PrepareBasFacture() As RenderTable
        Dim rTable As New RenderTable(printDoc)
        With rTable
            .Width = New Unit("100%parent")
            .Style.Spacing.All = 0
            .SplitHorzBehavior = SplitBehaviorEnum.Never
            .SplitVertBehavior = SplitBehaviorEnum.Never
        End With

        Return rTable
    End Function

    ''' <summary>
    ''' The layout depends on whether imageFileName exists. With an image, labels and values stack
    ''' in columns 0 and 1, and the image fills columns 2 and 3 across the filled rows: 4, 5 or 6
    ''' rows, where longueur counts only when couleur is given. Without an image, two label/value
    ''' pairs share each row, giving 2 or 3 rows. A null fourn leaves the supplier pair empty.
    ''' </summary>
    Public Function PrepareModelHeader(fourn As String, cat As String, sCat As String, model As String, couleur As String, longueur As String, imageFileName As String) As RenderTable
        Dim rTable As New RenderTable(printDoc)
        With rTable
            .Width = New Unit("98%parent")
            .SplitHorzBehavior = SplitBehaviorEnum.Never
            .Style.Spacing.All = 0
            .Style.Spacing.Bottom = "5mm"
            .Style.FlowAlign = FlowAlignEnum.Center
            .CellStyle.Padding.Left = "1mm"
            .CellStyle.Padding.Right = 0
            .CellStyle.Padding.Top = 0
            .CellStyle.Padding.Bottom = 0

            .Cols.Count = 4

            .Cols(0).Width = New Unit("10%parent")
            .Cols(2).Width = New Unit("10%parent")
            .Cols(1).Width = New Unit("40%parent")
            .Cols(3).Width = New Unit("40%parent")

            .Style.Borders.All = _borderDef

            If My.Computer.FileSystem.FileExists(imageFileName) Then

                If fourn IsNot Nothing Then
                    .Cells(0, 0).Text = "Fournisseur:"
                End If
                .Cells(1, 0).Text = "Catégorie:"
                .Cells(2, 0).Text = "Sous Cat.:"
                .Cells(3, 0).Text = "Modèle:"
                If fourn IsNot Nothing Then
                    .Cells(0, 1).Text = fourn
                End If
                .Cells(1, 1).Text = cat
                .Cells(2, 1).Text = sCat
                .Cells(3, 1).Text = model

                If couleur Is Nothing Then
                    .Rows.Count = 4
                    ' The last filled row gets the bottom border, closing the box above the spacer
                    ' row added at the end.
                    .Rows(3).CellStyle.Borders.Bottom = _borderDef
                Else
                    If longueur Is Nothing Then
                        .Rows.Count = 5
                        .Rows(4).CellStyle.Borders.Bottom = _borderDef
                    Else
                        .Rows.Count = 6
                        .Cells(5, 0).Text = "Longueur:"
                        .Cells(5, 1).Text = longueur
                        .Rows(5).CellStyle.Borders.Bottom = _borderDef

                    End If

                    .Cells(4, 0).Text = "Couleur:"
                    .Cells(4, 1).Text = couleur
                End If

                SetObjectTextStyle(.Cols(1).Style, PrintStyleEnum.Bold)

                ' SpanRows is read before the spacer row is added, so the image covers only the
                ' filled rows; with couleur and longueur both given, that is rows 0 to 5, and the
                ' spacer becomes row 6.
                .Cells(0, 2).SpanCols = 2
                .Cells(0, 2).SpanRows = .Rows.Count
                .Cells(0, 2).Style.Spacing.Bottom = "1mm"
                AddTableImage(rTable, 0, 2, imageFileName)
            Else
                If fourn IsNot Nothing Then
                    .Cells(0, 0).Text = "Fournisseur:"
                End If
                .Cells(1, 0).Text = "Catégorie:"
                .Cells(0, 2).Text = "Sous Cat.:"
                .Cells(1, 2).Text = "Modèle:"
                If fourn IsNot Nothing Then
                    .Cells(0, 1).Text = fourn
                End If
                .Cells(1, 1).Text = cat
                .Cells(0, 3).Text = sCat
                .Cells(1, 3).Text = model

                If couleur Is Nothing Then
                    .Rows.Count = 2
                    .Rows(1).CellStyle.Borders.Bottom = _borderDef
                Else

                    .Rows.Count = 3
                    .Cells(2, 0).Text = "Couleur:"
                    .Cells(2, 1).Text = couleur

                    ' In this layout longueur is shown only when couleur is also given, because
                    ' the two share the colour row.
                    If longueur IsNot Nothing Then
                        .Cells(2, 2).Text = "Longueur:"
                        .Cells(2, 3).Text = longueur
                    Else
                        .Cells(2, 2).Text = ""
                        .Cells(2, 3).Text = ""
                    End If
                    .Rows(2).CellStyle.Borders.Bottom = _borderDef
                End If

                SetObjectTextStyle(.Cols(1).Style, PrintStyleEnum.Bold)
                SetObjectTextStyle(.Cols(3).Style, PrintStyleEnum.Bold)
            End If

            ' Adds an empty trailing row; the first row is set to break before and every later row
            ' to break after.
            .Rows.Count += 1
            .Rows(0).PageBreakBehavior = PageBreakBehaviorEnum.Before
            For index = 1 To .Rows.Count - 1
                .Rows(index).PageBreakBehavior = PageBreakBehaviorEnum.After
            Next

            ' RowGroups(start, count) covers Rows.Count - 1 rows from row 0, so every row except
            ' the trailing empty one gets the gray background.
            .RowGroups(0, .Rows.Count - 1).Style.BackColor = Color.Gainsboro


        End With

        Return rTable
    End Function


    ''' <summary>
    ''' Loads the file into a Bitmap and passes it on; a missing file or a load failure leaves the
    ''' cell without an image and raises nothing.
    ''' </summary>
    Public Shared Sub AddTableImage(table As RenderTable, row As Integer, col As Integer, fileName As String)
        If My.Computer.FileSystem.FileExists(fileName) Then
            Try
                Dim bmp As New Bitmap(fileName)
                AddTableImage(table, row, col, bmp)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The image becomes the cell background, stretched both ways and centered vertically, so the
    ''' cell size, not the image size, sets the printed size.
    ''' </summary>
    Public Shared Sub AddTableImage(table As RenderTable, row As Integer, col As Integer, img As System.Drawing.Image)

        With table.Cells(row, col).Style
            .BackgroundImage = img
            .BackgroundImageAlign.StretchHorz = True
            .BackgroundImageAlign.StretchVert = True
            .BackgroundImageAlign.AlignVert = ImageAlignVertEnum.Center
        End With
    End Sub

    ''' <summary>
    ''' Converts the grid and puts it in the given cell, lets that row split across pages, and spans
    ''' from col to the last column (col 1 in a four-column table spans 3). During the conversion
    ''' _addingGridToTable lets PageChanged record a page change; when one was recorded, the page
    ''' break setting of the table's first row is reset to None.
    ''' </summary>
    Public Sub AddTableGrid(table As RenderTable, row As Integer, col As Integer, fg As C1.Win.C1FlexGrid.C1FlexGrid, Optional style As PrintGridPosition = PrintGridPosition.Centered)
        _addingGridToTable = True
        _cancelingAdd = False

        table.Rows(row).SplitBehavior = SplitBehaviorEnum.SplitIfNeeded
        table.Cells(row, col).RenderObject = GetGridRenderArea(fg, style)

        If _cancelingAdd Then
            table.Rows(0).PageBreakBehavior = PageBreakBehaviorEnum.None
        End If

        table.Cells(row, col).SpanCols = table.Cols.Count - col
        _addingGridToTable = False
    End Sub

    ''' <summary>
    ''' FullWidth stretches the grid to the page width, and the returned area is then set never to
    ''' split vertically.
    ''' </summary>
    Public Sub AddTableGridWithoutBreak(table As RenderTable, row As Integer, col As Integer, fg As C1.Win.C1FlexGrid.C1FlexGrid)
        AddTableGrid(table, row, col, fg, PrintGridPosition.FullWidth)
        table.Cells(row, col).RenderObject.SplitVertBehavior = SplitBehaviorEnum.Never
    End Sub

    ''' <summary>
    ''' extendToEnd spans the cell from col to the last column.
    ''' </summary>
    Public Sub AddTableText(table As RenderTable, row As Integer, col As Integer, text As String, Optional printstyle As PrintStyleEnum = PrintStyleEnum.Normal, Optional extendToEnd As Boolean = False)

        With table
            .Cells(row, col).Text = text
            SetObjectTextStyle(.Cells(row, col).Style, printstyle)
            If extendToEnd Then
                .Cells(row, col).SpanCols = .Cols.Count - col
            End If
        End With

    End Sub

    ''' <summary>
    ''' Appends a new row whose single cell spans every column and holds obj, with a page break
    ''' after that row.
    ''' </summary>
    Public Sub AddTableObject(table As RenderTable, obj As RenderObject)
        Dim row As Integer = table.Rows.Count
        table.Cells(row, 0).SpanCols = table.Cols.Count
        table.Rows(row).PageBreakBehavior = PageBreakBehaviorEnum.After
        table.Cells(row, 0).RenderObject = obj
    End Sub

    ''' <summary>
    ''' Computes order-line column widths as percentages of the parent. The base layout has 3
    ''' columns (title 16, description 74, unit 10) or, with descriptionInCols, 8 columns (title 7,
    ''' six description columns sharing 80, unit 7). Each optional column takes its width from the
    ''' description share and comes after the base columns: the optional pair (18 and 10), then the
    ''' warehouse column, then one column per price shown. Example: base layout with two prices
    ''' gives 5 columns at 16/48/10/13/13, which adds up to 100.
    ''' </summary>
    Public Function PrepareTableLignesBon(showPABrut As Boolean, showPANet As Boolean, showPV As Boolean, Optional isDorsatecBLC As Boolean = False, Optional showEntrepot As Boolean = False, Optional descriptionInCols As Boolean = False) As RenderTable
        Dim rTable As New RenderTable(printDoc)

        Dim nbrCols As Integer
        Dim descIndex As Integer
        Dim descriptionWidth As Integer = 0
        Dim lineTitleColsWidth As Integer
        Dim lineUnitCellWidth As Integer
        Dim descriptionTitleWidth As Integer
        Dim warehouseColWidth As Integer

        If descriptionInCols Then
            nbrCols = 8
            descriptionWidth = 80
            lineTitleColsWidth = 8
            descriptionTitleWidth = 7
            lineUnitCellWidth = 7
            warehouseColWidth = 13
        Else
            nbrCols = 3
            descriptionWidth = 74
            lineTitleColsWidth = 13
            descriptionTitleWidth = 16
            lineUnitCellWidth = 10
            warehouseColWidth = 20
        End If

        ' initialisation par reference, sera incrémentée après calculs de nombre de cols
        descIndex = nbrCols

        ' pabrut 
        If (showPABrut) Then
            nbrCols += 1
            descriptionWidth -= lineTitleColsWidth
        End If

        ' pv
        If (showPV) Then
            nbrCols += 1
            descriptionWidth -= lineTitleColsWidth
        End If

        ' panet
        If (showPANet) Then
            nbrCols += 1
            descriptionWidth -= lineTitleColsWidth
        End If

        ' damel et BLC
        If isDorsatecBLC Then
            nbrCols += 2
            ' The pair removes its two fixed widths, 18 and 10, from the description share.
            descriptionWidth -= 18 + 10
        End If

        ' Entrepot
        If (showEntrepot) Then
            nbrCols += 1
            descriptionWidth -= warehouseColWidth
        End If

        Dim currentCol As Integer

        With rTable
            .Width = New Unit("98%page")
            .SplitHorzBehavior = SplitBehaviorEnum.Never

            .Style.Spacing.All = 0
            .Style.Spacing.Bottom = "5mm"
            .Style.FlowAlign = FlowAlignEnum.Center
            .ColumnSizingMode = TableSizingModeEnum.Squished

            .CellStyle.Padding.Left = "2mm"
            .CellStyle.Padding.Right = "1mm"
            .CellStyle.Padding.Top = 0
            .CellStyle.Padding.Bottom = "1mm"

            .Cols.Count = nbrCols

            If descriptionInCols Then
                .Cols(0).Width = New Unit($"{descriptionTitleWidth}%parent")

                ' Example with no optional column: 80 / 6 is about 13.33, so columns 1 to 5 get
                ' 13.33% and column 6 gets 9.33%.
                Dim lineColWidth As Double = descriptionWidth / 6
                ' Interpolation formats the Double in the current culture, which may use a decimal
                ' comma; the comma is replaced by a point before the unit string is parsed.
                Dim lineColWidthUnit As Unit = New Unit($"{lineColWidth}%parent".Replace(",", "."))
                For timeIndex = 1 To 5
                    .Cols(timeIndex).Width = lineColWidthUnit
                Next
                ' Column 6 is 4 percentage points narrower than the other description columns.
                .Cols(6).Width = New Unit($"{lineColWidth - 4}%parent".Replace(",", "."))

                .Cols(7).Width = New Unit($"{lineUnitCellWidth}%parent")
                CType(.Cols(7), TableVector).Style.TextAlignHorz = AlignHorzEnum.Right
            Else
                .Cols(0).Width = New Unit($"{descriptionTitleWidth}%parent")
                .Cols(1).Width = New Unit($"{descriptionWidth}%parent")
                .Cols(2).Width = New Unit($"{lineUnitCellWidth}%parent")
                CType(.Cols(2), TableVector).Style.TextAlignHorz = AlignHorzEnum.Right
            End If

            ' descIndex still equals the base column count here, so the pair goes right after the
            ' base columns, and descIndex then moves past it.
            If isDorsatecBLC Then
                .Cols(descIndex).Width = New Unit("18%parent")
                CType(.Cols(descIndex), TableVector).Style.TextAlignHorz = AlignHorzEnum.Right

                .Cols(descIndex + 1).Width = New Unit("10%parent")


                descIndex += 2
            End If

            If (showEntrepot) Then
                .Cols(descIndex).Width = New Unit($"{warehouseColWidth}%parent")
                descIndex += 1
            End If

            currentCol = descIndex
            ' The remaining columns up to nbrCols - 1 are the price columns, one per price flag
            ' set, all right aligned.
            For timeIndex = currentCol To nbrCols - 1
                .Cols(timeIndex).Width = New Unit($"{lineTitleColsWidth}%parent")
                CType(.Cols(timeIndex), TableVector).Style.TextAlignHorz = AlignHorzEnum.Right
            Next

        End With

        Return rTable
    End Function
    ''' <summary>
    ''' A fixed ten-column layout: columns 0 and 2 to 5 get 65 / 6, about 10.83%, column 1 gets 8%,
    ''' and column 6 gets about 6.83%. Columns 7 to 9 then get 8%, 7% and 13%, and the first two of
    ''' those are right aligned. The decimal comma is replaced as in PrepareTableLignesBon.
    ''' </summary>
    Public Function PrepareTableLignesBonBCIEntrepotToto(showPABrut As Boolean, showPANet As Boolean, showPV As Boolean, Optional isDorsatecBLC As Boolean = False, Optional showEntrepot As Boolean = False, Optional descriptionInCols As Boolean = False) As RenderTable
        Dim rTable As New RenderTable(printDoc)

        Dim nbrCols As Integer = 10
        Dim descriptionWidth As Integer = 65
        Dim lineTitleColsWidth As Integer = 8
        Dim descriptionTitleWidth As Integer
        Dim classicColsWidth As Integer = 8
        descriptionTitleWidth = 7
        Dim warehouseColWidth As Integer = 13

        With rTable
            .Width = New Unit("98%page")
            .SplitHorzBehavior = SplitBehaviorEnum.Never

            .Style.Spacing.All = 0
            .Style.Spacing.Bottom = "5mm"
            .Style.FlowAlign = FlowAlignEnum.Center
            .ColumnSizingMode = TableSizingModeEnum.Squished

            .CellStyle.Padding.Left = "2mm"
            .CellStyle.Padding.Right = "1mm"
            .CellStyle.Padding.Top = 0
            .CellStyle.Padding.Bottom = "1mm"

            .Cols.Count = nbrCols


            Dim lineColWidth As Double = descriptionWidth / 6
            Dim lineColWidthUnit As Unit = New Unit($"{lineColWidth}%parent".Replace(",", "."))
            .Cols(0).Width = lineColWidthUnit
            .Cols(1).Width = New Unit($"{classicColsWidth}%parent")
            For timeIndex = 2 To 5
                .Cols(timeIndex).Width = lineColWidthUnit
            Next
            .Cols(6).Width = New Unit($"{lineColWidth - 4}%parent".Replace(",", "."))

            .Cols(7).Width = New Unit($"{lineTitleColsWidth}%parent")
            CType(.Cols(7), TableVector).Style.TextAlignHorz = AlignHorzEnum.Right

            .Cols(8).Width = New Unit($"{descriptionTitleWidth}%parent")
            CType(.Cols(8), TableVector).Style.TextAlignHorz = AlignHorzEnum.Right

            .Cols(9).Width = New Unit($"{warehouseColWidth}%parent")

        End With

        Return rTable
    End Function

    ''' <summary>
    ''' Writes the strings left to right into a new last row, whose index is the current row count,
    ''' then styles that whole row.
    ''' </summary>
    Public Sub AddTableLignesBonText(table As RenderTable, cols As List(Of String), printstyle As PrintStyleEnum)
        With table
            Dim index As Integer = .Rows.Count
            Dim colsIndex As Integer = 0

            For Each col As String In cols
                .Cells(index, colsIndex).Text = col
                colsIndex += 1
            Next
            SetObjectTextStyle(.Rows(index).Style, printstyle)
        End With

    End Sub

    ''' <summary>
    ''' The widths for 1 to 6 columns each add up to 100% of the parent, and any other count throws.
    ''' A non-empty title fills row 0 across every column in the title style.
    ''' </summary>
    Public Function PrepareTableCols(title As String, nbrCols As Integer) As RenderTable
        Dim rTable As New RenderTable(printDoc)
        With rTable
            .Width = New Unit("98%parent")
            .SplitHorzBehavior = SplitBehaviorEnum.Never
            .Style.Spacing.All = 0
            .Style.Spacing.Bottom = "3mm"
            .Style.FlowAlign = FlowAlignEnum.Center
            .CellStyle.Padding.Left = "5mm"
            .CellStyle.Padding.Right = 0
            .CellStyle.Padding.Top = 0
            .CellStyle.Padding.Bottom = "1mm"
            .CellStyle.WordWrap = True

            .Cols.Count = nbrCols

            Select Case nbrCols
                Case 1
                    .Cols(0).Width = New Unit("100%parent")
                Case 2
                    .Cols(0).Width = New Unit("70%parent")
                    .Cols(1).Width = New Unit("30%parent")
                Case 3
                    .Cols(0).Width = New Unit("60%parent")
                    .Cols(1).Width = New Unit("20%parent")
                    .Cols(2).Width = New Unit("20%parent")
                Case 4
                    .Cols(0).Width = New Unit("25%parent")
                    .Cols(1).Width = New Unit("25%parent")
                    .Cols(2).Width = New Unit("25%parent")
                    .Cols(3).Width = New Unit("25%parent")
                Case 5
                    .Cols(0).Width = New Unit("20%parent")
                    .Cols(1).Width = New Unit("20%parent")
                    .Cols(2).Width = New Unit("20%parent")
                    .Cols(3).Width = New Unit("20%parent")
                    .Cols(4).Width = New Unit("20%parent")
                Case 6
                    .Cols(0).Width = New Unit("16%parent")
                    .Cols(1).Width = New Unit("17%parent")
                    .Cols(2).Width = New Unit("16%parent")
                    .Cols(3).Width = New Unit("17%parent")
                    .Cols(4).Width = New Unit("16%parent")
                    .Cols(5).Width = New Unit("18%parent")
                Case Else
                    Throw New Exception("Nombre de colonnes non supporté")
            End Select

            If title.Length Then
                .Cells(0, 0).SpanCols = .Cols.Count
                .Cells(0, 0).Text = title
                .Rows(0).Style.Parent = _styleRowTitle
                .Rows(0).Style.AmbientParent = _styleRowTitle
            End If

        End With

        Return rTable

    End Function

    ''' <summary>
    ''' Writes one value per column into a new last row, then styles the row.
    ''' </summary>
    Public Sub AddTableColText(table As RenderTable, printstyle As PrintStyleEnum, ParamArray cols() As String)

        With table
            Dim index As Integer = .Rows.Count

            For colIndex = 0 To cols.Length - 1
                .Cells(index, colIndex).Text = cols(colIndex)
            Next
            SetObjectTextStyle(.Rows(index).Style, printstyle)
        End With
    End Sub
    ''' <summary>
    ''' Passing the array to the ParamArray hands it over as is, so the values are not wrapped in a
    ''' second array.
    ''' </summary>
    Public Sub AddTableColText(table As RenderTable, ParamArray cols() As String)
        AddTableColText(table, PrintStyleEnum.Normal, cols)
    End Sub
    ''' <summary>
    ''' Draws the default line on every grid line of the table.
    ''' </summary>
    Public Sub AddTableGridLines(table As RenderTable)
        table.Style.GridLines.All = LineDef.Default
    End Sub
#End Region

#Region "ElementsToAddInPrint"

    Public Sub AddTitle(title As String)
        AddTitle(title, False)
    End Sub
    ''' <summary>
    ''' The title is inserted at position 0 of the body, so it lands above every element added
    ''' before or after it, and a later title goes above an earlier one. Without a logo, or when
    ''' LogoPosition is -1, the title stands alone with 5 mm below it. Otherwise a three-column
    ''' table holds the logo in row 0, in the column given by LogoPosition, and the title centered
    ''' in row 1.
    ''' </summary>
    Public Sub AddTitle(title As String, includeLogo As Boolean)
        Dim rTitle As New RenderText(title)
        SetObjectTextStyle(rTitle.Style, PrintStyleEnum.TitleCentered)
        rTitle.Name = "TITRE"

        If Not includeLogo OrElse CInt(gGlobalOptions.LogoPosition) = -1 Then
            rTitle.Style.Spacing.Bottom = "5mm"
            printDoc.Body.Children.Insert(0, rTitle)
        Else
            Dim rTable As New RenderTable(printDoc)
            With rTable
                .Width = New Unit("98%parent")
                .Cols.Count = 3
                .Cols(0).Width = New Unit("30%parent")
                .Cols(2).Width = New Unit("30%parent")

                .Cells(0, 0).Style.BackgroundImageAlign.AlignHorz = ImageAlignHorzEnum.Left
                .Cells(0, 1).Style.BackgroundImageAlign.AlignHorz = ImageAlignHorzEnum.Center
                .Cells(0, 2).Style.BackgroundImageAlign.AlignHorz = ImageAlignHorzEnum.Right
                .Rows.Count = 2
                .Rows(0).Height = New Unit("2.5cm")
                .Style.Spacing.All = 0
                .Style.Spacing.Bottom = "5mm"


                If Not String.IsNullOrEmpty(title) Then
                    rTitle.Style.Spacing.Bottom = "1mm"
                    ' With an empty title, row 1 stays empty but still exists because Rows.Count
                    ' was set to 2.
                    .Cells(1, 1).RenderObject = rTitle
                End If

                Dim logo As Image
                ' The logo comes from one of two sources, chosen by MyPoste.IsCaisse.
                If MyPoste.IsCaisse Then
                    logo = gTicketOptMgr.LogoCaisse
                Else
                    logo = gGlobalOptions.LogoImage
                End If
                ' LogoPosition is cast to a column index, so here it has to be 0, 1 or 2; -1 was
                ' handled above.
                AddTableImage(rTable, 0, CInt(gGlobalOptions.LogoPosition), logo)
            End With

            printDoc.Body.Children.Insert(0, rTable)
        End If


    End Sub

    Public Function AddGrid(fg As C1FlexGrid) As Integer
        Return AddGrid(fg, False, PrintGridPosition.Centered)
    End Function

    Public Function AddGridWithoutBreak(fg As C1FlexGrid, style As PrintGridPosition) As Integer
        Return AddGrid(fg, True, style)
    End Function

    Public Function AddGrid(fg As C1FlexGrid, style As PrintGridPosition) As Integer
        Return AddGrid(fg, False, style)
    End Function

    ''' <summary>
    ''' Every public AddGrid overload ends here; noBreak decides whether the grid may continue on
    ''' the next page, and the result is the value AddElement returns.
    ''' </summary>
    Private Function AddGrid(fg As C1FlexGrid, noBreak As Boolean, style As PrintGridPosition) As Integer
        Dim area As RenderArea = GetGridRenderArea(fg, style)

        If noBreak Then
            area.SplitVertBehavior = SplitBehaviorEnum.Never
        Else
            area.SplitVertBehavior = SplitBehaviorEnum.SplitIfNeeded
        End If

        Return AddElement(area)
    End Function

    ''' <summary>
    ''' The chart is copied as an image at call time, so later chart changes do not print; it takes
    ''' the full parent width with 5 mm of spacing on every side except the top.
    ''' </summary>
    Public Function AddChart(aChart As C1.Win.C1Chart.C1Chart) As Integer
        Dim ri As New RenderImage(printDoc)
        ri.Width = New Unit("100%parent")
        ri.Style.Spacing.All = "5mm"
        ri.Style.Spacing.Top = 0
        ri.Image = aChart.GetImage()
        Return AddElement(ri)
    End Function

    Public Function AddText(text As String) As Integer
        Return AddText(text, PrintStyleEnum.None, True)
    End Function

    Public Function AddText(text As String, newLineAfter As Boolean) As Integer
        Return AddText(text, PrintStyleEnum.None, newLineAfter)
    End Function


    Public Function AddText(text As String, printStyle As PrintStyleEnum) As Integer
        Return AddText(text, printStyle, True)
    End Function

    ''' <summary>
    ''' None leaves the text on the document style, and any other value goes through
    ''' SetObjectTextStyle.
    ''' </summary>
    Public Function AddText(text As String, printStyle As PrintStyleEnum, newLineAfter As Boolean) As Integer
        Dim rt As New RenderText(text)
        If newLineAfter Then
            rt.Style.Spacing.Bottom = DefaultLineSpacing
        End If

        If printStyle <> PrintStyleEnum.None Then
            SetObjectTextStyle(rt.Style, printStyle)
        End If

        Return AddElement(rt)
    End Function

    ''' <summary>
    ''' Uses the title row style, so the text prints bold, two points larger, on gray.
    ''' </summary>
    Public Function AddParagraphText(text As String) As Integer
        Dim rt As New RenderText(text)
        rt.Style.Parent = _styleRowTitle
        rt.Style.AmbientParent = _styleRowTitle
        Return AddElement(rt)
    End Function

    ''' <summary>
    ''' The rtf string is given unchanged to a RenderRichText.
    ''' </summary>
    Public Function AddRtf(rtf As String) As Integer
        Dim ro As New RenderRichText(rtf)

        Return AddElement(ro)
    End Function

    ''' <summary>
    ''' Builds a C1FlexGridPrintable from the grid, sets wrapping, width fill, margins and page
    ''' breaks, and asks it for a RenderTable. The table is then wrapped in a RenderArea that either
    ''' aligns it left or centers it.
    ''' </summary>
    Private Function GetGridRenderArea(fg As C1.Win.C1FlexGrid.C1FlexGrid, style As PrintGridPosition) As RenderArea
        Dim pg As New C1.Win.C1FlexGrid.C1FlexGridPrintable(fg)

        With pg.PrintInfo
            .WrapText = WrapTextEnum.Wrap
            If style = PrintGridPosition.FullWidth Then
                .FillAreaWidth = FillEmptyEnum.Fill
            Else
                .FillAreaWidth = FillEmptyEnum.None
            End If
            .ShowProgressForm = False
            .RepeatFixedRows = True

            With .PageSettings.Margins
                ' The document margins are read as numbers (10 for "10mm"), truncated to Integer
                ' and passed through MMtoInch into the grid's own page settings.
                .Left = MMtoInch(CInt(printDoc.PageLayout.PageSettings.LeftMargin.Value))
                .Right = MMtoInch(CInt(printDoc.PageLayout.PageSettings.RightMargin.Value))
                .Top = MMtoInch(CInt(printDoc.PageLayout.PageSettings.TopMargin.Value))
                .Bottom = MMtoInch(CInt(printDoc.PageLayout.PageSettings.BottomMargin.Value))
            End With

            ' Only the parameterless constructor leaves ModeAuto, which lets grids break in both
            ' directions; a fixed orientation asks for no page breaks.
            If _orientation = EPrintMode.ModeAuto Then
                .PageBreak = PageBreaksEnum.Horizontal Or PageBreaksEnum.Vertical
            Else
                .PageBreak = PageBreaksEnum.None
            End If
        End With

        If style = PrintGridPosition.FullWidth Then
            pg.PrintParameters.PrintGridFlags = PrintGridFlags.FitToPageWidth
        Else
            pg.PrintParameters.PrintGridFlags = PrintGridFlags.None
        End If
        pg.HideZeroOnPrint = HideZeroOnPrint

        Dim grid As RenderTable = pg.PrepareTable(printDoc)

        ' A Nothing result triggers a second attempt with the whole document in landscape and no
        ' page breaks, which also changes the orientation of everything else in the document.
        If grid Is Nothing Then
            printDoc.PageLayout.PageSettings.Landscape = True
            pg.PrintInfo.PageBreak = PageBreaksEnum.None
            grid = pg.PrepareTable(printDoc)
        End If

        Dim gra As New RenderArea

        ' AlignLeft aligns both the area and its children to the near side; every other value
        ' centers both.
        If style = PrintGridPosition.AlignLeft Then
            gra.Style.FlowAlign = FlowAlignEnum.Near
            gra.Style.FlowAlignChildren = FlowAlignEnum.Near
        Else
            gra.Style.FlowAlignChildren = FlowAlignEnum.Center
            gra.Style.FlowAlign = FlowAlignEnum.Center
        End If
        gra.Children.Add(grid)

        Return gra
    End Function

#End Region

    ''' <summary>
    ''' Bold and the fallback set a parent style, so their fonts follow the shared styles. Title,
    ''' TitleCentered, Underline, Mag and Italic build a new font from the current default name and
    ''' size. Centered and Right change only the alignment, which is why callers apply Normal first.
    ''' Example: with the default size 9, Title gives bold 11 pt and TitleCentered bold 12 pt.
    ''' </summary>
    Private Sub SetObjectTextStyle(aStyle As Style, printStyle As PrintStyleEnum)
        Select Case printStyle
            Case PrintStyleEnum.Bold
                aStyle.Parent = _styleBold
                aStyle.AmbientParent = _styleBold
            Case PrintStyleEnum.TitleCentered
                aStyle.Font = New Font(DefaultFontName, DefaultFontSize + 3, FontStyle.Bold)
                aStyle.TextAlignHorz = AlignHorzEnum.Center
            Case PrintStyleEnum.Title
                aStyle.Font = New Font(DefaultFontName, DefaultFontSize + 2, FontStyle.Bold)
            Case PrintStyleEnum.Underline
                aStyle.Font = New Font(DefaultFontName, DefaultFontSize, FontStyle.Underline)
            Case PrintStyleEnum.Mag
                aStyle.Font = New Font(DefaultFontName, DefaultFontSize + 2, FontStyle.Italic)
            Case PrintStyleEnum.Centered
                aStyle.TextAlignHorz = AlignHorzEnum.Center
            Case PrintStyleEnum.Right
                aStyle.TextAlignHorz = AlignHorzEnum.Right
            Case PrintStyleEnum.Italic
                aStyle.Font = New Font(DefaultFontName, DefaultFontSize, FontStyle.Italic)
            Case Else
                aStyle.Parent = _styleNormal
                aStyle.AmbientParent = _styleNormal
        End Select
    End Sub

    ''' <summary>
    ''' Generate lays out the pages first, so the export writes the finished document.
    ''' </summary>
    Public Sub Export(fileName As String)
        printDoc.Generate()
        printDoc.Export(fileName)
    End Sub

    ''' <summary>
    ''' Handles every page change of the document but only records it while AddTableGrid is running;
    ''' AddTableGrid reads the flag and resets it on its next call.
    ''' </summary>
    Private Sub PageChanged(sender As C1PrintDocument, e As PageEventArgs) Handles printDoc.PageChanged
        If _addingGridToTable Then
            _cancelingAdd = True
        End If
    End Sub


End Class
