' Runs the article stock search and fills the result grid. FillGrid picks one of nine data views
' from the grouping mode (colour, model or none) and the quantity filter, fills only that view's
' table, then copies each row into the grid with unit prices, margins and the ids for that
' grouping. FillGrid saves the grouping combo index in idGroup and resets the combo to 0.
' PostProcessSearch puts the index back and relabels the action buttons for the filter. Column
' visibility follows the grouping mode and the price-view rights that SetVisualisationVisibility
' sets. ComputeTotal then adds a discount and a purchase total to the totals row.
Imports C1.Data
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase
Imports Syvoza.slCommun.CV
Imports Syvoza.slCommun.Utils
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools

Partial Public Class frmArticleRecherche
    Inherits slBaseGrid.frmBaseRech

#Region "Declaration"

#End Region

#Region "Partie Visualisation et selection des Catégories et Fournisseurs"

    ''' <summary>
    ''' Per-article columns show only in detail mode (CumulEnum.none) and are hidden when rows are
    ''' grouped. The colour column does the opposite: it is shown only in the grouped modes.
    ''' </summary>
    Private Sub ChangeVisuOnFill()
        ' selon la vue choisie on traite la visibilité des colonnes
        If CurrentCumul = CumulEnum.none Then
            Me.fgResult.Cols(colDef.longueur).Visible = gGlobalOptions.UseLongueur
            Me.fgResult.Cols(colDef.taille).Visible = True
            Me.fgResult.Cols(colDef.idArt).Visible = True
            Me.fgResult.Cols(colDef.ean).Visible = slBase.defs.MyPoste.ShowEAN
            Me.fgResult.Cols(colDef.designationArt).Visible = _cmdShowDesArtCol.Pressed
            Me.fgResult.Cols(colDef.pa).Visible = CanViewPA() AndAlso (CurrentVisu = VisuPrixEnum.PAMoyen OrElse CurrentVisu = VisuPrixEnum.PA OrElse CurrentVisu = VisuPrixEnum.PR OrElse CurrentVisu = VisuPrixEnum.PAPV)
            ' The location column needs exactly one selected shop, grouping index 0 and the IsToto
            ' flag. idGroup was set by FillGrid before this call. Non-short-circuit And evaluates
            ' every operand.
            Me.fgResult.Cols(colDef.emplacement).Visible = ((gMagSelector.SelectedElemCount = 1) And idGroup = 0) And gDBConfigMgr.IsToto
        Else
            Me.fgResult.Cols(colDef.longueur).Visible = False
            Me.fgResult.Cols(colDef.taille).Visible = False
            Me.fgResult.Cols(colDef.idArt).Visible = False
            Me.fgResult.Cols(colDef.ean).Visible = False
            Me.fgResult.Cols(colDef.designationArt).Visible = False
            ' In grouped modes the last purchase price column shows only for the PR view, and only
            ' if the user may see purchase prices.
            Me.fgResult.Cols(colDef.pa).Visible = CanViewPA() AndAlso CurrentVisu = VisuPrixEnum.PR
            Me.fgResult.Cols(colDef.emplacement).Visible = False
        End If
        If CurrentCumul = CumulEnum.none Then
            Me.fgResult.Cols(colDef.couleur).Visible = False
        Else
            Me.fgResult.Cols(colDef.couleur).Visible = True
        End If

    End Sub
#End Region

