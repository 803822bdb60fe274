' Lists the stock rows that sit below a chosen alert threshold and turns their shortfalls into
' supplier orders, retrocessions or internal orders. ShowDialog first asks for a level, which
' picks the alarm column that both the BeforeFill filter and FillGrid read. FillGrid loads the
' threshold view and can overlay pending order quantities from a second view keyed by article and
' store. It then computes each row's gap and colours the row, and PostFillGrid groups rows by
' article when several stores are selected. currentDV tells the BeforeFill handler which view is
' being filled, so it must be set before each Fill call. The actions write the negative gaps of
' the rows in use to a temporary file, hand that file to frmSaisieCB, and then delete it.
Imports System.io
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools
Imports Syvoza.slBons

Public Class frmSeuilRech
	Inherits Syvoza.slBaseGrid.frmBaseRech

#Region "Colonnes de la grille"
	''' <summary>
	''' Grid column indexes, in the same order as the descriptors in myColList. PrepareGrid computes
	''' header spans from qtt and pam, so reordering members moves those headers. lastCol is one
	''' past the last column and bounds the row colouring.
	''' </summary>
	Private Enum colDef
		sel
		idArt
		fourn
		cat
		scat
		model
		couleur
		taille
		longueur
		mag
		qtt
		qttCom
		alarm
		ecart
		pam
		idMag
		lastCol
	End Enum

	''' <summary>
	''' Holds one descriptor per colDef member except lastCol, in enum order, so a column added here
	''' needs a matching enum member at the same position.
	''' </summary>
	Dim myColList As New List(Of slCommun.cGridColDesc) From { _
	 New slCommun.cGridColDesc("Sel", slCommun.cGridColDesc.gridColType.SelectColumn, 4), _
	 New slCommun.cGridColDesc("Code", slCommun.cGridColDesc.gridColType.code), _
	 New slCommun.cGridColDesc("Fournisseur"), _
	 New slCommun.cGridColDesc("Catégorie"), _
	 New slCommun.cGridColDesc("Sous Catégorie"), _
	 New slCommun.cGridColDesc("Modèle"), _
	 New slCommun.cGridColDesc("Couleur"), _
	 New slCommun.cGridColDesc("Taille"), _
	 New slCommun.cGridColDesc("Longueur"), _
	 New slCommun.cGridColDesc("Magasin"), _
	 New slCommun.cGridColDesc("Stock", slCommun.cGridColDesc.gridColType.integer, 2), _
     New slCommun.cGridColDesc("Comm.", slCommun.cGridColDesc.gridColType.integer, 3), _
	 New slCommun.cGridColDesc("Seuil", slCommun.cGridColDesc.gridColType.integer, 2), _
	 New slCommun.cGridColDesc("Ecart", slCommun.cGridColDesc.gridColType.integer, 2), _
	 New slCommun.cGridColDesc("P.A. Moyen", slCommun.cGridColDesc.gridColType.money), _
	 New slCommun.cGridColDesc("idMag", slCommun.cGridColDesc.gridColType.integer, 1) _
	 }
	''' <summary>
	''' Holds "alarm1", "alarm2" or "alarm3", set by ShowDialog. FillGrid reads the threshold from
	''' this column, and the BeforeFill filter expression is built from it.
	''' </summary>
	Private levelCol As String
	''' <summary>
	''' The chosen level number, passed to frmSeuilConsult and printed in the report header.
	''' </summary>
	Private currentlevel As Integer
	''' <summary>
	''' Pending ordered quantities keyed "idArt_idMag", for example article 120 in store 3 gives
	''' "120_3". FillGrid looks up each grid row with the same key format.
	''' </summary>
	Private lstCommande As New SortedDictionary(Of String, Integer)
	''' <summary>
	''' The view currently being filled. The BeforeFill handler adds the threshold condition only
	''' when this is dvRechSeuil2.
	''' </summary>
	Private currentDV As C1.Data.C1DataView
#End Region

