' Adds export, label printing, post-filtering, zoom and print preparation to the article search
' form, all working on the result grid rows between firstDataRow and lastDataRow. ExportArt writes
' those rows to a ';'-separated text file, adding columns according to the options dialog and the
' form's state. PrintEtiquette runs the PrintModEtiq stored procedure once per chosen row and adds
' up the label counts it returns. PostFilter hides rows by category and supplier, and ZoomGrid
' opens the stock detail for one row. DisplayPrintOptionDialog and PrepareGridForPrint set the
' print title and orientation and may load model images into the grid before the base class
' prepares printing.
Imports C1.Win.C1FlexGrid
Imports System.IO
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports System.Text
Imports C1.Win.C1Ribbon

Partial Public Class frmArticleRecherche
    Inherits Syvoza.slBaseGrid.frmBaseRech

#Region "Export & Impression"
    ''' <summary>
    ''' Works only on a non-cumulated result, where the article id column is visible, and only if it
    ''' has at least one data row. The options dialog is shown again each time the user refuses to
    ''' overwrite an existing file. The loop ends on Cancel, after a successful export, or when an
    ''' exception leaves it.
    ''' </summary>
    Private Sub ExportArt()
        Dim exportFilename As String
        If Me.fgResult.Cols(colDef.idArt).IsVisible = False OrElse Me.dataRows = 0 Then
            SyvozaMessage.Show(My.Resources.CetteFonctionNEstAccessibleQueDepuisLeRésultatDUneRechercheNonCumulée, My.Resources.ExportCatalogue)
            Exit Sub
        Else
            exportFilename = ""
        End If

        Dim CSVTxt As New StringBuilder
        Dim selSeparator As New cStringSeparator(";")
        Dim modLib As New Dictionary(Of Integer, String)
        Dim modRef As New Dictionary(Of Integer, String)
        Dim [lib] As String, ref As String

        Using optDlg As New frmArtExportOptions
            With optDlg
                Do While (.ShowDialog() <> Windows.Forms.DialogResult.Cancel)
                    exportFilename = .ExportFileName
                    ' Because of OrElse, the overwrite question is asked only when the chosen file
                    ' already exists.
                    If Not My.Computer.FileSystem.FileExists(exportFilename) OrElse SyvozaMessage.Show(My.Resources.UnFichierDuMêmeNomExisteDéjàVoulezVousLÉcraser, My.Resources.ExportCatalogue, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        'autorisation d'écriture satisfaite

                        'génération du fichier

                        Cursor.Current = Cursors.WaitCursor
                        ' The header order must match the order of values added for each row
                        ' below. Each optional column (designation, supplier, prices, stock, shop
                        ' columns) uses the same test in both places, so headers and values stay
                        ' aligned.
                        selSeparator.AddElement("Code Syvoza")
                        selSeparator.AddElement("EAN")
                        If Me._cmdShowDesArtCol.Pressed Then
                            selSeparator.AddElement("Désignation")
                        End If
                        If Me.ColList(colDef.fourn).Visible Then
                            selSeparator.AddElement("Fournisseur")
                        End If
                        selSeparator.AddElement("Modèle")
                        selSeparator.AddElement("Categ")
                        selSeparator.AddElement("Sous categ")
                        selSeparator.AddElement("Couleur")
                        selSeparator.AddElement("Taille")
                        selSeparator.AddElement("Observation")
                        selSeparator.AddElement("Critère")
                        selSeparator.AddElement("P.V.")
                        selSeparator.AddElement("Poids")
                        If .ExportStock Then
                            If Me.canViewPAM Then
                                selSeparator.AddElement("P.A.")
                                selSeparator.AddElement("P.A.M.")
                                selSeparator.AddElement("P.A.T.")
                            End If
                            selSeparator.AddElement("Stock")
                        End If
                        If .ExportStockMag Then
                            ' Adds one header per selected shop, using its initials, in the order
                            ' of the selector's list.
                            Dim selMags = slCommun.defs.gMagSelector.SelectedElemList()
                            For I As Integer = 0 To selMags.Count - 1
                                selSeparator.AddElement(CStr(selMags(I)("initiales")))
                            Next
                        End If
                        selSeparator.AddElement("Reference")
                        CSVTxt.AppendLine(selSeparator.Build())
                        ' Clean empties the separator so the same instance can build the next
                        ' line.
                        selSeparator.Clean()
                        Try
                            Dim selMagList = slCommun.defs.gMagSelector.SelectedElemListOfInt()
                            Using db As New dcStocksDataContext(slConnect.defs.gDBConfigMgr.cxString)
                                ' This LINQ to SQL query is only defined here and is not run yet.
                                ' It is run again each time it is enumerated further down, with
                                ' the article filter added there.
                                Dim stocksList = From s In db.StockMags Join m In db.FournMags On s.idMag Equals m.id _
                                                 Order By m.raison_sociale Where selMagList.Contains(s.idMag) _
                                                 Select s.idArt, s.quantite
                                'remplissage du fichier

                                Dim modId As Integer
                                For I As Integer = Me.firstDataRow To Me.lastDataRow
                                    ' Node rows (grouping rows in the grid) are skipped, so only
                                    ' article rows are exported.
                                    If Me.fgResult.Rows(I).IsNode Then Continue For
                                    Dim currentRow = Me.fgResult.Rows(I)
                                    modId = CInt(currentRow(colDef.idMod))

                                    ' modLib and modRef cache per model id. Many article rows
                                    ' share one model, so each model's observation and reference
                                    ' are read from the database only once.
                                    If Not modLib.ContainsKey(modId) Then
                                        [lib] = (From m In db.Models Where m.id = modId Select m.observations).FirstOrDefault()
                                        If [lib] Is Nothing Then
                                            ' A missing observation becomes two quote characters,
                                            ' which is an empty quoted field.
                                            [lib] = """"""
                                        Else
                                            ' Wraps the text in quotes and doubles the inner
                                            ' quotes, so semicolons and quotes in it do not break
                                            ' the line. For example, "Size "M"" is stored as "Size
                                            ' ""M""" with the outer quotes added.
                                            [lib] = """" & [lib].Replace("""", """""") & """"
                                        End If
                                        modLib.Add(modId, [lib])

                                    End If

                                    If Not modRef.ContainsKey(modId) Then
                                        ' The reference gets the same quoting and caching as the
                                        ' observation. It is written as the last column of the
                                        ' line.
                                        ref = (From m In db.Models Where m.id = modId Select m.reference).FirstOrDefault()
                                        If ref Is Nothing Then
                                            ref = """"""
                                        Else
                                            ref = """" & ref.Replace("""", """""") & """"
                                        End If
                                        modRef.Add(modId, ref)

                                    End If

                                    selSeparator.AddElement(currentRow.Item(colDef.idArt))
                                    selSeparator.AddElement(currentRow.Item(colDef.ean))
                                    If Me._cmdShowDesArtCol.Pressed Then
                                        selSeparator.AddElement(currentRow.Item(colDef.designationArt))
                                    End If
                                    If Me.ColList(colDef.fourn).Visible Then
                                        selSeparator.AddElement(currentRow.Item(colDef.fourn))
                                    End If
                                    selSeparator.AddElement(currentRow.Item(colDef.model))
                                    selSeparator.AddElement(currentRow.Item(colDef.cat))
                                    selSeparator.AddElement(currentRow.Item(colDef.scat))
                                    selSeparator.AddElement(currentRow.Item(colDef.couleur))
                                    selSeparator.AddElement(currentRow.Item(colDef.taille))
                                    selSeparator.AddElement(modLib(modId))
                                    ' An empty criteria cell is written as an empty string, so the
                                    ' column count stays the same.
                                    If currentRow.Item(colDef.criteres) Is Nothing Then
                                        selSeparator.AddElement("")
                                    Else
                                        selSeparator.AddElement(currentRow.Item(colDef.criteres))
                                    End If

                                    selSeparator.AddElement(currentRow.Item(colDef.pvm))
                                    selSeparator.AddElement(currentRow.Item(colDef.poids))
                                    If .ExportStock Then
                                        If Me.canViewPAM Then
                                            selSeparator.AddElement(currentRow.Item(colDef.pa))
                                            selSeparator.AddElement(currentRow.Item(colDef.pam))
                                            selSeparator.AddElement(currentRow.Item(colDef.pat))
                                        End If
                                        selSeparator.AddElement(currentRow.Item(colDef.qtt))
                                    End If
                                    If .ExportStockMag Then
                                        ' Adds one value per stock row found for this article in
                                        ' the selected shops. The number of shop values therefore
                                        ' depends on the stock rows found.
                                        For Each s In (From s2 In stocksList _
                                                      Where s2.idArt = CLng(currentRow(colDef.idArt))
                                                  )

                                            selSeparator.AddElement(s.quantite)
                                        Next
                                    End If
                                    selSeparator.AddElement(modRef(modId))
                                    CSVTxt.AppendLine(selSeparator.Build())
                                    selSeparator.Clean()

                                Next I
                            End Using


                            ' Writes the whole buffer in one call. False overwrites the file
                            ' instead of appending, and Encoding.Default uses the system's ANSI
                            ' code page.
                            My.Computer.FileSystem.WriteAllText(exportFilename, CSVTxt.ToString(), False, Encoding.Default)
                            Cursor.Current = Cursors.Default
                            ' On Yes, Process.Start opens the file with the application the shell
                            ' associates with its extension.
                            If SyvozaMessage.Show(My.Resources.FinDeLaProcédure, String.Format(My.Resources.VoulezVousOuvrirLeFichier0, exportFilename), My.Resources.ExportCatalogue, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                Process.Start(exportFilename)
                            End If
                        Catch ex As Exception
                            Cursor.Current = Cursors.Default
                            ' The cursor is reset first, then any failure during querying or
                            ' writing is passed on as a SyvozaException that keeps the original
                            ' error.
                            Throw New cTools.SyvozaException(My.Resources.ErreurDExportCatalogue, ex)
                        End Try

                        Exit Do
                    Else
                        'autorisation d'écriture refusée
                    End If
                Loop
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Queues labels through a stored procedure. It uses the checked rows, or all rows once the
    ''' user confirms.
    ''' </summary>
    Private Sub PrintEtiquette()
        Dim hasSelection = Me.HasRowChecked()

        ' If no row is checked, the user must confirm printing every label. Answering No aborts
        ' before any database call.
        If Not hasSelection Then
            If SyvozaMessage.Show(My.Resources.TxtVoulezVousImprimerToutesLesEtiquettes, My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return
        End If

        Cursor.Current = Cursors.WaitCursor
        Dim i As Integer
        Dim cnt As Integer = 0

        ' The parameter set depends on the cumulation mode and is declared once. Rows only change
        ' values, so the 0 values are placeholders.
        With New cProcExec("PrintModEtiq")
            Try
            Select Case Me.CurrentCumul
                Case CumulEnum.none
                    .AddParam("idArt", 0L)
                Case CumulEnum.couleur
                    .AddParam("idCoul", 0)
                    .AddParam("idMod", 0)
                Case CumulEnum.model
                    .AddParam("idMod", 0)
            End Select
            .AddParam("idPoste", slBase.defs.MyPoste.PosteId)
            ' The procedure returns through the output parameter how many labels each call added.
            .AddParam("cnt", 0, ParameterDirection.Output)
            For i = Me.firstDataRow To Me.lastDataRow
                ' With no selection, every data row qualifies. Otherwise only rows whose sel cell
                ' is checked are used.
                If Not hasSelection OrElse (hasSelection And CBool(Me.fgResult(i, colDef.sel))) Then
                    If Me.fgResult.Rows(i).IsNode Then Continue For
                    Select Case Me.CurrentCumul
                        Case CumulEnum.none
                            ' In non-cumulated mode, the article id is read from the column keyed
                            ' by the ButtonNumero resource.
                            .ChangeParamValue("idArt", CLng(Me.fgResult(i, My.Resources.ButtonNumero)))
                        Case CumulEnum.couleur
                            .ChangeParamValue("idMod", CInt(Me.fgResult(i, "idMod")))
                            .ChangeParamValue("idCoul", CInt(Me.fgResult(i, "idCoul")))
                        Case CumulEnum.model
                            .ChangeParamValue("idMod", CInt(Me.fgResult(i, "idMod")))
                    End Select
                    .Exec()
                    ' The counts from each call are added up. For example, three rows returning 2,
                    ' 0 and 5 report 7 labels.
                    cnt += .IntParamValue("cnt")
                End If
            Next i
            Cursor.Current = Cursors.Default

            SyvozaMessage.Show(String.Format(My.Resources.TxtFormatEtiquettesOntEteAjouteesALaListeDesEtiquettesAImprimer, cnt), My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Finally resets the cursor and disposes the procedure object even when Exec
                ' throws.
                Cursor.Current = Cursors.Default
                .Dispose()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' The filter dialog opens with the current supplier and category lists. On OK, the lists are
    ''' replaced and row visibility is recomputed.
    ''' </summary>
    Private Sub PostFilter()

        Using dlg As New frmRecherchePostFilter

            If dlg.ShowDialog(Me._fournList, Me._catlist) = Windows.Forms.DialogResult.OK Then
                'lecture du fichier
                Me._fournList = dlg.FournFilterList
                Me._catlist = dlg.CategFilterList
                Me.fgResult.BeginUpdate()
                For i = Me.firstDataRow To Me.lastDataRow
                    ' Progress is a fraction of the grid's last row index. For example, row 5 in a
                    ' grid of 11 rows gives 5/10 = 0.5.
                    StepProgressBar(i / (Me.fgResult.Rows.Count - 1))
                    With Me.fgResult.Rows(i)
                        ' An empty list means no filter on that dimension. A row stays visible
                        ' only if it passes both the category and the supplier test. For example,
                        ' with categories {3} and no suppliers, only rows of category 3 stay
                        ' visible.
                        .Visible = ((Me._catlist.Count = 0 OrElse Me._catlist.Contains(CInt(.Item(colDef.idCat)))) AndAlso (Me._fournList.Count = 0 OrElse Me._fournList.Contains(CInt(.Item(colDef.idFourn)))))

                    End With
                Next
                ' Totals are recomputed after the visibility change. BeginUpdate/EndUpdate around
                ' the loop avoid a repaint per row.
                Me.ComputeTotal()

                Me.fgResult.EndUpdate()
            End If

        End Using
    End Sub

#End Region

#Region "Gestion du processus de recherche"

#End Region

    ''' <summary>
    ''' The identifiers passed depend on the cumulation mode. Colour mode passes model and colour
    ''' with 0 for size and length, model mode passes only the model, and non-cumulated mode passes
    ''' all four. If the dialog returns OK, the search runs again.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Using frm As New frmStockConsult
            Select Case Me.CurrentCumul
                Case CumulEnum.couleur
                    frm.SetModelData(CInt(gridRow.Item(colDef.idMod)), -1, CInt(gridRow.Item(colDef.idCoul)), 0, 0)
                Case CumulEnum.model
                    frm.SetModelData(CInt(gridRow.Item(colDef.idMod)))
                Case CumulEnum.none
                    frm.SetModelData(CInt(gridRow.Item(colDef.idMod)), -1, CInt(gridRow.Item(colDef.idCoul)), CInt(gridRow.Item(colDef.idTail)), CInt(gridRow.Item(colDef.idLong)))
            End Select

            If frm.ShowDialog(slCommun.defs.gMagSelector.AllElemSelected) = Windows.Forms.DialogResult.OK Then
                Me.ProcessStartSearch()
            End If
        End Using
    End Sub

    Protected Overrides Function DisplayPrintOptionDialog() As Boolean

        ' Returns whether printing should go on. A non-cumulated result prints without asking;
        ' cumulated results return False if the options dialog is cancelled.
        Select Case Me.CurrentCumul
            Case CumulEnum.none
                Return True
            Case Else
                Using dlg As New frmPrintStockOpt
                    If dlg.ShowDialog(printOpt) = Windows.Forms.DialogResult.OK Then

                        ' Expanding models switches the grid to detail printing with the detailed
                        ' title. Both branches take the orientation from the dialog.
                        If printOpt.expandModel Then
                            Me.printingDetail = True
                            Me.printOptions.docTitle = My.Resources.TitleImpressionDesStocksDetaillee
                            Me.printOptions.orientation = printOpt.printOrientation
                        Else
                            Me.printOptions.docTitle = My.Resources.TitleImpressionDesStocks
                            Me.printOptions.orientation = printOpt.printOrientation
                        End If
                        Return True
                    Else
                        Return False

                    End If
                End Using
        End Select


    End Function


    Protected Overrides Sub PrepareGridForPrint()
        ' Images are loaded only for a non-cumulated result with neither shop nor model expansion,
        ' and only when the workstation is set to print images.
        If Me.CurrentCumul = CumulEnum.none AndAlso Not printOpt.expandMag AndAlso Not printOpt.expandModel AndAlso slBase.defs.MyPoste.PrintImages Then
            ' Rows are resized to twice the first data row's display height. Images are scaled to
            ' an nh by nh square.
            Dim nh = Me.fgResult.Rows(Me.firstDataRow).HeightDisplay * 2
            Using statusFrm As New frmStatus
                statusFrm.ShowProgress = True
                statusFrm.AllowCancel = False
                statusFrm.AllowClose = False
                statusFrm.DisplayImage = frmStatus.StatusImageEnum.Questions
                statusFrm.Show(My.Resources.ImpressionEnCoursAvecLesImages)
                Me.fgResult.BeginUpdate()
                Using db As New dcStocksDataContext(slConnect.defs.gDBConfigMgr.cxString)
                    Me.fgResult.Cols(colDef.image).Visible = True
                    For i As Integer = Me.firstDataRow To Me.lastDataRow
                        ' Progress in percent. For example, row 50 of lastDataRow 200 shows 25.
                        statusFrm.Progress = CInt((i / Me.lastDataRow) * 100)
                        Me.fgResult.Rows(i).HeightDisplay = nh
                        Dim m = CInt(Me.fgResult.Item(i, colDef.idMod))
                        ' First expects a model record to exist for each row's model id.
                        Dim imgFile = (From mo In db.Models Where mo.id = m Select mo.imageFile).First()
                        imgFile = slCommun.Utils.ImageDirectory + "\" + imgFile
                        If File.Exists(imgFile) Then
                            ' Any error while loading or resizing an image is ignored, so that row
                            ' simply prints without a picture. Using disposes the loaded bitmap
                            ' after ResizeImage has been called.
                            Try
                                Using image = New Bitmap(imgFile)

                                'IMG_COL
                                Me.fgResult.SetCellImage(i, colDef.image, cTools.ResizeImage(image, nh, nh, True))
                                End Using
                            Catch ex As Exception

                            End Try

                        End If

                    Next
                End Using

                Me.fgResult.EndUpdate()
                statusFrm.Hide()
            End Using
        End If
        ' The base preparation always runs, whether or not images were added.
        MyBase.PrepareGridForPrint()
    End Sub
End Class