#Region "Visualisations"
    Protected Sub SetVisualisationVisibility()
        ' Both rights apply only from the central post or when the single selected shop is this
        ' post's shop. Price changes also need the ModifStock right.
        canViewPAM = CanViewPAMCaisse() AndAlso (slBase.defs.MyPoste.IsCentral OrElse Me.elemSel.MonoSelectionId = slBase.defs.MyPoste.IdMag)
        canChangePV = (slBase.defs.MyPoste.IsCentral OrElse Me.elemSel.MonoSelectionId = slBase.defs.MyPoste.IdMag) AndAlso gAdminOptMgr.HasRight(PosteAccess.ModifStock)
        If canViewPAM Then
            ' possibilite de visualiser et modifier les PAM
            Me.cbVisualisation.SelectedValue = VisuPrixEnum.PAMoyen
            Me.lblVisu.Visible = True
            Me.cbVisualisation.Visible = True
        Else
            ' visualisation des PA et PV
            Me.cbVisualisation.SelectedValue = VisuPrixEnum.PA
            Me.lblVisu.Visible = False
            Me.cbVisualisation.Visible = False
        End If
        btModifPrix.Visible = canChangePV
        ' Unit sale price and sale-price-on-sale cells are editable only when prices may be
        ' changed, the same rule as the price button.
        Me.fgResult.Cols(colDef.pvm).AllowEditing = canChangePV
        Me.fgResult.Cols(colDef.pvsm).AllowEditing = canChangePV
    End Sub
#End Region