#Region "initialisations"
	Public Sub New()

		' Cet appel est requis par le concepteur.
		InitializeComponent()

		' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
		If Not Me.DesignMode Then
            ' The designer-placed filter is taken out and replaced by a quick or full filter
            ' depending on the station setting. The old control is given to the new one's
            ' constructor before the new one is added back.
            Me.szDialog.Controls.Remove(Me.UcProdFilter1)
            If slBase.defs.MyPoste.LoadSimpleProductFilter Then
                Me.UcProdFilter1 = New slStVt.ucProdFilterQuick(Me.UcProdFilter1)
            Else
                Me.UcProdFilter1 = New slStVt.ucProdFilter(Me.UcProdFilter1)
            End If
            Me.szDialog.Controls.Add(Me.UcProdFilter1)
		End If
		Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.VerticalOnly
		Me.ColList = myColList
		Me.fgAllowEdit = True
        Me.fgAllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
		Me.fgAllowGrouping = True
		Me.fgAllowTreeZoom = True
		' Two fixed rows: row 0 carries the merged group headers built in PrepareGrid, so data
		' starts at row 2.
		Me.fixedRows = 2
	End Sub

	''' <summary>
	''' Asks for the threshold level before the search form opens. A cancelled level dialog returns
	''' Cancel without showing the form, and a level outside 1 to 3 leaves levelCol unchanged.
	''' </summary>
	Public Overloads Function ShowDialog() As DialogResult
		Using dlg As New frmSeuilSelectLevel
			If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
				currentlevel = dlg.Level
				Select Case dlg.Level
					Case 1
						levelCol = "alarm1"
					Case 2
						levelCol = "alarm2"
					Case 3
						levelCol = "alarm3"
				End Select
			Else
				Return Windows.Forms.DialogResult.Cancel
			End If
		End Using
		Return MyBase.ShowDialog
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        Me.SetIcon(My.Resources.StockSeuil_16)
		Me.UcProdFilter1.Init(False)
		' si un magasin unique : supprimer le bouton rétrocession
		If gMagSelector.ElemCount = 1 Then
			Me.btRetrocession.Visible = False
		End If
	End Sub

	Protected Overrides Sub PrepareGrid()
		MyBase.PrepareGrid()
		Dim rg As CellRange
		With Me.fgResult.Rows(0)
			.AllowMerging = True
			.TextAlign = TextAlignEnum.CenterCenter
			.Style.Font = New Font(.Style.Font, FontStyle.Bold)
		End With
		' With idArt = 1 and qtt = 10, "Désignation" spans columns 1 to 8 (up to longueur). The
		' store column 9 stays outside both headers.
		rg = Me.fgResult.GetCellRange(0, colDef.idArt, 0, colDef.qtt - 2)
		rg.Data = "Désignation"
		' With qtt = 10 and pam = 14, "Stocks" spans columns 10 to 13: stock, ordered, threshold
		' and gap.
		rg = Me.fgResult.GetCellRange(0, colDef.qtt, 0, colDef.pam - 1)
		rg.Data = "Stocks"
	End Sub

	Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
		MyBase.EnableActionButtons(enable)
		' CreateBC sends the order to UcProdFilter1.idFourn, so this button needs a supplier in
		' the filter.
		btCommandeFournisseur.Enabled = enable AndAlso UcProdFilter1.HasFournFilter
		btRetrocession.Enabled = enable
	End Sub
