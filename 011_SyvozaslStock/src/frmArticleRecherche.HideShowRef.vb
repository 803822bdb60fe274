' Hides or shows stock references from the search grid, sets an extended stock filter, and appends
' the selected article to a quantity file. Hiding or showing works on the checked rows, or on
' every data row when none is checked. How it writes depends on the grouping level: whole models,
' model/colour pairs, or single articles. Each change is then logged once for every element id in
' gMagSelector. The grid rows firstDataRow to lastDataRow and the column map colDef are read by
' all three routines.
Imports System.Data.Linq.SqlClient
Imports System.Data.SqlClient
Imports Syvoza.slBase
Imports Syvoza.slTools.cTools
Imports Syvoza.slBaseGrid
Imports Syvoza.slBaseGrid.frmBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slCommun.Utils
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools
Imports Syvoza.slConnect.defs


Partial Public Class frmArticleRecherche
    Inherits frmBaseRech

    ' Basculement de la visibilité des références cochées
    Private Sub HideShowRef()

        Dim uiWithCheckBox As Boolean

        ' This flag decides the scope: when no row is checked, every data row between firstDataRow
        ' and lastDataRow is processed, not an empty set.
        uiWithCheckBox = HasRowChecked()

        ' Masquage
        Dim masq As Integer
        Dim txtMasqDemasq As String

        ' Direction follows the quantity filter. Under CanDelete, masq 0 hides references; under
        ' any other filter, masq 1 shows them again.
        If CurrentQttFilter = FiltreQttEnum.CanDelete Then
            masq = 0
            txtMasqDemasq = My.Resources.TxtMasquer
        Else
            masq = 1
            txtMasqDemasq = My.Resources.TxtMontrer
        End If

        ' The confirmation text differs by scope; answering No leaves the data untouched and skips
        ' the wait cursor.
        If Not uiWithCheckBox Then
            If SyvozaMessage.Show(String.Format(My.Resources.TxtFormatVoulezVous0ToutesLesReferences, txtMasqDemasq), My.Resources.TitleMasquageDeReferences, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
        Else
            If SyvozaMessage.Show(String.Format(My.Resources.TxtFormatVoulezVous0Les1ReferencesSelectionnees, txtMasqDemasq, CountCheckedRows), My.Resources.TitleMasquageDeReferences, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Counts processed grid rows, not articles. For example, 3 checked model rows covering 12
        ' articles give 3 in the log text.
        Dim NbchangeBefore As Integer = 0

        Select Case CurrentCumul
            Case CumulEnum.model
                ' Hiding with supplier EANs enabled cannot use the plain visibility call, because
                ' each article also gets a new codeB_EAN built from its own id.
                If masq = 0 And gGlobalOptions.UseEANFourn Then
                    Using ctx As New dcStocksDataContext(gDBConfigMgr.cxString)
                        Dim item As Article
                        For row As Integer = firstDataRow To lastDataRow
                            ' Vérifier si la ligne est cochée
                            If Not uiWithCheckBox OrElse uiWithCheckBox And CBool(fgResult(row, colDef.sel)) Then
                                ' Only articles still visible are loaded, so articles of the model
                                ' that are already hidden keep their existing EAN.
                                Dim unars = From a As Article In ctx.Articles
                                            Where a.idMod = CInt(fgResult(row, colDef.idMod)) _
                                            And a.visible = True
                                For Each item In unars
                                    item.visible = False
                                    item.codeB_EAN = slCommun.Utils.BuildEAN(item.id)
                                Next
                                NbchangeBefore += 1
                            End If
                        Next
                        ' All tracked changes from every row go to the database in this single
                        ' SubmitChanges call, after the loop.
                        ctx.SubmitChanges()
                    End Using
                Else
                    Using ctx As New dcStocksDataContext(gDBConfigMgr.cxString)
                        For row As Integer = firstDataRow To lastDataRow
                            ' Vérifier si la ligne est cochée
                            If Not uiWithCheckBox OrElse uiWithCheckBox And CBool(fgResult(row, colDef.sel)) Then
                                ' The data context method receives the model id and masq directly,
                                ' so no tracked entities or SubmitChanges are involved on this
                                ' path.
                                ctx.ChangeModelVisibility(CInt(fgResult(row, colDef.idMod)), masq)
                                NbchangeBefore += 1
                            End If
                        Next
                    End Using
                End If

                ' One log entry is written per selected element, each carrying the same total row
                ' count.
                For Each elid As Integer In gMagSelector.ElemIdList
                    If masq = 0 Then
                        LogOperation(elid, "Masquage " & NbchangeBefore & " modèles", 0, New Decimal(0.0), TypeOperation.annul, 0, False, False)
                    Else
                        LogOperation(elid, "Démasquage " & NbchangeBefore & " modèles", 0, New Decimal(0.0), TypeOperation.annul, 0, False, False)
                    End If
                Next


            ' Same logic as the model case, but each row is matched on both model id and colour
            ' id.
            Case CumulEnum.couleur
                If masq = 0 And gGlobalOptions.UseEANFourn Then

                    Using ctx As New dcStocksDataContext(gDBConfigMgr.cxString)
                        Dim item As Article
                        For row As Integer = firstDataRow To lastDataRow
                            ' Vérifier si la ligne est cochée
                            If Not uiWithCheckBox OrElse uiWithCheckBox And CBool(fgResult(row, colDef.sel)) Then
                                Dim unars = From a As Article In ctx.Articles
                                            Where a.idMod = CInt(fgResult(row, colDef.idMod)) _
                                            And a.idCoul = CInt(fgResult(row, colDef.idCoul)) _
                                            And a.visible = True
                                For Each item In unars
                                    item.visible = False
                                    item.codeB_EAN = slCommun.Utils.BuildEAN(item.id)
                                Next
                                NbchangeBefore += 1
                            End If
                        Next
                        ctx.SubmitChanges()
                    End Using
                Else
                    Using ctx As New dcStocksDataContext(gDBConfigMgr.cxString)
                        For row As Integer = firstDataRow To lastDataRow
                            ' Vérifier si la ligne est cochée
                            If Not uiWithCheckBox OrElse uiWithCheckBox And CBool(fgResult(row, colDef.sel)) Then
                                ' The colour-level visibility call takes model id, colour id and
                                ' masq, in the same way as the model-level call.
                                ctx.ChangeCouleurVisibility(CInt(fgResult(row, colDef.idMod)), CInt(fgResult(row, colDef.idCoul)), masq)
                                NbchangeBefore += 1
                            End If
                        Next
                    End Using
                End If

                For Each elid As Integer In gMagSelector.ElemIdList
                    If masq = 0 Then
                        LogOperation(elid, "Masquage " & NbchangeBefore & " modèles/couleur", 0, New Decimal(0.0), TypeOperation.annul, 0, False, False)
                    Else
                        LogOperation(elid, "Démasquage " & NbchangeBefore & " modèles/couleur", 0, New Decimal(0.0), TypeOperation.annul, 0, False, False)
                    End If
                Next

            ' At article level, each row maps to a single article through its idArt column, and
            ' all changes are submitted once after the loop.
            Case CumulEnum.none
                Using ctx As New dcStocksDataContext(gDBConfigMgr.cxString)
                    Dim item As Article
                    For row As Integer = firstDataRow To lastDataRow
                        ' Vérifier si la ligne est cochée
                        If Not uiWithCheckBox OrElse uiWithCheckBox And CBool(fgResult(row, colDef.sel)) Then
                            ' First throws if no article has that id, so the SubmitChanges below
                            ' is never reached and none of the rows are saved.
                            item = (From a As Article In ctx.Articles
                                   Where a.id = CLng(fgResult(row, colDef.idArt))).First
                            ' Unlike the grouped cases, the EAN is rebuilt here even when the
                            ' article is already hidden.
                            If masq = 0 And gGlobalOptions.UseEANFourn Then item.codeB_EAN = slCommun.Utils.BuildEAN(item.id)
                            ' masq 0 sets visible to False and masq 1 sets it to True, so the same
                            ' loop handles both directions.
                            item.visible = (masq <> 0)
                            NbchangeBefore += 1
                        End If
                    Next
                    ctx.SubmitChanges()

                    For Each elid As Integer In gMagSelector.ElemIdList

                        If masq = 0 Then
                            LogOperation(elid, "Masquage " & NbchangeBefore & " articles", 0, New Decimal(0.0), TypeOperation.annul, 0, False, False)
                        Else
                            LogOperation(elid, "Démasquage " & NbchangeBefore & " articles", 0, New Decimal(0.0), TypeOperation.annul, 0, False, False)
                        End If
                    Next

                End Using
        End Select

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The filter only changes when the dialog returns OK. GetFilter receives the label's text, and
    ''' the tooltip is then refreshed from that text, so long filter descriptions stay readable.
    ''' </summary>
    Private Sub SelectExtendedFilter()
        Using formPar As New frmStockFilter
            If formPar.ShowDialog() = DialogResult.OK Then
                extFilter = formPar.GetFilter(lblExtFilter.Text)
                tTip.SetToolTip(lblExtFilter, lblExtFilter.Text)
                ' Action buttons are disabled after a filter change, presumably until a new search
                ' is run with the new filter.
                EnableActionButtons(False)
            End If
        End Using
    End Sub

    ' On ajoute un article au fichier d'import Excel pour l'import PHL AUTO
    Private Sub AddCodeToPHLAuto()
        ' Nothing happens when no file name is set or when the selection is above the first data
        ' row, such as a header row.
        If PHLAutoFileName Is Nothing OrElse fgResult.RowSel < firstDataRow Then Exit Sub

        Dim LeCode As Long = fgResult.Item(fgResult.RowSel, colDef.idArt)
        Dim Qte As Integer

        ' A line is written only if the quantity prompt succeeds; cancelling leaves the file as it
        ' is.
        If EnterInteger(My.Resources.QuantitéPourLeCode & LeCode, Qte) Then
            Dim sw As IO.StreamWriter

            ' The file is created on first use and appended to afterwards, so earlier entries are
            ' kept.
            If Not IO.File.Exists(PHLAutoFileName) Then
                sw = IO.File.CreateText(PHLAutoFileName)
            Else
                sw = IO.File.AppendText(PHLAutoFileName)
            End If

            ' Each entry is one semicolon-separated line; code 12345 with quantity 2 gives
            ' "12345;2".
            sw.WriteLine(String.Format("{0};{1}", LeCode, Qte))
            sw.Flush()
            sw.Close()
        End If
    End Sub

End Class