#Region "Recherche"
    Protected Overrides Function PreProcessSearch() As Boolean
        If slBase.defs.MyPoste.IsCaisse Then
            ' On a till post the single shop selection is stored before the base search runs.
            Me.elemSel.StoreMonoSelection()
        End If
        ' The category and supplier lists are emptied so no entries from the previous search
        ' remain.
        Me._catlist.Clear()
        Me._fournList.Clear()
        Return MyBase.PreProcessSearch()
    End Function

    Protected Overrides Function FillGrid() As Integer
        Dim rowIndex As Integer = 0
        Dim newRow As C1.Win.C1FlexGrid.Row
        Dim dr As C1.Data.C1DataRow
        Dim qtt As Decimal
        Dim idMod As Integer
        Dim tables() As String
        Dim emp As String = ""
        tr.TraceFunctionEntry()

        ' The chosen grouping index is kept in idGroup while the combo sits at 0 during the
        ' search. PostProcessSearch restores it, and ChangeVisuOnFill reads idGroup.
        Me.idGroup = Me.cbGroupement.SelectedIndex
        Me.cbGroupement.SelectedIndex = 0

        ' Grouping and filter together choose the view. For example, model grouping with the
        ' Deleted filter uses dvRechModEffaces. Any other filter falls back to that grouping's
        ' default view.
        Select Case Me.CurrentCumul
            Case CumulEnum.couleur
                Select Case CurrentQttFilter
                    Case FiltreQttEnum.Deleted
                        currentDV = Me.dvArtCoulEffaces
                    Case FiltreQttEnum.CanDelete
                        currentDV = Me.dvArtCoulEffacables
                    Case Else
                        currentDV = Me.dvArtCoul
                End Select
            Case CumulEnum.model
                Select Case CurrentQttFilter
                    Case FiltreQttEnum.Deleted
                        currentDV = Me.dvRechModEffaces
                    Case FiltreQttEnum.CanDelete
                        currentDV = Me.dvRechModEffacables
                    Case Else
                        currentDV = Me.dvRechStock
                End Select
            Case CumulEnum.none
                Select Case CurrentQttFilter
                    Case FiltreQttEnum.Deleted
                        currentDV = Me.dvArtEffaces
                    Case FiltreQttEnum.CanDelete
                        currentDV = Me.dvArtEffacables
                    Case Else
                        currentDV = Me.dvArt
                End Select
        End Select
        BeginDatabaseSearch()
        tr.TraceTime("Debut recherche")
        ' The dataset is cleared and only the chosen view's table is filled, so the other views'
        ' tables stay empty.
        tables = New String() {currentDV.TableViewName}
        Me.DSStockArt.Clear()
        Me.DSStockArt.Fill(tables)
        tr.TraceTime("Fin recherche.")
        EndDatabaseSearch()
        ' An empty result returns 0 before any column visibility changes or rows are added.
        If currentDV.Count = 0 Then
            tr.TraceFunctionExit("0")
            Return 0
        End If

        ChangeVisuOnFill()

        For rowIndex = 0 To currentDV.Count - 1
            ' Progress is the fraction of rows done, so row 50 of 200 gives 0.25. It stays below 1
            ' inside the loop.
            StepProgressBar(CDbl(rowIndex / currentDV.Count))
            dr = currentDV.Item(rowIndex)
            newRow = Me.fgResult.Rows.Add
            qtt = dr.Item("qtt")

            With newRow
                .Item(colDef.sel) = False
                .Item(colDef.fourn) = dr.Item("fourn")
                .Item(colDef.model) = dr.Item("nomMod")
                .Item(colDef.observation) = dr.Item("obsMod")
                .Item(colDef.reference) = dr.Item("refMod")
                .Item(colDef.cat) = dr.Item("cat")
                .Item(colDef.scat) = dr.Item("SCat")
                .Item(colDef.qtt) = qtt
                .Item(colDef.pat) = dr.Item("PA")
                .Item(colDef.pvt) = dr.Item("PV")
                .Item(colDef.pvst) = dr.Item("PVS")
                .Item(colDef.pa) = dr.Item("dernierPA")
                .Item(colDef.idCat) = dr.Item("idCat")
                .Item(colDef.idFourn) = dr.Item("idFourn")
                'Maj 14/04/2011 : Ajout du poids et de l'emplacement s'il est présent
                If currentDV Is dvArt Then
                    Try
                        .Item(colDef.poids) = dr.Item("poids")
                        'Maj 04/02/2023 : on nettoie si =||
                        emp = dr.Item("emplacement").ToString
                        .Item(colDef.emplacement) = If(emp = "||", "", emp)
                    Catch
                        'Par sécurité Try si poids ou emplacement ne sont pas dans la requête ;-)
                    End Try
                End If
                ' Unit prices are totals divided by quantity: PA 300 with qtt 4 gives a pam of 75.
                ' When qtt is 0, the query's own PAM, PVM and PVSM values are used instead, which
                ' avoids dividing by zero.
                If qtt <> 0 Then
                    .Item(colDef.pam) = CMoney(CDbl(dr.Item("PA")) / CDbl(qtt))
                    .Item(colDef.pvm) = CMoney(CDbl(dr.Item("PV")) / CDbl(qtt))
                    .Item(colDef.pvsm) = CMoney(CDbl(dr.Item("PVS")) / CDbl(qtt))
                Else
                    .Item(colDef.pam) = CMoney(dr.Item("PAM"))
                    .Item(colDef.pvm) = CMoney(dr.Item("PVM"))
                    .Item(colDef.pvsm) = CMoney(dr.Item("PVSM"))
                End If
                ' Margin and discount are computed after the unit prices because they are read
                ' from this row.
                Me.ComputeMargeRemise(newRow)
                idMod = CInt(dr("idMod"))
                ' Only the ids that the grouping keeps are stored. Colour rows get idMod and
                ' idCoul, model rows get idMod only, and detail rows get every id.
                Select Case Me.CurrentCumul
                    Case CumulEnum.couleur
                        .Item(colDef.couleur) = dr.Item("couleur")
                        .Item(colDef.idMod) = idMod
                        .Item(colDef.idCoul) = dr.Item("idCoul")
                    Case CumulEnum.model
                        .Item(colDef.idMod) = idMod
                    Case CumulEnum.none
                        .Item(colDef.couleur) = dr.Item("couleur")
                        .Item(colDef.idArt) = dr.Item("id")
                        .Item(colDef.ean) = dr.Item("codeB_EAN")
                        .Item(colDef.designationArt) = dr.Item("designation")
                        .Item(colDef.taille) = dr.Item("taille")
                        .Item(colDef.longueur) = dr.Item("longueur")
                        .Item(colDef.idMod) = idMod
                        .Item(colDef.idCoul) = dr.Item("idCoul")
                        .Item(colDef.idTail) = dr.Item("idTail")
                        .Item(colDef.idLong) = dr.Item("idLong")
                End Select
                'si pour la vente en solde, on affiche déjà les modeles
                If Me.fgResult.Cols(colDef.criteres).Visible Then
                    ' Criteria are fetched once per model id and kept in hashModCrit. Later rows
                    ' of the same model reuse that value, and nothing here clears the cache
                    ' between searches.
                    If Not Me.hashModCrit.ContainsKey(idMod) Then
                        Me.hashModCrit(idMod) = GetModCrit(idMod)
                    End If
                    .Item(colDef.criteres) = Me.hashModCrit(idMod)
                End If
            End With
        Next
        ' Cleared so PostFillGrid recomputes cost prices for the new rows.
        Me.PRFilled = False
        tr.TraceFunctionExit(currentDV.Count)
        Return currentDV.Count
    End Function

    Protected Overrides Sub PostFillGrid()
        'calcul des PR
        If Me.CurrentVisu = VisuPrixEnum.PR AndAlso Me.dataRows Then
            FillPRCols()
        End If
    End Sub

    ''' <summary>
    ''' Restores the grouping index, then repurposes btModifPrix. It shows the selected references
    ''' for the Deleted filter, hides them for CanDelete, and otherwise edits prices. Label printing
    ''' and resale are hidden in both delete filters.
    ''' </summary>
    Protected Overrides Function PostProcessSearch() As Boolean
        Me.cbGroupement.SelectedIndex = idGroup
        Select Case Me.CurrentQttFilter
            Case FiltreQttEnum.Deleted
                Me.btPrintEtiq.Visible = False
                Me.btModifPrix.Text = My.Resources.ButtonMontrer
                Me.tTip.SetToolTip(Me.btModifPrix, My.Resources.TxtRefaitApparaitreLesReferencesSelectionnees)
                Me.btRevente.Visible = False
            Case FiltreQttEnum.CanDelete
                Me.btPrintEtiq.Visible = False
                Me.btModifPrix.Text = My.Resources.ButtonMasquer
                Me.tTip.SetToolTip(Me.btModifPrix, My.Resources.TxtMasqueLesReferencesSelectionnees)
                Me.btRevente.Visible = False

            Case Else
                Me.btPrintEtiq.Visible = True
                Me.btModifPrix.Text = My.Resources.ButtonModifPrix
                Me.tTip.SetToolTip(Me.btModifPrix, My.Resources.TxtModificationDesPrixDeVenteEtDesPrixDeVenteSolde)
                Me.btRevente.Visible = CanChangeRevente()
        End Select
        Return True
    End Function

    Protected Overrides Sub ComputeTotal(clearGrid As Boolean)
        MyBase.ComputeTotal(clearGrid)

        Dim rowTotal As Row
        rowTotal = Me.fgResult.Rows(totalRow)

        ' The total discount is 1 − PVS/PV: a PV of 1000 and a PVS of 800 give 0.2. If either
        ' total is 0, the discount is set to 0.
        If CDbl(rowTotal(colDef.pvt)) = 0 Or CDbl(rowTotal(colDef.pvst)) = 0 Then
            rowTotal(colDef.remise) = 0
        Else
            rowTotal(colDef.remise) = 1 - CDbl(rowTotal(colDef.pvst)) / CDbl(rowTotal(colDef.pvt))
        End If

        ' The purchase total is the sum of qtt × last PA over the data rows, computed only when
        ' the column is visible. For example, rows (3, 10.5) and (2, 4) give 39.5. CInt rounds
        ' each quantity to a whole number.
        If Me.fgResult.Cols(colDef.pa).Visible Then
            Dim totMt As Double = 0
            For idx As Integer = Me.firstDataRow To Me.lastDataRow
                totMt += CInt(Me.fgResult(idx, colDef.qtt)) * CDbl(Me.fgResult(idx, colDef.pa))
            Next
            rowTotal(colDef.pa) = totMt
        End If


    End Sub

#End Region

#Region "Visibilité des catégories et des fournisseurs"

#End Region

End Class