#End Region

	Protected Overrides Function FillGrid() As Integer
		Dim i As Integer
		Dim d As C1.Data.C1DataRow
		Dim gRow As Row
		Dim key As String
		Dim nbRows As Integer
		' The ordered column is shown only when pending orders are included.
		Me.fgResult.Cols(colDef.qttCom).Visible = Me.chkStockCom.Checked
		' Must be set before Fill so the BeforeFill handler adds the threshold condition for this
		' view.
		currentDV = Me.dvRechSeuil2
		Me.BeginDatabaseSearch()
		Me.DSRechSeuil2.Clear()
		Me.DSRechSeuil2.Fill(New String() {Me.dvRechSeuil2.TableViewName})
		' No matching rows gives 0 and leaves the grid empty.
		If Me.dvRechSeuil2.Count = 0 Then
			Me.EndDatabaseSearch()
			Return 0
		End If
		nbRows = Me.dvRechSeuil2.Count
		Me.EndDatabaseSearch()
		For i = 0 To Me.dvRechSeuil2.Count - 1
			Me.StepProgressBar(i / Me.dvRechSeuil2.Count)
			d = Me.dvRechSeuil2(i)
			gRow = Me.fgResult.Rows.Add()
			gRow(colDef.idArt) = d("idArt")
			gRow(colDef.idMag) = d("idMag")
			gRow(colDef.fourn) = d("fourn")
			gRow(colDef.model) = d("nomMod")
			gRow(colDef.mag) = d("nomMag")
			gRow(colDef.cat) = d("cat")
			gRow(colDef.scat) = d("SCat")
			gRow(colDef.couleur) = d("couleur")
			gRow(colDef.taille) = d("taille")
			gRow(colDef.longueur) = d("longueur")
			gRow(colDef.qtt) = d("Qtt")
			' Defaults to 0 so the gap computation below can convert it even when no pending order
			' matches.
			gRow(colDef.qttCom) = 0
			gRow(colDef.pam) = d("pam")
			gRow(colDef.alarm) = d(Me.levelCol)
		Next
		' The list is emptied on every search, so leaving the checkbox unticked leaves every
		' ordered quantity at 0.
		Me.lstCommande.Clear()
		If Me.chkStockCom.Checked Then
			Me.GetStockComInfo()
		End If
		For i = Me.fixedRows To Me.fgResult.Rows.Count - 1
			gRow = Me.fgResult.Rows(i)
			key = String.Format("{0}_{1}", gRow(colDef.idArt), gRow(colDef.idMag))
			If Me.lstCommande.ContainsKey(key) Then
				gRow(colDef.qttCom) = Me.lstCommande.Item(key)

			End If
			' Gap = stock + ordered − threshold. For example, stock 2, ordered 1 and threshold 5
			' give −2: the row turns red and exports a quantity of 2.
			gRow(colDef.ecart) = CInt(gRow(colDef.qtt)) + CInt(gRow(colDef.qttCom)) - CInt(gRow(colDef.alarm))
			SetSeuilCols(gRow)
		Next
		Return nbRows
	End Function

	Private Sub GetStockComInfo()
		Dim i As Integer
		Me.ucDateSel.Store()
		' Switching the view makes the BeforeFill handler apply only the product filter. The
		' threshold rows are already copied into the grid, so clearing the shared dataset below
		' loses nothing shown.
		currentDV = Me.dvRechSeuilCom2
		Me.BeginDatabaseSearch()
		Me.DSRechSeuil2.Clear()
		Me.DSRechSeuil2.Fill(New String() {Me.dvRechSeuilCom2.TableViewName})
		Me.EndDatabaseSearch()
		' An empty result leaves lstCommande empty, since FillGrid has just cleared it.
		If Me.dvRechSeuilCom2.Count = 0 Then Exit Sub
		Me.lstCommande.Clear()
		Dim key As String
		For i = 0 To Me.dvRechSeuilCom2.Count() - 1
			key = String.Format("{0}_{1}", Me.dvRechSeuilCom2.Item(i)("idArt"), Me.dvRechSeuilCom2.Item(i)("idMag"))
			' SortedDictionary.Add throws if the view returns two rows with the same article and
			' store.
			Me.lstCommande.Add(key, CInt(Me.dvRechSeuilCom2.Item(i)("qteRest")))
		Next
	End Sub

	Private Sub SetSeuilCols(ByVal gridRow As Row)
		' Covers the whole row, from the selection column to the last column.
		Dim rg As CellRange = Me.fgResult.GetCellRange(gridRow.Index, colDef.sel, gridRow.Index, colDef.lastCol - 1)
		Dim r As CellStyle = rg.StyleNew
		' A negative gap marks a shortfall and is the same condition MyExportToPHL uses to choose
		' rows.
		If CInt(gridRow(colDef.ecart)) < 0 Then
			rg.StyleDisplay.ForeColor = Color.Red
		Else
			rg.StyleDisplay.ForeColor = Color.Black
		End If
	End Sub

	Private Sub GroupArticles()
		Dim i As Integer
		' Grouping happens only when there are rows and more than one store is selected. With one
		' store each article has a single row.
		If Me.dataRows = 0 OrElse gMagSelector.SelectedElemCount <= 1 Then Exit Sub
		Me.fgResult.BeginUpdate()
		' Sorting by article puts an article's store rows next to each other before the tree is
		' built on that column.
		Me.fgResult.Sort(SortFlags.Ascending, colDef.idArt)
		Me.fgResult.Tree.Column = colDef.idArt
		' The total rows become tree nodes.
		Me.RefreshTotal("", colDef.idArt)
		Me.isTreeMode = True
		For i = firstDataRow To lastDataRow
			If Me.fgResult.Rows(i).IsNode Then
				' A node row takes its descriptive columns from the data row just below it, which
				' belongs to the same article after the sort.
				Me.fgResult(i, colDef.idArt) = Me.fgResult(i + 1, colDef.idArt)
				Me.fgResult(i, colDef.fourn) = Me.fgResult(i + 1, colDef.fourn)
				Me.fgResult(i, colDef.cat) = Me.fgResult(i + 1, colDef.cat)
				Me.fgResult(i, colDef.scat) = Me.fgResult(i + 1, colDef.scat)
				Me.fgResult(i, colDef.model) = Me.fgResult(i + 1, colDef.model)
				Me.fgResult(i, colDef.couleur) = Me.fgResult(i + 1, colDef.couleur)
				Me.fgResult(i, colDef.taille) = Me.fgResult(i + 1, colDef.taille)
				Me.fgResult(i, colDef.longueur) = Me.fgResult(i + 1, colDef.longueur)
				' Nodes get a plain checkbox, and data rows get a tri-state one. ValidateEdit
				' copies a node's state to its rows.
				Me.fgResult.SetCellCheck(i, colDef.sel, CheckEnum.Unchecked)
			Else
				Me.fgResult.SetCellCheck(i, colDef.sel, CheckEnum.TSUnchecked)
			End If
		Next
		Me.fgResult.AutoSizeCols()
		Me.fgResult.AutoSizeRows()
        ' Shows the article level, so each article's store rows start collapsed under its node.
        Me.fgResult.Tree.Show(1)
        Me.fgResult.EndUpdate()
    End Sub

	Protected Overrides Sub PostFillGrid()
		Me.GroupArticles()
		' Sorting is allowed only when exactly one store is selected, that is when GroupArticles
		' has built no tree.
		If gMagSelector.SelectedElemCount = 1 Then
            Me.fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
        Else
            Me.fgResult.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        End If
	End Sub

	Protected Overrides Function ValidateEdit(ByVal r As Integer, ByVal c As Integer, ByVal cbState As C1.Win.C1FlexGrid.CheckEnum) As Boolean
		' Ticking a node copies the state to every following data row, up to the next node or the
		' last data row. The edit is always accepted.
		If Me.fgResult.Rows(r).IsNode Then
			r += 1
			Do While r <= Me.lastDataRow AndAlso Not Me.fgResult.Rows(r).IsNode
				Me.fgResult.SetCellCheck(r, colDef.sel, cbState)
				r += 1
			Loop
		End If
		Return True
	End Function

	Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
		' The stored procedure resolves the article into model, colour, size and length ids
		' through output parameters, and frmSeuilConsult opens on them.
		Using proc As New slConnect.cProcExec("GetModFromArtVisible")
			proc.AddParam("idArt", CLng(gridRow(colDef.idArt)))
			proc.AddParam("idMod", 0, ParameterDirection.Output)
			proc.AddParam("idCoul", 0, ParameterDirection.Output)
			proc.AddParam("idTail", 0, ParameterDirection.Output)
			proc.AddParam("idLong", 0, ParameterDirection.Output)
			proc.Exec()
			Using frm As New frmSeuilConsult
				frm.Level = Me.currentlevel
				frm.UseQteCom = Me.chkStockCom.Checked
				frm.ModeVisu = Syvoza.slBase.ModeVisualisation.Consult
				frm.SetModelData(proc.IntParamValue("idMod"), CLng(gridRow(colDef.idArt)), proc.IntParamValue("idCoul"), proc.IntParamValue("idTail"), proc.IntParamValue("idLong"))
				frm.ShowDialog(True)
			End Using
		End Using
	End Sub

