' Searches client vouchers into a result grid whose first column holds a selection checkbox, and
' lets the user delete or export the checked rows. Before the dialog shows, a balance panel is
' hidden unless a derived class set soldeColPlus; when set, the balance is recomputed from the
' total row after every total. Deletion picks a stored procedure from typeBon, can first uncheck
' invoiced rows, and runs each row in its own transaction. PDF export prints each checked voucher
' through the detail form given by InitDetailForm and merges the files. Derived classes supply
' InitDetailForm and WriteDeleteLog; the base versions here only throw.
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid
Imports Syvoza.slConnect
Imports System.IO
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slBons
Imports Syvoza.slBaseGrid
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports System.Text
Imports C1.C1Preview

Public Class frmRechBonClient
	Inherits frmBaseRech

	''' <summary>
	''' Chooses the delete procedure: BS, BCF and FACT each map to one, and any other type makes
	''' ProcessDeleteBon throw.
	''' </summary>
	Protected typeBon As TypeBon
	''' <summary>
	''' Copied from elemSel.MonoSelectionId in OnElemChanged.
	''' </summary>
	Protected idClient As Integer

	''' <summary>
	''' Grid columns whose total-row difference is the balance; -1 hides the balance panel and the
	''' balance line when printing. Only soldeColPlus is tested, so a derived class must set both.
	''' </summary>
	Protected soldeColPlus As Integer = -1
	Protected soldeColMoins As Integer = -1
	''' <summary>
	''' Set by SetModeSaisie; PostInitializeDialog reads it to leave out the PDF export menu.
	''' </summary>
	Protected modeSaisie As Boolean
	''' <summary>
	''' Column holding whether a voucher is invoiced; -1 skips the invoiced check before deletion.
	''' </summary>
	Protected colIsFact As Integer = -1
	''' <summary>
	''' Set during each deletion run; only BS vouchers ask for it, and when True the procedure
	''' receives a deleteStock parameter.
	''' </summary>
	Protected deleteStock As Boolean

	''' <summary>
	''' Reset by PrepareHeaders and built in PostPrintGrid, so each print starts without the
	''' previous balance line.
	''' </summary>
	Protected infoTable As RenderTable

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

#Region "CONSTANTES"
    'Tableau resultat
    Protected Const colSel As Integer = 0
    ''' <summary>
    ''' Key for sorting and for the tree grouping by client.
    ''' </summary>
    Protected Const colNomClient As Integer = 1
    Protected Const colNumBon As Integer = 02
    ''' <summary>
    ''' Id passed to the delete procedure and to the detail form.
    ''' </summary>
    Protected Const colIdBon As Integer = 03
    Protected Const colPAExp As Integer = 04

#End Region

    Public Sub New()
        MyBase.New()
        ' The controls keep the places of the resources: the sizer's grid would bind them to its
        ' lines at the form's first size and move them when the form takes its own.
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
		InitializeComponent()
		canSaveRequest = False
	End Sub

	''' <summary>
	''' Must run before PostInitializeDialog for the export menu to be left out.
	''' </summary>
	Public Overridable Sub SetModeSaisie()
		modeSaisie = True
		btSelectionSplit.Visible = False
	End Sub

	Public Shadows Function ShowDialog() As DialogResult
		lblSolde.Value = 0
		fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        ' With no balance column, the panel is hidden and undocked.
        If soldeColPlus = -1 Then
            pnlSolde.Visible = False
            pnlSolde.Dock = DockStyle.None
        End If
        Return MyBase.ShowDialog()
    End Function

	Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
		MyBase.EnableActionButtons(enable)
		' The split button follows the base action buttons; a date change disables them until a
		' new search.
		btSelectionSplit.Enabled = enable
	End Sub

	Protected Overrides Sub PostInitializeDialog()
		MyBase.PostInitializeDialog()
        If Not modeSaisie Then
            AddCustomMenu(1, "Exporter en PDF les bons sélectionnés", My.Resources.pdf_16)
        End If
    End Sub

	Protected Overrides Function PreProcessSearch() As Boolean
		' Clears the previous balance and grouping; grouping is offered only when more than one
		' client is selected.
		ucDateSel.Store()
		lblSolde.Value = 0
		chkGroup.Checked = False
		chkGroup.Enabled = gClientSelector.SelectedElemCount > 1
		Return True
	End Function

