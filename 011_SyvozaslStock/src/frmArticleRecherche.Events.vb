' Event handlers and print overrides for an article stock search form, whose results sit in the
' grid fgResult, one row per article or cumulated by colour or by model. The DSStockArt BeforeFill
' handler turns the product filter, quantity filter, barcode interval and extended filter into
' conditions on the search query, and PrepareHeaders describes the same choices in the printed
' header. Detail printing walks the data rows. For each row it sets idModPrint and idCoulPrint,
' refills DSZoomStock (whose BeforeFill reads those two fields) and prints a fresh ucCTLStock
' control. Price edits in the grid are confirmed in ValidateEdit, then written by StoreValueChange
' through a stored procedure.
Imports System.Text.RegularExpressions
Imports System.IO
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports Syvoza.slStVt
Imports Syvoza.slStVt.CTLDisplayMode
Imports Syvoza.slCommun
Imports Syvoza.slCommun.Utils
Imports Syvoza.slCommun.CGridPrinter
Imports Syvoza.slConnect
Imports Syvoza.slBase.defs

Partial Public Class frmArticleRecherche
    Inherits Syvoza.slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Runs only for a model cumul that prints images and expands neither shops nor models. The
    ''' height of the first data row is halved and applied to every data row, and the image column
    ''' is hidden; a first row 40 high gives 20 on every row. BeginUpdate and EndUpdate hold back
    ''' redrawing until all rows are set.
    ''' </summary>
    Protected Overrides Sub EndProcessPrintGrid()
        If CurrentCumul = CumulEnum.model AndAlso Not printOpt.expandMag AndAlso Not printOpt.expandModel AndAlso slBase.defs.MyPoste.PrintImages Then
            ' The first data row is the only height read, so every data row ends up at half of
            ' that one row's height, whatever heights the other rows had.
            Dim moitierHauteurLigne As Integer = CInt(fgResult.Rows(firstDataRow).HeightDisplay / 2)
            fgResult.BeginUpdate()
            fgResult.Cols(colDef.image).Visible = False
            For r As Integer = firstDataRow To lastDataRow
                fgResult.Rows(r).HeightDisplay = moitierHauteurLigne
            Next

            fgResult.EndUpdate()
        End If

        MyBase.EndProcessPrintGrid()
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return String.Format(My.Resources.TxtFormatDetailDesStocksAu0,
                Date.Now.Date.ToShortDateString)
    End Function
    ''' <summary>
    ''' Builds the header table printed above the grid. It holds the product filter, or a default
    ''' table when there is none, plus one summary row for the extended filter and one for the
    ''' quantity, barcode interval and cumul choices.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        SetDefaultHeaderTable()

        If UcProdFilter1.HasFilter Then
            filterTable = UcProdFilter1.GetFilterHeader(cp)
        Else
            filterTable = cp.PrepareHeaderTable
        End If

        ' A nonzero Length counts as True here, so the extended filter row is added only when the
        ' label holds text and no cumul is active. Its line breaks are joined with ", " so it fits
        ' one spanned cell.
        If CurrentCumul = CumulEnum.none AndAlso lblExtFilter.Text.Length Then
            ' Passing Rows.Count as the row index addresses the row just past the last one, which
            ' adds a new row at the end of the table.
            filterTable.Cells(filterTable.Rows.Count, 0).SpanCols = filterTable.Cols.Count
            filterTable.Cells(filterTable.Rows.Count, 0).Text = Regex.Replace(lblExtFilter.Text, ControlChars.NewLine, ", ")
        End If


        Dim qty As String = ""
        Dim stockZero As String = ""

        ' The "or zero" / "and nonzero" suffix is only built when the checkbox is shown. When it
        ' is hidden, stockZero stays empty and the more-than and less-than formats get an empty
        ' second argument.
        If chkDisplayStockZero.Visible Then
            If chkDisplayStockZero.Checked Then
                stockZero = My.Resources.TxtOuNulles
            Else
                stockZero = My.Resources.TxtEtNonNulles
            End If
        End If

        ' The wording follows the same cases as the quantity conditions in DSStockArt_BeforeFill.
        ' For example, MoreThan with "5" typed and the checkbox ticked formats "5" together with
        ' the "or zero" suffix.
        Select Case CurrentQttFilter
            Case FiltreQttEnum.All
                If chkDisplayStockZero.Checked Then
                    qty = My.Resources.TxtToutesQuantites
                Else
                    qty = My.Resources.TxtQuantitesNonNulles
                End If

            Case FiltreQttEnum.Zero
                qty = My.Resources.TxtQuantitesNulles

            Case FiltreQttEnum.MoreThan
                qty = String.Format(My.Resources.TxtFormatQuantitesMoreThan01, tbQttValue.Text, stockZero)

            Case FiltreQttEnum.LessThan
                qty = String.Format(My.Resources.TxtFormatQuantitesLessThan01, tbQttValue.Text, stockZero)

            ' The remaining filters (negative, positive, sales and others) reuse the combo box's
            ' display text followed by the suffix.
            Case Else
                qty = cbFilterQtt.Text & stockZero & ". "

        End Select

        ' A barcode bound of 0 means that end of the interval is open, so no text is added for it.
        If chkIntervalle.Checked Then
            If CLng(tbFirstCB.Value) <> 0 Then
                qty &= String.Format(My.Resources.TxtFormatCodeBarreApres0, CLng(tbFirstCB.Value))
            End If

            If CLng(tbLastCB.Value) <> 0 Then
                qty &= String.Format(My.Resources.TxtFormatCodeBarreAvant0, CLng(tbLastCB.Value))
            End If
        End If

        Select Case CurrentCumul
            Case CumulEnum.model
                qty &= My.Resources.TxtCumulAuModele

            Case CumulEnum.couleur
                qty &= My.Resources.TxtCumulALaCouleur

        End Select

        ' The composed quantity text goes into a new last row of the table in title style.
        cp.AddTableText(filterTable, filterTable.Rows.Count, 0, qty, PrintStyleEnum.Titre, True)
    End Sub

    ''' <summary>
    ''' Only acts after a detail print. The printingDetail flag stays set while printAgain asks for
    ''' another pass, so the next pass runs the base post-print step again.
    ''' </summary>
    Protected Overrides Sub PostPrintGrid()
        If printingDetail Then
            ' appeler la suite
            MyBase.PostPrintGrid()
            If Not printAgain Then

                printingDetail = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs with an IProgressCallback passed as Object. Each data row advances the progress and
    ''' shows the model, or the model and colour, being printed; aborting stops the loop at the next
    ''' row. Thread abort and interrupt exceptions end the loop quietly, and Finally always closes
    ''' the progress.
    ''' </summary>
    Protected Overrides Sub PrintDetails(ByVal status As Object)
        Dim stockStatus As IProgressCallback = DirectCast(status, IProgressCallback)
        ' Every control prints as part of a series, and shops are expanded when the print options
        ' ask for it.
        printOptions.singleCTL = False
        printOptions.expandCTL = printOpt.expandMag
        Try

            stockStatus.Begin(firstDataRow, lastDataRow)

            cp.NewLine(2)
            For r As Integer = firstDataRow To lastDataRow

                If stockStatus.IsAborting Then Return

                Select Case CurrentCumul
                    Case CumulEnum.couleur
                        stockStatus.SetText(String.Format(My.Resources.TxtFormatImpressionModele0Couleur1, CStr(fgResult(r, colDef.model)), CStr(fgResult(r, colDef.couleur))))

                    Case CumulEnum.model
                        stockStatus.SetText(String.Format(My.Resources.TxtFormatImpressionModele0, CStr(fgResult(r, colDef.model))))

                End Select
                stockStatus.StepTo(r)


                ' Liberer un peu le processeur
                System.Threading.Thread.Sleep(0)

                ' Node rows are grouping headers in tree mode and carry no model id, so they are
                ' skipped.
                If Not fgResult.Rows(r).IsNode Then
                    idModPrint = CInt(fgResult(r, colDef.idMod))
                    ' idCoulPrint of -1 tells DSZoomStock_BeforeFill not to filter on colour, so a
                    ' model cumul gets the stock of all its colours.
                    If CurrentCumul = CumulEnum.couleur Then
                        idCoulPrint = CInt(fgResult(r, colDef.idCoul))
                    Else
                        idCoulPrint = -1
                    End If

                    ' Both ids must be set before Fill, because the BeforeFill handler of
                    ' DSZoomStock reads them to restrict the rows.
                    DSZoomStock.Clear()
                    DSZoomStock.Fill()

                    ' A new control is built for every row. ucStock is a WithEvents field, so
                    ' assigning it attaches ucStock_PrintingCTLHeader to each new instance.
                    ucStock = New ucCTLStock
                    ucStock.SetPrintMode(printOptions)
                    ucStock.SetData(dvZoomStock, idModPrint)
                    ucStock.ChangeDisplayMode(DisplayPart)

                    Dim refresh As Boolean
                    ' The Boolean is passed in and its value is not read afterwards.
                    ucStock.RefreshControlModel(refresh)
                    ucStock.PrintControl(cp)
                End If

            Next
        Catch ex As System.Threading.ThreadAbortException
            ' Finir le thread proprement
        Catch ex As System.Threading.ThreadInterruptedException
            ' Finir le thread proprement
        Finally
            If status IsNot Nothing Then
                stockStatus.End()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raised while the control prints, this handler adds the header of the model currently being
    ''' printed, using the id stored by PrintDetails.
    ''' </summary>
    Private Sub ucStock_PrintingCTLHeader(sender As Object, e As PrintCTLHeaderEventArgs) Handles ucStock.PrintingCTLHeader
        ucStock.PrintModeleHeader(idModPrint)
    End Sub

    '-------------------------------------------------------------------------------
    ' Saisie de cellules en mode arbre
    '-------------------------------------------------------------------------------
    Private Sub fgResult_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.StartEdit
        ' empecher la modification des noeuds
        If isTreeMode AndAlso fgResult.Rows(e.Row).IsNode Then
            ' Cancelling here keeps grouping rows read-only; ordinary article rows in tree mode
            ' stay editable.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Edits of the selection checkbox column are only ticks. Every other column goes through the
    ''' store-then-display path on the grid's current row and column.
    ''' </summary>
    Private Sub fgResult_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.AfterEdit
        If e.Col <> colDef.sel Then
            ProcessValueChange(fgResult.Rows(fgResult.Row), fgResult.Col)
        End If
    End Sub

    ''' <summary>
    ''' Any change to a search criterion calls EnableActionButtons(False), so that actions are not
    ''' run on results that no longer match the criteria.
    ''' </summary>
    Private Sub UcProdFilter1_FilterChanged(sender As Object, e As EventArgs) Handles UcProdFilter1.FilterChanged
        EnableActionButtons(False)
    End Sub

    Private Sub UcProdFilter1_FindArt(sender As Object, e As EventArgs) Handles UcProdFilter1.FindArt
        ProcessStartSearch()
    End Sub

    Private Sub cbFilterQtt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFilterQtt.SelectedIndexChanged
        ChangeQttFilter()
        EnableActionButtons(False)
    End Sub

    Private Sub cbVisualisation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbVisualisation.SelectedIndexChanged
        ' Skipped during form setup so that filling the combo boxes does not rebuild the grid
        ' early.
        If initializingForm Then Exit Sub
        ChangeVisualisation()
    End Sub

    Private Sub cbGroupement_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupement.SelectedIndexChanged
        If initializingForm Then Exit Sub

        ChangeGroupingOrder(cbGroupement.SelectedValue)
    End Sub

    Private Sub cbCumul_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCumul.SelectedIndexChanged
        If initializingForm Then Exit Sub

        ChangeCumul()
        EnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' IntervalleSelection applies the interval checkbox state before the action buttons are turned
    ''' off.
    ''' </summary>
    Private Sub chkIntervalle_CheckedChanged(sender As Object, e As EventArgs) Handles chkIntervalle.CheckedChanged
        IntervalleSelection()
        EnableActionButtons(False)
    End Sub

    Private Sub tbFirstCB_TextChanged(sender As Object, e As EventArgs) Handles tbFirstCB.TextChanged
        EnableActionButtons(False)
    End Sub


    Private Sub tbLastCB_TextChanged(sender As Object, e As EventArgs) Handles tbLastCB.TextChanged
        EnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' F2 opens the extended filter when its button is shown. F4 is handled only without a cumul,
    ''' and F7 prints labels only when that button is both visible and enabled.
    ''' </summary>
    Private Sub frmArticleRecherche_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.F2
                If Me.btExtFilter.Visible Then
                    SelectExtendedFilter()
                End If

            Case Keys.F4
                If CurrentCumul = CumulEnum.none Then
                    AddCodeToPHLAuto()
                End If

            Case Keys.F7
                If btPrintEtiq.Enabled AndAlso btPrintEtiq.Visible Then
                    PrintEtiquette()
                End If
        End Select
    End Sub

    Private Sub btExtFilter_Click(sender As Object, e As EventArgs) Handles btExtFilter.Click
        SelectExtendedFilter()
    End Sub

    Private Sub btPrintEtiq_Click(sender As Object, e As EventArgs) Handles btPrintEtiq.Click
        PrintEtiquette()
    End Sub

    ''' <summary>
    ''' With the withQTPV or withoutQTPV quantity filters this button toggles the reference display
    ''' instead of running the price change.
    ''' </summary>
    Private Sub btModifPrix_Click(sender As Object, e As EventArgs) Handles btModifPrix.Click
        Select Case CurrentQttFilter
            Case FiltreQttEnum.withQTPV, FiltreQttEnum.withoutQTPV
                HideShowRef()

            Case Else
                ProcessPrix()

        End Select

    End Sub

    Private Sub btRevente_Click(sender As Object, e As EventArgs) Handles btRevente.Click
        ProcessRevente()
    End Sub

    ''' <summary>
    ''' Writes the article ids and quantities of the data rows, and does nothing when the grid has
    ''' no data rows. When any row is ticked, the selection column is passed as the filter column;
    ''' otherwise -1 is passed in its place.
    ''' </summary>
    Protected Overrides Sub HandleCustomMenu1()
        If dataRows <= 0 Then Exit Sub
        If HasRowChecked() Then
            ' Column 0 is the check column: only the ticked rows are written.
            slCommun.Utils.ExportToPHL(fgResult, firstDataRow, lastDataRow, colDef.idArt, colDef.qtt, Nothing, colDef.sel)
        Else
            slCommun.Utils.ExportToPHL(fgResult, firstDataRow, lastDataRow, colDef.idArt, colDef.qtt, , -1)
        End If

    End Sub

    Protected Overrides Sub HandleCustomMenu2()
        ExportArt()
    End Sub

    ''' <summary>
    ''' Chooses the file that collects codes; a cancelled save dialog leaves the current file name
    ''' unchanged. The local variable has the same name as the field, so Me. is needed to store the
    ''' choice.
    ''' </summary>
    Protected Overrides Sub HandleCustomMenu3()
        Dim PHLAutoFileName As String = GetSaveFileName(My.Resources.FichierCsvCsvCsv, My.Resources.NomDuFichierDeCodes)
        If PHLAutoFileName Is Nothing Then Exit Sub
        If IO.File.Exists(PHLAutoFileName) Then

            ' demander si effacement ou Ajout
            Using msg As New frmMessageBox
                msg.YesText = My.Resources.Ajouter
                msg.NoText = My.Resources.Écraser

                ' Yes keeps the existing file to add codes to it, No deletes it first, and Cancel
                ' or closing the box leaves the field as it was.
                Select Case msg.ShowDialog(My.Resources.LeNomDuFichierExisteDéjàVoulezVousÉcraserLeFichierOuAjouterLesCodes,
                                       "Création fichier de codes",
                                           SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.No

                        My.Computer.FileSystem.DeleteFile(PHLAutoFileName)
                        Me.PHLAutoFileName = PHLAutoFileName

                    Case DialogResult.Yes
                        Me.PHLAutoFileName = PHLAutoFileName

                    Case Else
                        Exit Sub

                End Select

            End Using

        Else
            Me.PHLAutoFileName = PHLAutoFileName
        End If

    End Sub

    Private Sub _cmdShowCritCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowCritCol.PressedChanged
        ' Each of these menu toggles shows or hides its grid column to match the pressed state.
        ' The state is saved and restored by SaveDialogOptions and LoadDialogOptions.
        fgResult.Cols(colDef.criteres).Visible = _cmdShowCritCol.Pressed
    End Sub

    Private Sub _cmdShowObsCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowObsCol.PressedChanged
        fgResult.Cols(colDef.observation).Visible = _cmdShowObsCol.Pressed
    End Sub

    Private Sub _cmdShowRefCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowRefCol.PressedChanged
        fgResult.Cols(colDef.reference).Visible = _cmdShowRefCol.Pressed
    End Sub

    Private Sub _cmdShowDesArtCol_PressedChanged(sender As Object, e As EventArgs) Handles _cmdShowDesArtCol.PressedChanged
        ' The article designation column can only be shown when no cumul is active, even while the
        ' toggle is pressed.
        fgResult.Cols(colDef.designationArt).Visible = _cmdShowDesArtCol.Pressed And (CurrentCumul = CumulEnum.none)
    End Sub

    Protected Overrides Sub OnElemChanged()
        MyBase.OnElemChanged()

        ' Visualisation choices are only re-evaluated on a till station and once the form has
        ' finished initialising.
        If Not initializingForm AndAlso slBase.defs.MyPoste.IsCaisse Then
            SetVisualisationVisibility()

        End If
    End Sub

    Private Sub btPostFilter_Click(sender As Object, e As EventArgs) Handles btPostFilter.Click
        PostFilter()
    End Sub

    ''' <summary>
    ''' Conditions are added to e.Filter one after another: first the product filter, then one or
    ''' two quantity conditions, then the barcode interval and the extended filter when no cumul is
    ''' active.
    ''' </summary>
    Private Sub DSStockArt_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSStockArt.BeforeFill
        Dim filter As String = UcProdFilter1.Filter
        If filter.Length Then
            e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, filter))
        End If

        Dim qttValue As Double
        ' If the text does not parse, qttValue stays 0, so less-than becomes "qtt <= 0" and
        ' more-than becomes "qtt >= 0".
        Double.TryParse(tbQttValue.Text, qttValue)

        Select Case CurrentQttFilter
            Case FiltreQttEnum.All
                ' The checkbox adds or drops the zero-stock rows on top of the chosen quantity
                ' case. For example, Positif with the box ticked gives "qtt >= 0", and unticked
                ' gives "qtt > 0".
                If Not chkDisplayStockZero.Checked Then e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt <> 0"))
            Case FiltreQttEnum.Zero
                e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt = 0"))

            Case FiltreQttEnum.Negatif
                If chkDisplayStockZero.Checked Then
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt <= 0"))
                Else
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt < 0"))
                End If

            Case FiltreQttEnum.Positif
                If chkDisplayStockZero.Checked Then
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt >= 0"))
                Else
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt > 0"))
                End If

            Case FiltreQttEnum.LessThan
                ' The invariant culture keeps the decimal point in the condition, so 2.5 is
                ' written "2.5" rather than "2,5" under a French locale.
                e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt <= " & qttValue.ToString(Globalization.CultureInfo.InvariantCulture)))
                If Not chkDisplayStockZero.Checked Then
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt <> 0"))
                End If

            Case FiltreQttEnum.MoreThan
                e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt >= " & qttValue.ToString(Globalization.CultureInfo.InvariantCulture)))

            ' Sales are rows whose sale price PVS differs from the normal price PV.
            Case FiltreQttEnum.Soldes
                e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "PVS <> PV"))
                If Not chkDisplayStockZero.Checked Then
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "qtt <> 0"))
                End If
        End Select

        ' The barcode interval and the extended filter apply only to per-article rows, so
        ' cumulated searches ignore them.
        If CurrentCumul = CumulEnum.none Then
            If chkIntervalle.Checked Then
                ' A bound of 0 converts to False, leaving that end of the interval open; any other
                ' value is turned into an article id before the comparison.
                If CLng(tbFirstCB.Value) Then
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "id >= " & IdArtOfCode(tbFirstCB)))
                End If

                If CLng(tbLastCB.Value) Then
                    e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, "id <= " & IdArtOfCode(tbLastCB)))
                End If
            End If

            If extFilter.Length Then
                e.Filter.Add(New C1.Data.FilterCondition(DSStockArt, currentDV.TableViewName, extFilter))
            End If
        End If

    End Sub


    ''' <summary>
    ''' The article a barcode bound stands for, as the till reads a typed code: a short code is the
    ''' article number, a code of 8 digits or more its EAN (3001000000017 is article 1). An EAN that
    ''' no article carries is compared as typed.
    ''' </summary>
    Private Shared Function IdArtOfCode(tb As C1.Win.C1Input.C1TextBox) As Long
        ' GetIdArtFromCode fills ean by reference. When it returns -1, that ean is looked up among
        ' article EANs, and if both give -1 the typed number itself is used as the id.
        Dim ean As String = ""
        Dim idArt As Long = slCommun.Utils.GetIdArtFromCode(CStr(tb.Value), ean)
        If idArt = -1 Then idArt = slStVt.Utils.GetIdArtFromCodeEAN(ean)
        Return If(idArt = -1, CLng(tb.Value), idArt)
    End Function

    ''' <summary>
    ''' Restricts the zoom stock to the shops allowed for this search and to the model and colour
    ''' picked by PrintDetails.
    ''' </summary>
    Private Sub DSZoomStock_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSZoomStock.BeforeFill

        ' restriction du poste
        If gMagSelector.AllElemSelected Then
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName,
                                                     "idMag in (select idMag from magView where idPoste=" & slBase.defs.MyPoste.PosteId & ")"))

        Else
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName,
                                                     "idMag in (select id from filterMag where uid=" & gDBConfigMgr.userId & ")"))

        End If

        e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName, "idMod=" & idModPrint))
        If idCoulPrint <> -1 Then
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName, "idCoul=" & idCoulPrint))
        End If

    End Sub

    ''' <summary>
    ''' Column toggles are stored as the strings "True"/"False" under fixed keys, next to the
    ''' zero-stock checkbox.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, Me.chkDisplayStockZero)
        gDialogOptMgr.SetOption(Me, "ShowCritCol", _cmdShowCritCol.Pressed.ToString)
        gDialogOptMgr.SetOption(Me, "ShowObsCol", _cmdShowObsCol.Pressed.ToString)
        gDialogOptMgr.SetOption(Me, "ShowRefCol", _cmdShowRefCol.Pressed.ToString)
        gDialogOptMgr.SetOption(Me, "ShowDesArtCol", _cmdShowDesArtCol.Pressed.ToString)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkDisplayStockZero, False)

        ' Missing options default to "False", which CBool turns into an unpressed toggle.
        _cmdShowCritCol.Pressed = CBool(gDialogOptMgr.GetOption(Me, "ShowCritCol", "False"))
        _cmdShowObsCol.Pressed = CBool(gDialogOptMgr.GetOption(Me, "ShowObsCol", "False"))
        _cmdShowRefCol.Pressed = CBool(gDialogOptMgr.GetOption(Me, "ShowRefCol", "False"))
        _cmdShowDesArtCol.Pressed = CBool(gDialogOptMgr.GetOption(Me, "ShowDesArtCol", "False"))
    End Sub

    ''' <summary>
    ''' Only the average purchase, sale and sale-price columns ask for confirmation; every other
    ''' column is accepted at once.
    ''' </summary>
    Protected Overrides Function ValidateEdit(ByVal r As Integer, ByVal c As Integer, ByVal cbState As C1.Win.C1FlexGrid.CheckEnum) As Boolean

        ' Vérifier si une modification de prix d'achat
        Dim msg As String
        Select Case c
            Case colDef.pam
                msg = My.Resources.TxtConfirmezVousLeChangementDePrixDAchatMoyen
            Case colDef.pvm
                msg = My.Resources.TxtConfirmezVousLeChangementDePrixDeVenteMoyen
            Case colDef.pvsm
                msg = My.Resources.TxtConfirmezVousLeChangementDePrixDeVenteSolde
            Case Else
                Return True
        End Select

        ' When the typed value equals the current cell, editing is closed and False is returned,
        ' so no prompt appears and nothing is stored.
        If CDbl(fgResult(r, c)) = CDbl(fgResult.Editor.Text) Then
            fgResult.FinishEditing(True)
            Return False
        End If

        ' Ajouter ce à quoi ça s'applique
        Select Case CurrentCumul
            Case CumulEnum.none
                msg &= String.Format(My.Resources.TxtFormatPourLArticleN0, CStr(fgResult(r, colDef.idArt)))
            Case CumulEnum.couleur
                msg &= String.Format(My.Resources.TxtFormatPourTOUSLesArticlesDeCouleur0DuModele1,
                                     CStr(fgResult(r, colDef.couleur)), CStr(fgResult(r, colDef.model)))
            Case CumulEnum.model
                msg &= String.Format(My.Resources.TxtFormatPourTOUSLesArticlesDuModele0, CStr(fgResult(r, colDef.model)))
        End Select

        ' The typed text is kept before the dialog opens and written back into the editor after
        ' Yes, so the edit goes on with the value that was confirmed.
        Dim txt As String = fgResult.Editor.Text

        If slTools.SyvozaMessage.Show(msg, My.Resources.TitleModificationDesPrix,
                                      slTools.SyvozaMessageBoxButtons.YesNo,
                                      MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            fgResult.Editor.Text = txt
            Return True
        Else
            fgResult.FinishEditing(True)
            Return False
        End If

    End Function

    ''' <summary>
    ''' The value is stored in the database first and only then shown in the grid.
    ''' </summary>
    Private Sub ProcessValueChange(gridRow As C1.Win.C1FlexGrid.Row, col As Integer)

        StoreValueChange(gridRow, col)
        DisplayValueChange(gridRow, col)

    End Sub

    ''' <summary>
    ''' Picks a stored procedure from the edited column. The five reseller price columns share
    ''' UpdatePVR and are told apart by numPR 1 to 5. numPR is reset first so a previous edit's
    ''' number is not reused. The mr columns and unknown columns leave without calling anything.
    ''' </summary>
    Private Sub StoreValueChange(gridRow As C1.Win.C1FlexGrid.Row, col As Integer)
        numPR = 0
        Dim procName As String
        Select Case col
            Case colDef.pam
                procName = "UpdateStockPA"
            Case colDef.pvm
                procName = "UpdateStockPV"
            Case colDef.pvsm
                procName = "UpdateStockPVS"
            Case colDef.pr1
                procName = "UpdatePVR"
                numPR = 1
            Case colDef.pr2
                procName = "UpdatePVR"
                numPR = 2
            Case colDef.pr3
                procName = "UpdatePVR"
                numPR = 3
            Case colDef.pr4
                procName = "UpdatePVR"
                numPR = 4
            Case colDef.pr5
                procName = "UpdatePVR"
                numPR = 5
            Case colDef.mr1, colDef.mr2, colDef.mr3, colDef.mr4
                Exit Sub
            Case Else
                Return
        End Select

        Using cmd As New cProcExec(procName)
            ' The keys match the cumul level: one article id, a colour and model pair, or a model
            ' alone. The procedure then applies the value to every article those keys cover.
            Select Case CurrentCumul
                Case CumulEnum.none
                    cmd.AddParam("idArt", CLng(gridRow(colDef.idArt)))

                Case CumulEnum.couleur
                    cmd.AddParam("idCoul", CInt(gridRow(colDef.idCoul)))
                    cmd.AddParam("idMod", CInt(gridRow(colDef.idMod)))

                Case CumulEnum.model
                    cmd.AddParam("idMod", CInt(gridRow(colDef.idMod)))

            End Select
            If numPR <> 0 Then
                cmd.AddParam("numPR", numPR)
            End If
            ' The value is read back from the grid cell after the edit, as a Double.
            cmd.AddParam("value", CDbl(gridRow(col)))
            cmd.Exec()
        End Using

    End Sub



End Class