#Region "Actions sur la grille"

	Private Sub CreateRetro(ByVal typeDeBon As Syvoza.slBase.TypeBon)
		Dim idMagSel As Integer
		Dim tmpFile As String
		Dim hasQte As Boolean
		' The selected stores are the destinations, so the sender must be a store outside the
		' selection.
		If gMagSelector.AllElemSelected Then
			SyvozaMessage.Show("Tous les magasins sont sélectionnés. Le magasin expéditeur de la rétrocession ne doit pas être dans la liste", "Rétrocession de stocks")
			Exit Sub
		End If
		idMagSel = gMagSelector.SelectedElemId
		hasQte = False
        ' The selection is saved because SelectOneElem changes it, and every exit path below
        ' restores it.
        gMagSelector.SaveMagSelection()
        Dim idMag As Integer
        If gMagSelector.SelectedElemCount <> 1 Then
            Dim msg As String = Nothing
            Dim lstMag As New List(Of Integer)
            Dim mg As C1.Data.C1DataView = gMagSelector.SelectedElemList
            Dim k As Integer
            For k = 0 To mg.Count - 1
                lstMag.Add(CInt(mg(k)("id")))
            Next
            ' Asks again until the sender is not one of the selected destinations. Cancelling
            ' abandons the whole action.
            Do
                If Not gMagSelector.SelectOneElem(msg, idMag, "Magasin expéditeur") Then
                    gMagSelector.RestoreMagSelection()
                    Exit Sub
                Else
                    If lstMag.Contains(idMag) Then
                        SyvozaMessage.Show("L'expéditeur ne peut être un des magasins destinataires sélectionnés dans la liste", "Rétrocession de stocks")
                    Else
                        Exit Do
                    End If
                End If
            Loop

            Using frm As New frmReassortRetro
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Total rows are removed so that only data rows are sorted and split by store.
                    ' ComputeTotal and GroupArticles rebuild them afterwards.
                    Me.ClearTotalRows()
                    Me.fgResult.Sort(SortFlags.Ascending, colDef.mag)
                    Dim i, start, lastDest As Integer
                    start = Me.firstDataRow
                    lastDest = Me.fgResult.Item(Me.firstDataRow, colDef.idMag)
                    For i = Me.firstDataRow To Me.lastDataRow
                        ' A run ends at the last row or where the next row's idMag differs. For
                        ' example, ids 3, 3, 5 give rows one and two to store 3 and row three to
                        ' store 5.
                        If i = Me.lastDataRow OrElse lastDest <> Me.fgResult.Item(i + 1, colDef.idMag) Then
                            tmpFile = My.Computer.FileSystem.GetTempFileName
                            ' The Integer count converts to Boolean, so a store with no exported
                            ' line (count 0) gets no entry form.
                            If MyExportToPHL(start, i, tmpFile) Then
                                Using frmSaisie As New frmSaisieCB
                                    frmSaisie.IdDest = lastDest
                                    frmSaisie.IdMag = idMag
                                    frmSaisie.CodeFileName = tmpFile
                                    frmSaisie.InitialTypeRetro = frm.ModeRetro
                                    If frm.ModeRetro = Syvoza.slBase.TypeRetro.Marge Then
                                        frmSaisie.MargeRetro = frm.Marge
                                    End If
                                    If frmSaisie.ShowDialog(typeDeBon) = Windows.Forms.DialogResult.OK Then
                                        hasQte = True
                                    End If
                                End Using
                            End If
                            ' The temporary file is deleted whether or not the export or the form
                            ' succeeded.
                            My.Computer.FileSystem.DeleteFile(tmpFile)
                            If i <> Me.lastDataRow Then
                                lastDest = Me.fgResult.Item(i + 1, colDef.idMag)
                                start = i + 1
                            End If
                        End If
                    Next
                    ComputeTotal()
                    gMagSelector.RestoreMagSelection()
                    Me.GroupArticles()
                Else
                    gMagSelector.RestoreMagSelection()
                End If
            End Using
        Else
            ' génère le bon de retro
            tmpFile = My.Computer.FileSystem.GetTempFileName
            ' With one selected store, that store is the destination and no sender is set on the
            ' entry form.
            If MyExportToPHL(Me.firstDataRow, Me.lastDataRow, tmpFile) Then
                Using frm As New frmReassortRetro
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Using frmSaisie As New frmSaisieCB
                            frmSaisie.IdDest = idMagSel
                            frmSaisie.CodeFileName = tmpFile
                            frmSaisie.InitialTypeRetro = frm.ModeRetro
                            If frm.ModeRetro = Syvoza.slBase.TypeRetro.Marge Then
                                frmSaisie.MargeRetro = frm.Marge
                            End If
                            If frmSaisie.ShowDialog(typeDeBon) = Windows.Forms.DialogResult.OK Then
                                hasQte = True
                            End If
                        End Using
                    End If
                End Using
            End If
            My.Computer.FileSystem.DeleteFile(tmpFile)
            gMagSelector.RestoreMagSelection()
        End If
        ' Once any document is confirmed, both buttons stay disabled, so the same result cannot
        ' produce a second document.
        If hasQte Then
            Me.btRetrocession.Enabled = False
            Me.btCommandeFournisseur.Enabled = False
        End If
	End Sub

	' Export au format matricule;quantité au lieu des ligne d'inventaire. 
	Private Function MyExportToPHL(ByVal firstRow As Integer, ByVal lastRow As Integer, ByVal tmpFile As String) As Integer
		' Writes one formatted line per row that is in use and has a negative gap, and returns the
		' number of lines written. A write error returns 0.
		Dim str As String
		Dim i, count As Integer
		Dim hasChecked As Integer

		count = 0
		' hasChecked is either −1, meaning every row is used, or 0, the selection column index.
		' For example, 3 ticked rows out of 10 limit the export to those 3, while 0 or 10 ticked
		' rows export them all.
		If Me.HasRowChecked AndAlso Me.CountCheckedRows <> Me.dataRows Then
			hasChecked = 0
		Else
			hasChecked = -1
        End If
        Using o As New slCommun.cFormatInventaire
            ' A station-specific format, when non-empty, overrides the global one.
            If slBase.defs.MyPoste.FormatInventaire = "" Then
                o.Initialize(slCommun.defs.gGlobalOptions.FormatInventaire)
            Else
                o.Initialize(slBase.defs.MyPoste.FormatInventaire)
            End If
            Try
                Using sr As New StreamWriter(tmpFile, False)
                    For i = firstRow To lastRow
                        If (hasChecked = -1 OrElse Me.fgResult.Item(i, hasChecked)) AndAlso CInt(Me.fgResult.Item(i, colDef.ecart)) < 0 Then
                            ' The exported quantity is the negated gap, so a gap of -3 becomes 3.
                            ' Rows with a gap of 0 or more are not written.
                            str = o.FormatLine(CLng(Me.fgResult.Item(i, colDef.idArt)), -CInt(Me.fgResult.Item(i, colDef.ecart)))
                            sr.WriteLine(str)
                            count += 1
                        End If
                    Next
                End Using
            Catch ex As Exception
                SyvozaMessage.Show("Erreur d'écriture du fichier. Vérifiez que le fichier n'est pas ouvert dans une autre application.", ex.Message, "Exportation", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Returning 0 makes callers treat the export as empty, so no entry form opens.
                Return 0
            End Try
        End Using
        Return count

    End Function

    Private Sub CreateBC()
		Dim fName As String
		' A supplier order needs exactly one store as its receiving store.
		If gMagSelector.SelectedElemCount <> 1 Then
			SyvozaMessage.Show("La création de bons de commande fournisseurs ne peut se faire que lorsqu'un seul magasin est sélectionné", "Vérification des seuils")
			Exit Sub
		End If
		' génère le bon de commande
		fName = My.Computer.FileSystem.GetTempFileName
		' Nothing to order, or a failed write, removes the file and stops.
		If Me.MyExportToPHL(Me.firstDataRow, Me.lastDataRow, fName) = 0 Then
			My.Computer.FileSystem.DeleteFile(fName)
			Exit Sub
		End If
		Using frmSaisie As New frmSaisieCB
			frmSaisie.IdDest = Me.UcProdFilter1.idFourn
			frmSaisie.IdMag = gMagSelector.SelectedElemId
			frmSaisie.CodeFileName = fName
			If frmSaisie.ShowDialog(Syvoza.slBase.TypeBon.Appro) = Windows.Forms.DialogResult.OK Then
                Me.btRetrocession.Enabled = False
                Me.btCommandeFournisseur.Enabled = False
			End If
		End Using
		My.Computer.FileSystem.DeleteFile(fName)
	End Sub

#End Region

#Region "Impression"

	Protected Overrides Function GetTextReportHeader() As String
		Return "Impression des seuils - niveau " & Me.currentlevel
	End Function

	Protected Overrides Sub PrepareHeaders()
		MyBase.SetDefaultHeaderTable()
		If Me.UcProdFilter1.HasFilter Then
			' The printed header includes the product filter only when one is set.
			Me.filterTable = Me.UcProdFilter1.GetFilterHeader(cp)
		End If
	End Sub

#End Region

	Private Sub UcProdFilter1_FilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        ' Changing the criteria disables the actions until a new search, so they never act on rows
        ' from the old criteria.
        Me.EnableActionButtons(False)
    End Sub


	Private Sub chkStockCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStockCom.CheckedChanged
		If Me.chkStockCom.Checked Then
			' The date selector is used only by the pending-order query.
			Me.ucDateSel.Enabled = True
		Else
			Me.ucDateSel.Enabled = False
        End If
        Me.EnableActionButtons(False)
    End Sub

    Private Sub chkSeuilNul_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSeuilNul.CheckedChanged
        Me.EnableActionButtons(False)
    End Sub

    Private Sub btCommandeFournisseur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCommandeFournisseur.Click
		Me.CreateBC()
	End Sub


	Private Sub btRetrocession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRetrocession.Click
        Me.CreateRetro(slBase.TypeBon.RETRO)
    End Sub

    Private Sub btCommandeInterne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCommandeInterne.Click
        ' commande interne, même cheminement que pour rétro ou commande fournisseur mais avec un type physique INTERNE
        Me.CreateRetro(slBase.TypeBon.INTERNE)
    End Sub

    Private Sub DSRechSeuil_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSRechSeuil2.BeforeFill
        Dim s As String = Me.UcProdFilter1.Filter
        If s.Length <> 0 Then
            ' The product filter applies to whichever view is being filled.
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSRechSeuil2, Me.currentDV.TableViewName, s))
        End If
        ' The threshold test uses stock alone, so a row whose pending orders cover the shortfall
        ' is still listed. That row has a gap of 0 or more and is never exported.
        If Me.currentDV Is Me.dvRechSeuil2 Then
            If Me.chkSeuilNul.Checked Then
                e.Filter.Add(New C1.Data.FilterCondition(Me.DSRechSeuil2, Me.dvRechSeuil2.TableViewName, String.Format("(qtt - {0} < 0)", Me.levelCol)))
            Else
                ' A zero threshold is excluded unless chkSeuilNul is ticked. For example, at level
                ' 2 with stock 3 and alarm2 5, the test gives 3 − 5 = −2, so the row is kept.
                e.Filter.Add(New C1.Data.FilterCondition(Me.DSRechSeuil2, Me.dvRechSeuil2.TableViewName, String.Format("(qtt - {0} < 0) AND ({0} <> 0)", Me.levelCol)))
            End If

        End If

    End Sub

End Class