#Region "SELECTION ET AFFICHAGE DES RESULTATS"

	Protected Overrides Sub ComputeTotal(clearGrid As Boolean)
		MyBase.ComputeTotal(clearGrid)
		If soldeColPlus <> -1 Then
			' Example: a total row of 1500 in soldeColPlus and 400 in soldeColMoins shows 1100.
			lblSolde.Value = CDbl(fgResult(totalRow, soldeColPlus)) - CDbl(fgResult(totalRow, soldeColMoins))
		End If
	End Sub

	Protected Overridable Sub ChangeGrouping()
        ' Old total rows are removed first so they are not sorted among the data or counted again.
        ClearTotalRows()
        If chkGroup.Checked Then
            'On calcule les totaux
            fgResult.Sort(SortFlags.Ascending, colNomClient)
            ComputeTotal()

            'On regroupe par client
            fgResult.Tree.Column = colNomClient
            RefreshTotal("{0}", colNomClient)

            fgResult.AutoSizeCols()

            ' Shows the tree at outline level 1; isTreeMode then stops editing of the node rows.
            fgResult.Tree.Show(1)
            isTreeMode = True
		Else
			ComputeTotal()
            fgResult.AutoSizeCols()

            isTreeMode = False
		End If
	End Sub

#End Region

#Region "EFFACEMENT DES BONS"
	Protected Overridable Sub WriteDeleteLog(row As Integer)
		' Called after each committed deletion with the grid row of the deleted voucher.
		Throw New SyvozaException("WriteDeleteLog doit être défini dans la classe de base")
	End Sub

	Protected Overridable Sub ProcessDeleteBon()
        tr.TraceFunctionEntry(False)
        Dim nSel As Integer = 0
        Dim nErr As Integer = 0
        Dim i As Integer
        Dim msg As String
        ' CheckFact unchecks invoiced rows first and returns False if the user chooses to stop.
        If colIsFact = -1 OrElse CheckFact() Then
            deleteStock = False
            Dim proc As String
            Select Case typeBon
                Case TypeBon.BS : proc = "DeleteBL"
                    If SyvozaMessage.Show("Voulez-vous modifier les stocks et les statistiques associés aux bons sélectionnés ?", "Suppression de bon",
                                           SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then deleteStock = True Else deleteStock = False

                Case TypeBon.BCF : proc = "DeleteBC"
                Case TypeBon.FACT : proc = "DeleteFacture"
				Case Else : Throw New SyvozaException("Le type de bon " & CStr(CInt(typeBon)) & " ne supporte pas l'effacement.")
			End Select
			For i = firstDataRow To lastDataRow
				If CBool(fgResult(i, colSel)) Then nSel += 1
			Next
			' Nothing to delete, which also happens when CheckFact unchecked every selected row.
			If nSel = 0 Then Exit Sub
			If nSel = 1 Then msg = "Voulez-vous réellement supprimer la pièce selectionnée ?" Else _
				msg = "Voulez-vous réellement supprimer les " & CStr(nSel) & " pièces selectionnées ?"
			If SyvozaMessage.Show(msg,
								  "Confirmation d'effacement",
								  SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then

                ' Only Yes carries on with the deletion. No and Cancel both stop here.
                If deleteStock AndAlso cBaseEntrepotMgr.IsInUse Then
                    ' Stock deletion with the warehouse manager in use needs a second
                    ' confirmation; any answer but Yes stops before any row is touched.
                    If SyvozaMessage.Show("Aucun mouvement d'entrepot ne sera créé!",
                                          msg,
                                          "Confirmation d'effacement",
                                          SyvozaMessageBoxButtons.YesNoCancel, MessageBoxIcon.Error) <> DialogResult.Yes Then
                        Exit Sub
                    End If
                End If

                Dim bon As Integer
                For i = firstDataRow To lastDataRow
                    If CBool(fgResult(i, colSel)) Then
                        ' The loop reads the row's voucher id, so a failure message can still name
                        ' the voucher.
                        bon = CInt(fgResult(i, colIdBon))
                        Try
                            ' Each row is deleted in a transaction of its own, which the command
                            ' takes when it is made. For FACT and AVOIR, the client statistics are
                            ' deleted before the procedure (they are read from the invoice it
                            ' removes), and a failing procedure rolls them back with it.
                            gTxMgr.StartTransaction()
                            Using cmd As New cProcExec(proc)
                                cmd.AddParam("idBon", bon)
                                If deleteStock Then
                                    cmd.AddParam("deleteStock", True)
                                End If
                                If typeBon = TypeBon.FACT OrElse typeBon = TypeBon.AVOIR Then
                                    cStatClient.DeleteStatFact(bon)
                                End If
                                cmd.Exec()
                            End Using
                            gTxMgr.CommitTransaction()
                            WriteDeleteLog(i)
                            ' Success unchecks the row and failure keeps it checked, so the rows
                            ' still checked afterwards are exactly the failed ones.
                            fgResult(i, colSel) = False
                        Catch ex As Exception
                            gTxMgr.RollbackTransaction()
                            tr.TraceMsg(String.Format("Erreur d'effacement bon {0}: {1}", bon, ex.Message), TraceLevel.Verbose)
                            fgResult(i, colSel) = True
                            nErr += 1
                        End Try
                    End If
                Next
                ' The integer is taken as a Boolean: any failure count above zero shows the
                ' report.
                If nErr Then
                    Dim sbErr As New StringBuilder
                    For i = firstDataRow To lastDataRow
                        If CBool(fgResult(i, colSel)) Then
                            sbErr.Append(CStr(fgResult(i, colNumBon)) & "; ")
                        End If
                    Next
                    ' Drops the trailing "; "; e.g. failures on A12 and A15 give "A12; A15".
                    sbErr.Length -= 2   'Trim('; ')
                    SyvozaMessage.Show($"L'effacement de {nErr} bon(s) a échoué:{vbCrLf}{sbErr}", "Erreur d'effacement", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' Reloads the grid so deleted vouchers disappear, whether or not some failed.
                ProcessStartSearch()
                tr.TraceFunctionExit()
            End If
        End If
    End Sub

	Private Function CheckFact() As Boolean
		Dim nFact As Integer = 0
		Dim i As Integer
		For i = firstDataRow To lastDataRow
			' Example: three rows checked with one invoiced leaves two checked and reports 1.
			If CBool(fgResult(i, colSel)) And CBool(fgResult(i, colIsFact)) Then
				fgResult(i, colSel) = False
				nFact += 1
			End If
		Next
		If nFact Then
			Dim message As String = String.Format("Il est impossible de supprimer le(s) {0} bon(s) facturé(s) sélectionné(s).", nFact)
			If SyvozaMessage.Show(message, "Voulez-vous continuer l'opération sur les bons non facturés ?", "Attention",
									SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = 7 Then
				Return False
			End If
		End If
		Return True
    End Function

#End Region

    Protected Overrides Sub PrepareHeaders()
        ' Writing at Rows.Count adds each line below those the header table already holds.
        headerTable = cp.PrepareHeaderTable
        Dim lin As Integer = headerTable.Rows.Count
        headerTable.Cells(lin, 0).Text = "Clients: " & gClientSelector.Title
        lin += 1
        headerTable.Cells(lin, 0).Text = "Plage de date: " & ucDateSel.StartDateStr & " au " & ucDateSel.EndDateStr
        infoTable = Nothing
    End Sub

    Protected Overrides Sub PostPrintGrid()
        If Me.soldeColPlus <> -1 Then
            ' The balance line is added after the grid, taking its text from the label
            ' ComputeTotal filled.
            If infoTable Is Nothing Then infoTable = cp.PrepareHeaderTable
            infoTable.Cells(infoTable.Rows.Count, 0).Text = "Solde: " & lblSolde.Text
		End If
		If infoTable IsNot Nothing Then
			cp.NewLine()
			cp.AddElement(infoTable)
		End If
		MyBase.PostPrintGrid()
	End Sub

	Protected Overridable Function InitDetailForm() As frmDetailBon
		' Supplies the detail form PDF export uses to print each voucher.
		Throw New SyvozaException("La fonction InitDetailForm doit être implémentée dans les classes dérivées de frmRechBonClient")
	End Function

    Private Sub ExportSelectionToPdf()
        Dim nbTot As Integer = CountCheckedRows()
        If nbTot = 0 Then
            SyvozaMessage.Show("Vous devez au moins sélectionner un bons.", "Exportation de bons")
            Exit Sub
        End If
		Dim outfile As String = GetSaveFileName("Fichier PDF (*.pdf)|*.pdf", "Fichier de destination")
		' Nothing is returned when the user closes the file dialog.
		If outfile Is Nothing Then Exit Sub

		Dim tmpFiles As New Dictionary(Of String, String)
        Dim i As Integer
        Dim bon As String = ""
        Dim nbIter As Integer = 0
        Dim status As New frmStatus
        ' One detail form is reused for every voucher and disposed in Finally.
        Dim frm = InitDetailForm()

        Try
            For i = firstDataRow To lastDataRow
                If CBool(fgResult(i, colSel)) Then
                    'On traite le bon
                    nbIter += 1

                    'On cree le pdf temporaire
                    frm.OutputFile = Nothing
                    ' OutputFile is cleared first so the path read afterwards belongs to this
                    ' voucher.
                    frm.ShowDialog(CInt(fgResult(i, colIdBon)), AutoPrintMode.Printing)

                    'On cree le marqueur
                    status.Show(String.Format("Impression en cours {0} / {1} ...", nbIter, nbTot))

                    'Si on les a annulé l'impression, on sort sans rien faire
                    If frm.PrintCanceled Then Exit Sub

                    'Ajout du marqueur
                    bon = CStr(fgResult(i, colNumBon))
                    ' Vouchers without a number are keyed by their position in the export; a
                    ' number seen twice makes Add throw, which the Catch wraps.
                    If String.IsNullOrEmpty(bon) Then bon = nbIter.ToString

                    'Ajout à la liste
                    tmpFiles.Add(bon, frm.OutputFile)
                End If
            Next i

            'On créé le fichier final
            status.Show("Création du fichier final ...")
            ' Merges the temporary files, taking each voucher's key as its marker, into the chosen
            ' file.
            cPDFTools.MergeFiles(tmpFiles, outfile)

        Catch ex As Exception
            'On masque la fenetre d'attente
            status.Hide()
            ' The cause is kept as the inner exception; Finally still runs before it leaves.
            Throw New SyvozaException("Erreur lors de la génération du pdf", ex)
        Finally
            'On masque la fenetre d'attente
            status.Hide()
            status.Dispose()
            frm.Dispose()

            'On efface les pdf temporaires
            For Each sTmp As String In tmpFiles.Values
                ' Temporary PDFs are removed on every path, including cancel and error.
                If File.Exists(sTmp) Then File.Delete(sTmp)
            Next

        End Try

    End Sub

#Region "GESTIONNAIRES D'EVENEMENT UI"

    Protected Overrides Sub OnElemChanged()
        ' Updated before the base call so its handling sees the new client.
        idClient = elemSel.MonoSelectionId
        MyBase.OnElemChanged()
    End Sub

    Private Sub ucDateSel_ValueChanged(sender As Object, e As EventArgs) Handles ucDateSel.ValueChanged
        EnableActionButtons(False)
    End Sub

	Private Sub btDeleteSelection_Click(sender As Object, e As System.EventArgs) Handles btDeleteSelection.Click
		ProcessDeleteBon()
	End Sub

	Private Sub fgResult_StartEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.StartEdit
		' In tree mode, client subtotal nodes stay read-only; only data rows can be checked.
		If isTreeMode AndAlso fgResult.Rows(e.Row).IsNode Then
			e.Cancel = True
		End If
	End Sub

	Private Sub chkGroup_CheckedChanged(sender As Object, e As EventArgs) Handles chkGroup.CheckedChanged
		' Skipped while a search runs or the grid is empty, which also covers PreProcessSearch
		' unchecking the box.
		If searchingMode OrElse dataRows = 0 Then Exit Sub
		ChangeGrouping()
	End Sub

    Protected Overrides Sub HandleCustomMenu1()
        ' Menu 1 is the PDF export entry added in PostInitializeDialog.
        ExportSelectionToPdf()
    End Sub

#End Region

End Class
