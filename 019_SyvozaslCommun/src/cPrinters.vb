Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports Syvoza.slTools
Imports C1.Win.C1List
Imports System.Drawing
Imports C1.Win.C1Input

Public Class cEtiqPrinter
    Inherits cPrinter

    Private etiqTable As RenderTable
    Private nbRows As Integer
    Private nbCols As Integer
    Private left As Double
    Private top As Double
    Private pasHoriz As Double
    Private pasVert As Double
    Private Width As Double
    Private Height As Double

    ''' <summary>
    ''' Constructeur de la classe cEtiqPrinter
    ''' </summary>
    ''' <param name="usePrinter">Utilisation de l'imprimante : pour l'impression effective</param>
    ''' <param name="printerName">Nom de l'imprimante (si usePrinter est à true)</param>
    Public Sub New(ByVal usePrinter As Boolean, ByVal printerName As String)
        If usePrinter Then
            If Not ps Is Nothing Then
                ps.PrinterName = printerName
            End If
        End If
        ' Loaded after the printer name is set, so the page settings copied below come from the
        ' chosen printer.
        PrinterLoadPrintDefaults()
    End Sub

    Protected Overrides Sub PrinterLoadPrintDefaults()
        MyBase.PrinterLoadPrintDefaults()
        ' Initialisation par défaut du fichier rapport
        With printDoc
            .DefaultUnit = UnitTypeEnum.Mm
            .DisableUserReflow = True
            .DocumentInfo.Title = "Impression Etiquettes"
            With .PageLayout.PageSettings
                If Not ps Is Nothing Then
                    .AssignFrom(ps.DefaultPageSettings)
                End If
                ' Zero margins make the left and top offsets of the label grid measure from the
                ' paper edge.
                .TopMargin = "0mm"
                .BottomMargin = "0mm"
                .LeftMargin = "0mm"
                .RightMargin = "0mm"
            End With
        End With
    End Sub

    ''' <summary>
    ''' Format de la distribution des étiquettes
    ''' </summary>
    ''' <param name="nbRows">Nombre de lignes de la distribution</param>
    ''' <param name="nbCols">Nombre de colonnes de la distribution</param>
    ''' <param name="left">Départ horizontal de la distribution sur la feuille</param>
    ''' <param name="top">Départ vertical de la distribution sur la feuille</param>
    ''' <param name="pasHoriz">Distance horizontale de deux étiquettes consécutives</param>
    ''' <param name="pasVert">Distance verticale deux étiquettes consécutives</param>
    ''' <param name="Width">Largeur de chaque étiquette</param>
    ''' <param name="Height">Hauteur de chaque étiquette</param>
    Public Sub SetEtiqPageFormat(ByVal nbRows As Integer, ByVal nbCols As Integer, ByVal left As Double, ByVal top As Double, ByVal pasHoriz As Double, ByVal pasVert As Double, ByVal Width As Double, ByVal Height As Double)
        Me.nbRows = nbRows
        Me.nbCols = nbCols
        Me.left = left
        Me.top = top
        Me.pasHoriz = pasHoriz
        Me.pasVert = pasVert
        Me.Width = Width
        Me.Height = Height
    End Sub

    ''' <summary>
    ''' Création et format de la table contenant les étiquettes
    ''' </summary>
    ''' <returns>la table créée</returns>
    Public Function PrepareEtiqTable() As RenderTable
        etiqTable = New RenderTable(printDoc)
        With etiqTable
            ' Only a table added after existing content starts a new page, so the first sheet is
            ' not preceded by a blank page.
            If printDoc.Body.Children.Count <> 0 Then
                .BreakBefore = BreakEnum.Page
            End If
            .Style.Spacing.Left = left
            .Style.Spacing.Top = top
            ' AutoSize does not work for Cols, Rows and Cells unless Table size is Auto too.
            .Width = "auto"
            .Height = "auto"
            .SplitHorzBehavior = SplitBehaviorEnum.Auto
            .SplitVertBehavior = SplitBehaviorEnum.Auto
            ''''''' DEBUG : faire apparaitre des bordures les contenants (GridLines)''''''''''''''''
            .Style.GridLines.All = New LineDef("0.2mm", Color.White)
            ' The gap between labels, e.g. pasVert 40 and Height 36 leave 4 mm below each label.
            .CellStyle.Spacing.Bottom = pasVert - Height
            .CellStyle.Spacing.Right = pasHoriz - Width
            ' Columns and rows are sized to the pitch, and the label area keeps the label size
            ' inside that cell.
            For i As Integer = 0 To nbCols - 1
                .Cols(i).Width = pasHoriz
            Next
            For i As Integer = 0 To nbRows - 1
                .Rows(i).Height = pasVert
            Next
        End With
        AddElement(etiqTable)
        Return etiqTable
    End Function

    ''' <summary>
    ''' Ajouter une étiquette dans une table
    ''' </summary>
    ''' <param name="etiqTable">Table dans laquelle il faut ajouter l'étiquette</param>
    ''' <param name="row">Ligne de positionnement de l'étiquette</param>
    ''' <param name="col">Colonne de positionnement de l'étiquette</param>
    ''' <param name="panel">Panel contenant les contrôles constituant ensemble l'étiquette</param>
    ''' <returns>le renderArea de l'étiquette</returns>
    Public Function AddEtiq(ByVal etiqTable As RenderTable, ByVal row As Integer, ByVal col As Integer, ByVal panel As Panel) As RenderArea
        Dim ra As New RenderArea
        ra.Width = Width
        ra.Height = Height
        ra.X = 0
        ra.Y = 0
        ra.Style.GridLines.All = LineDef.Empty
        ra.Style.BackColor = Color.White

        ' Pour chaque control du panel contenant l'étiquette
        For i As Integer = panel.Controls.Count - 1 To 0 Step -1
            Dim ctrl As Control = panel.Controls(i)
            ' Correction anomalie : 
            ' Désactivé les contrôles dont la propriété "Visible" est à false.
            '*********************************************************************
            If ctrl.Visible Then
                ' Matches the exact type name, so a subclass of Label, Barcode or PictureBox goes
                ' to Case Else. The message is shown and the loop goes on with the next control.
                Select Case ctrl.GetType().ToString
                    Case GetType(Label).ToString
                        AddLabel(ra, CType(ctrl, Label))
                    Case GetType(IDAutomation.Windows.Forms.LinearBarCode.Barcode).ToString
                        AddBarCode(ra, CType(ctrl, IDAutomation.Windows.Forms.LinearBarCode.Barcode))
                    Case GetType(PictureBox).ToString
                        AddImage(ra, CType(ctrl, PictureBox))
                    Case Else
                        SyvozaMessage.Show(My.Resources.TypeDeContrôleInconnu & ctrl.GetType().ToString & " !", My.Resources.ImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                End Select
            End If
        Next
        ' Replaces whatever the cell held. The row and column are cell indexes in the table.
        etiqTable.Cells(row, col).RenderObject = ra
        Return ra
    End Function

    Public Shared Sub CopyEtiq(ByVal etiqTable As RenderTable, ByVal row As Integer, ByVal col As Integer, ByVal ra As RenderArea)
        Dim raNew As New RenderArea
        ' Each cell gets its own copy of the area rather than sharing one instance.
        raNew = CType(ra.Clone(), RenderArea)
        etiqTable.Cells(row, col).RenderObject = raNew
    End Sub

    Private Shared Sub AddLabel(ByVal ra As RenderArea, ByVal lbl As Label)
        ' Ajout d'un texte
        Dim rt As RenderText
        Dim AlignH As AlignHorzEnum

        ' On traduit les valeurs de TextAlign
        Select Case lbl.TextAlign
            Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                AlignH = AlignHorzEnum.Center
            Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                AlignH = AlignHorzEnum.Left
            Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                AlignH = AlignHorzEnum.Right
        End Select
        ' On crée donc un label utilisant les attributs
        rt = New RenderText(lbl.Text, lbl.Font, lbl.ForeColor, AlignH)
        ' Coordonées
        rt.X = PixToMM(lbl.Left)
        rt.Y = PixToMM(lbl.Top)
        rt.Width = PixToMM(lbl.Width)
        rt.Height = PixToMM(lbl.Height)
        ' Style
        If lbl.BorderStyle = BorderStyle.FixedSingle Then
            rt.Style.Borders.All = LineDef.Default
        End If
        ' Ajout au renderArea
        ra.Children.Add(rt)
    End Sub

    Private Shared Sub AddBarCode(ByVal ra As RenderArea, ByVal bc As IDAutomation.Windows.Forms.LinearBarCode.Barcode)
        ' Le code à barre représenté par une Image
        Dim bmp As New Bitmap(bc.BMPPicture)
        ' Conversion en RenderImage
        Dim ri As New RenderImage(bmp)
        ' Coordonnées
        ri.X = PixToMM(bc.Left)
        ri.Y = PixToMM(bc.Top)
        ri.Width = PixToMM(bc.Width)
        ri.Height = PixToMM(bc.Height)
        ' Ajout au renderArea
        ra.Children.Add(ri)
    End Sub

    Private Shared Sub AddImage(ByVal ra As RenderArea, ByVal pb As PictureBox)
        ' Conversion en RenderImage, from a copy: the document is drawn later, and the picture
        ' box's image is disposed when the next label is loaded.
        Dim ri As New RenderImage(If(pb.Image Is Nothing, Nothing, New Bitmap(pb.Image)))
        ' Coordonnées
        ri.X = PixToMM(pb.Left)
        ri.Y = PixToMM(pb.Top)
        ri.Width = PixToMM(pb.Width)
        ri.Height = PixToMM(pb.Height)
        ' Ajout au renderArea
        ra.Children.Add(ri)
    End Sub

End Class

''' <summary>
''' Classe cGridExport
''' </summary>
Public Class cGridExport
    Inherits CGridPrinter

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Initialisation des vaieurs par défaut du rapport
    ''' </summary>
    Protected Overrides Sub PrinterLoadPrintDefaults()
        MyBase.PrinterLoadPrintDefaults()
        ' Initialisation par défaut du fichier rapport
        With printDoc
            .DefaultUnit = UnitTypeEnum.Mm
            .DisableUserReflow = True
            .DocumentInfo.Title = "Impression Détail II"
            With .PageLayout.PageSettings
                .TopMargin = "10mm"
                .BottomMargin = "10mm"
                .LeftMargin = "10mm"
                .RightMargin = "10mm"
                ' Export pages are always portrait.
                .Landscape = False
            End With
        End With
    End Sub

    ''' <summary>
    ''' Exporter la grille dans un fichier
    ''' </summary>
    ''' <param name="fg">La grille à exporter</param>
    ''' <param name="fileName">Le nom du fichier</param>
    Public Sub ExportGrid(ByVal fg As C1FlexGrid, ByVal fileName As String)
        ' Using disposes the wait window even if AddGrid or Export throws. In that case Hide is
        ' skipped.
        Using Attente As New frmStatus
            Attente.Show(My.Resources.ExportationEnCours)
            AddGrid(fg)
            Export(fileName)
            Attente.Hide()
        End Using

    End Sub

End Class
