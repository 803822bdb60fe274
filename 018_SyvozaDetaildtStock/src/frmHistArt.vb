' Shows the stock-movement history of one article, across the selected shops and an optional date
' range, in a grid with a total row. The base search form calls PreProcessSearch to validate the
' code into currentIdArt, FillGrid to load five history views into the grid, and PostProcessSearch
' to decide whether purging is offered. DSHistArt_BeforeFill narrows each view to that article
' and, unless all periods are chosen, to the date range. Grid rows keep a hidden operation type
' and id, which ZoomGrid uses to open the source voucher. PrintGraph turns the rows into a
' running-stock curve, and PurgeArt deletes an article that has no history.
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports Syvoza.slStVt
Imports Syvoza.slStock
Imports Syvoza.slBons
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools
Imports Syvoza.slBaseGrid
Imports C1.Data
Imports C1.Win.C1FlexGrid


Public Class frmHistArt
    Inherits frmBaseRech

    ''' <summary>
    ''' Column descriptors in grid order; their positions must match the colDef values, so Date is
    ''' column 0 and idOp column 5. Adding or reordering an entry means changing colDef too.
    ''' </summary>
    Private myColList As List(Of cGridColDesc) = _
        New List(Of cGridColDesc)(New cGridColDesc() _
    {
        New cGridColDesc("Date", cGridColDesc.gridColType.gcDate), _
        New cGridColDesc("Magasin", cGridColDesc.gridColType.gcText), _
        New cGridColDesc("Opération", cGridColDesc.gridColType.gcText), _
        New cGridColDesc("Qte.", cGridColDesc.gridColType.gcDecimal, 2), _
        New cGridColDesc("typeOperation", cGridColDesc.gridColType.gcNumber, 1), _
        New cGridColDesc("idOp", cGridColDesc.gridColType.gcNumber, 1)
    })

    ''' <summary>
    ''' Grid column indices used by every row read and write. lastCol equals the number of columns,
    ''' 6.
    ''' </summary>
    Private Enum colDef As Integer
        dateOp = 0
        nomMag
        typeOp
        qtt
        idSrcOp
        idOp
        lastCol
    End Enum

    ''' <summary>
    ''' Article id resolved by PreProcessSearch. FillGrid, the data-set filter, headers, graph title
    ''' and purge all read it, so it must be set before any of them run.
    ''' </summary>
    Private currentIdArt As Long

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ' Read-only grid with a total row. The sort range set on the next lines covers only the
        ' date and shop columns.
        MyBase.fgAllowEdit = False
        MyBase.hasTotalRow = True
        firstSortCol = colDef.dateOp
        lastSortCol = colDef.nomMag
        MyBase.ColList = myColList
        ' Purge stays disabled until a search proves the article has no history at all (see
        ' PostProcessSearch).
        btPurge.Enabled = False
        MyBase.SetIcon(My.Resources.StockHistArt_16)
    End Sub

    ''' <summary>
    ''' Opens the form already set to an article code and a single shop, with AutoSearch turned on.
    ''' LoadDialogOptions restores the saved period before the dialog is shown.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idArt As Long, ByVal idMag As Integer) As DialogResult
        MyBase.AutoSearch = True
        Me.tbCodeBarre.Text = CStr(idArt)
        gMagSelector.MonoSelection = idMag
        LoadDialogOptions()
        Return MyBase.ShowDialog
    End Function

    ''' <summary>
    ''' Also toggles the graph and purge buttons. PostProcessSearch later narrows purge again after
    ''' a search.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        btGraph.Enabled = enable
        btPurge.Enabled = enable
        MyBase.EnableActionButtons(enable)
    End Sub

    ''' <summary>
    ''' Validates the typed code before any database search. Returning False stops the search and
    ''' shows the reason in lblNoResult.
    ''' </summary>
    Protected Overrides Function PreProcessSearch() As Boolean
        Dim str As String = Me.tbCodeBarre.Text.Trim

        ' Empty, non-integer or zero input is rejected without touching the database, so "abc" or
        ' "0" shows "Code invalide".
        If (str.Length = 0) OrElse Not cTools.IsInteger(str) OrElse CLng(str) = 0 Then
            Me.lblNoResult.Text = "Code invalide"
            Me.lblNoResult.Visible = True
            Me.EnableActionButtons(False)
            Return False
        End If

        ' CheckCode resolves the code to an article id. A result of -1 means no such article.
        currentIdArt = slStock.Utils.CheckCode(str, False)
        If currentIdArt = -1 Then
            Me.lblNoResult.Text = "Code inexistant"
            Me.lblNoResult.Visible = True
            Me.EnableActionButtons(False)
            Return False
        End If

        Me.lblNoResult.Visible = False

        ' With a single shop selected, every row would carry the same shop name, so the column is
        ' hidden.
        If gMagSelector.SelectedElemCount = 1 Then
            Me.fgResult.Cols(colDef.nomMag).Visible = False
        Else
            Me.fgResult.Cols(colDef.nomMag).Visible = True
        End If

        ' Stores the current date selection, which the fill filter and the report header use
        ' afterwards.
        Me.ucDateSel.Store()

        Return True
    End Function

    ''' <summary>
    ''' Shows the article's total stock, then fills the grid from five history views. Returns the
    ''' number of rows added, which is the sum of the rows in those views.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim dataCount As Integer = 0

        Using proc As New slConnect.cProcExec("GetStockArt")
            proc.AddParam("idArt", currentIdArt, ParameterDirection.Input)
            ' idMag 0 is passed, and the output qtt fills the stock label shown in reports and
            ' checked by PurgeArt.
            proc.AddParam("idMag", 0)
            proc.AddParam("qtt", 0D, ParameterDirection.Output)
            proc.Exec()

            If gGlobalOptions.DecimalQtt Then
                Me.lblStock.Text = CStr(proc.DblParamValue("qtt"))
            Else
                ' When decimal quantities are off, CInt rounds the stored value, so 12.6 displays
                ' as "13".
                Me.lblStock.Text = CStr(CInt(proc.DblParamValue("qtt")))
            End If
        End Using

        ' Filling the data set raises BeforeFill, which applies the article and date filters to
        ' every view.
        MyBase.BeginDatabaseSearch()
        Me.DSHistArt.Clear()
        Me.DSHistArt.Fill()
        MyBase.EndDatabaseSearch()

        dataCount += FillDvData(Me.dvHistAchatArt)
        dataCount += FillDvData(Me.dvHistInventArt)
        dataCount += FillDvData(Me.dvHistTicketArt)
        dataCount += FillDvData(Me.dvHistVenteArt)
        dataCount += FillDvData(Me.dvHistVentesDiffArt)

        Return dataCount
    End Function

    ''' <summary>
    ''' Appends one grid row per record of a history view and returns the record count. The view's
    ''' TableViewName decides how the row's label, sign and source reference are built.
    ''' </summary>
    Private Function FillDvData(ByVal dv As C1.Data.C1DataView) As Integer
        For i = 0 To dv.Count - 1
            ' Progress runs from 0 up to just under 1 for each view. The loop body does not run
            ' for an empty view, so Count is never used as a divisor then.
            Me.StepProgressBar(CDbl(i) / dv.Count)
            Dim dr As C1.Data.C1DataRow = dv(i)
            Dim fgRow As Row = Me.fgResult.Rows.Add
            fgRow(colDef.dateOp) = dr("date")
            fgRow(colDef.nomMag) = dr("raison_sociale")
            ' Defaults mean "no voucher to open". Only voucher-backed branches overwrite them, so
            ' ZoomGrid ignores the other rows.
            fgRow(colDef.idSrcOp) = TypeOperation.Undef
            fgRow(colDef.idOp) = 0
            Dim qtt As Decimal = CDec(dr("quantite"))

            Select Case dv.TableViewName
                Case Me.dvHistAchatArt.TableViewName
                    ' Opération provenant de l'historique des bons de livraison. 
                    If qtt > 0 Then
                        If dr("type") IsNot DBNull.Value Then
                            fgRow(colDef.typeOp) = "Entrée stock: " & CV.TypeBonText(CType(CInt(dr("type")), TypeBonLivraison))
                        Else
                            fgRow(colDef.typeOp) = "Entrée stock (bon associé effacé)"
                        End If
                    Else
                        If dr("type") IsNot DBNull.Value Then
                            fgRow(colDef.typeOp) = "Sortie stock: " & CV.TypeBonText(CType(CInt(dr("type")), TypeBonLivraison))
                        Else
                            fgRow(colDef.typeOp) = "Sortie stock (bon associé effacé)"
                        End If
                    End If
                    fgRow(colDef.qtt) = qtt

                    ' Only rows linked to a voucher get a zoom reference and a counterpart name
                    ' appended.
                    If dr("idLivr") IsNot DBNull.Value Then
                        fgRow(colDef.idSrcOp) = TypeOperation.toEntreeSortieBLInterne
                        fgRow(colDef.idOp) = CInt(dr("idLivr"))

                        Dim dst As String
                        ' The counterpart is the supplier for receptions and returns and the shop
                        ' for internal, customer-order and credit vouchers. For stock moves it
                        ' depends on the sign: 5 gives the shop and -5 the supplier.
                        Select Case CType(CInt(dr("type")), TypeBonLivraison)
                            Case TypeBonLivraison.tblReception, TypeBonLivraison.tblRetour
                                dst = CStr(dr("fourn"))
                            Case TypeBonLivraison.tblBLInterne, TypeBonLivraison.tblCommandeClient, TypeBonLivraison.tblAvoir
                                dst = CStr(dr("mag"))
                            Case TypeBonLivraison.tblMvtStock
                                If qtt > 0 Then
                                    dst = CStr(dr("mag"))
                                Else
                                    dst = CStr(dr("fourn"))
                                End If
                            Case Else
                                dst = ""
                        End Select

                        fgRow(colDef.typeOp) = CStr(fgRow(colDef.typeOp)) & _
                            " (" & dst & ")"
                    End If

                ' Quantities in this view are shown negated, so a stored 3 appears as -3. Rows
                ' with an hour are sales; the others are labelled as stock entries or exits from
                ' their voucher.
                Case Me.dvHistVenteArt.TableViewName
                    fgRow(colDef.qtt) = -qtt

                    If dr("heure") IsNot DBNull.Value Then
                        fgRow(colDef.typeOp) = "Vente"
                    Else
                        ' The entry/exit choice tests the raw sign, before the negation above.
                        If qtt > 0 Then
                            If dr("type") IsNot DBNull.Value Then
                                fgRow(colDef.typeOp) = "Entrée stock: " & CV.TypeBonText(CType(CInt(dr("type")), TypeBonLivraison)) & " (" & CStr(dr("fourn")) & ")"
                            Else
                                fgRow(colDef.typeOp) = "Entrée stock (bon associé effacé)"
                            End If
                        Else
                            If dr("type") IsNot DBNull.Value Then
                                fgRow(colDef.typeOp) = "Sortie stock: " & CV.TypeBonText(CType(CInt(dr("type")), TypeBonLivraison)) & " (" & CStr(dr("fourn")) & ")"
                            Else
                                fgRow(colDef.typeOp) = "Sortie stock (bon associé effacé)"
                            End If
                        End If

                        If dr("idLivr") IsNot DBNull.Value Then
                            fgRow(colDef.idSrcOp) = TypeOperation.toEntreeSortieBLInterne
                            fgRow(colDef.idOp) = CInt(dr("idLivr"))
                        End If
                    End If

                Case Me.dvHistInventArt.TableViewName
                    fgRow(colDef.typeOp) = "Inventaire"
                    ' Inventory rows keep their log id in idOp but leave the type undefined, so
                    ' ZoomGrid never opens them.
                    fgRow(colDef.idOp) = dr("idLog")
                    fgRow(colDef.qtt) = -qtt

                Case Me.dvHistTicketArt.TableViewName
                    fgRow(colDef.typeOp) = "Vente Caisse non validée"
                    ' The negated quantity is multiplied by cTools.SignPos of the sale price, so
                    ' the displayed sign also depends on that price.
                    fgRow(colDef.qtt) = -qtt * cTools.SignPos(CDbl(dr("prixVente")))

                Case Me.dvHistVentesDiffArt.TableViewName
                    fgRow(colDef.typeOp) = "Vente différée"
                    fgRow(colDef.qtt) = -qtt

            End Select
        Next
        Return dv.Count
    End Function

    ''' <summary>
    ''' Purge is offered only when all periods and all shops were searched and nothing was found.
    ''' Any row in the history, or any narrower search, keeps it disabled.
    ''' </summary>
    Protected Overrides Function PostProcessSearch() As Boolean
        btPurge.Enabled = chkToutesPeriodes.Checked AndAlso gMagSelector.AllElemSelected AndAlso (dataRows = 0)

        Return MyBase.PostProcessSearch()
    End Function

    ''' <summary>
    ''' Opens the voucher behind a double-clicked row. Only rows tagged toEntreeSortieBLInterne
    ''' carry a voucher id.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As Row)
        Dim typeOp As TypeOperation = CType(gridRow(colDef.idSrcOp), TypeOperation)

        If typeOp = TypeOperation.toEntreeSortieBLInterne Then
            Dim idBon As Integer = CInt(gridRow(colDef.idOp))
            ' The voucher type is read back from the database instead of the row, so a voucher
            ' deleted since the search is reported through the tblNone branch.
            Dim typeBon As TypeBonLivraison = CType(SqlUtils.ExecReturnProc("GetBLInfo", _
                    "idBon", idBon, "typeBon", -1), TypeBonLivraison)
            Select Case typeBon
                Case TypeBonLivraison.tblNone
                    SyvozaMessage.Show(My.Resources.TxtLeBonDeLivraisonOuDeRetourAssocieACetteOperationNAPas, _
                        "Historique")
                Case TypeBonLivraison.tblReception, TypeBonLivraison.tblRetour
                    Using dlg As New frmDetailBL
                        dlg.ShowDialog(idBon, slBaseGrid.defs.AutoPrintMode.apmNone)
                    End Using
                Case TypeBonLivraison.tblMvtStock, TypeBonLivraison.tblBLInterne, _
                        TypeBonLivraison.tblCommandeClient, TypeBonLivraison.tblAvoir
                    Using dlg As New frmDetailBLInterne
                        dlg.ShowDialog(idBon, slBaseGrid.defs.AutoPrintMode.apmNone)
                    End Using
                ' Quotes and estimates are not opened here. The ShowBonClient event lets the host
                ' open them, and any exception a handler throws is shown as a message.
                Case TypeBonLivraison.tblCotation, TypeBonLivraison.tblDevis
                    Try
                        RaiseEvent ShowBonClient(Me, New ShowBonClientEventArgs(typeOp, idBon))
                    Catch ex As Exception
                        SyvozaMessage.Show(ex.Message, "Historique")
                    End Try
            End Select
        End If
    End Sub


    Public Event ShowBonClient As EventHandler(Of ShowBonClientEventArgs)

    ''' <summary>
    ''' Permanently removes the article after listing what still refers to it. References in credit
    ''' notes and loyalty details are redirected to code 0, then dependent rows and the article are
    ''' deleted and the purge is logged.
    ''' </summary>
    Private Sub PurgeArt()
        Dim nAvAc As Integer
        Dim nCFD As Integer

        Using dlg As New frmExtendedMessage
            Dim canPurge As Boolean = False

            ' Parses the displayed stock label. A positive stock only adds a warning and does not
            ' block the purge.
            If CDec(Me.lblStock.Text) > 0 Then
                dlg.AddLine("Le stock total de l'article n'est pas à 0.", _
                    frmExtendedMessage.MessageLevel.mlWarn)
            End If

            ' These counts are reused after the dialog closes to decide which UPDATE statements to
            ' run.
            nAvAc = SqlUtils.GetIntegerFromBase("SELECT COUNT(*) FROM AvAc WHERE idArt = " _
                & currentIdArt)
            If nAvAc <> 0 Then
                dlg.AddLineFormat(frmExtendedMessage.MessageLevel.mlNotice, _
                    "{0} avoirs ou acomptes utilisent ce code. Il sera remplacé par le code 0 (divers) dans ces pièces", _
                    nAvAc)
            End If

            nCFD = SqlUtils.GetIntegerFromBase("SELECT COUNT(*) FROM CarteFidelDetail WHERE idArt = " _
                & currentIdArt)
            If nCFD <> 0 Then
                dlg.AddLineFormat(frmExtendedMessage.MessageLevel.mlNotice, _
                    "{0} informations de fidélité utilisent ce code. Il sera remplacé par le code 0 (divers) dans les détails des cartes de fidélité", _
                    nCFD)
            End If

            Dim nVtDiff As Integer = SqlUtils.GetIntegerFromBase("SELECT COUNT(*) FROM VenteDiffDetail WHERE idArt = " _
                & currentIdArt)
            If nVtDiff <> 0 Then
                dlg.AddLineFormat(frmExtendedMessage.MessageLevel.mlError, _
                    "{0} ventes différées utilisent ce code. L'opération de purge ne peut pas être effectuée.", _
                    nVtDiff)
                ' When deferred sales use the code, canPurge is set True; the next block then
                ' shows the error dialog and leaves without deleting.
                canPurge = True
            End If

            If canPurge Then
                dlg.ShowDialog("Purge d'article", "L'opération ne peut pas être effectuée:")
                Exit Sub
            Else
                ' The confirmation dialog appears only when a notice or warning was added.
                ' Otherwise the flow goes straight to the final warning.
                If dlg.HasMessage Then
                    dlg.AllowCancel = True
                    If dlg.ShowDialog("Purge d'articles", _
                        "Voici les éléments qui pointent sur l'article. Confirmez l'opération en appuyant sur OK.") _
                        = Windows.Forms.DialogResult.Cancel Then Exit Sub
                End If
            End If
        End Using

        ' Second confirmation. Answering No leaves everything in the database unchanged.
        If SyvozaMessage.Show("ATTENTION !!!!!, vous allez effacer des elements de la base de données.", _
                "Il n'y aura aucun moyen de récupérer ces éléments ultérieurement afin de les consulter.", _
                "Confirmez-vous l'effacement ?", "Attention", SyvozaMessageBoxButtons.YesNo, _
                Windows.Forms.MessageBoxIcon.Warning) _
            = Windows.Forms.DialogResult.No Then Exit Sub

        ' References are redirected to code 0 before the article row is deleted, so these records
        ' keep pointing at an existing code.
        If nAvAc <> 0 Then
            SqlUtils.ExecuteCommand("UPDATE AvAc SET idArt=0 WHERE idArt=" _
                & currentIdArt)
        End If

        If nCFD <> 0 Then
            SqlUtils.ExecuteCommand("UPDATE CarteFidelDetail SET idArt=0,description='DIVERS' WHERE idArt=" _
                & currentIdArt)
        End If

        ' Dependent rows (label queue, resale prices, per-shop stock) are deleted before the
        ' Article row itself.
        SqlUtils.ExecuteCommand("DELETE FROM EtiqPrintQueue WHERE idArt = " & CStr(currentIdArt))

        SqlUtils.ExecuteCommand("DELETE FROM PrixRevente WHERE idArt = " & CStr(currentIdArt))

        SqlUtils.ExecuteCommand("DELETE FROM StockMag WHERE idArt = " & CStr(currentIdArt))

        SqlUtils.ExecuteCommand("DELETE FROM Article WHERE id = " & CStr(currentIdArt))

        ' One log entry is written per shop in the selector's list. Purge is only offered when all
        ' shops are selected.
        Dim colMag As C1.Data.C1DataView = gMagSelector.ElemList
        For i = 0 To colMag.Count - 1
            slCommun.Utils.LogOperation(CInt(colMag(i)("id")), "Purge article " & CStr(currentIdArt), _
                0, 0D, TypeOperation.toSuppressionElement, 0, False, False)
        Next

        SyvozaMessage.Show("Opération terminée", "Purge article")

        ' The article no longer exists, so purging again is disabled.
        btPurge.Enabled = False
    End Sub

    ''' <summary>
    ''' Report header: the date-range header is used only when a period restricts the search,
    ''' followed by the EAN code, the displayed stock and the model's observations.
    ''' </summary>
    Protected Overrides Sub PrepareHeaders()
        If chkToutesPeriodes.Checked Then
            MyBase.SetDefaultHeaderTable(Nothing)
        Else
            MyBase.SetDefaultHeaderTable(Me.ucDateSel)
        End If

        Using ctx As New dcStockDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Reads the article's EAN code and its model's observations in a single query.
            Dim item = (From a In ctx.Articles _
                Where a.id = currentIdArt _
                Select a.codeB_EAN, a.Model.observations).First

            cp.AddText(String.Format("Code EAN: {0}", item.codeB_EAN))
            cp.AddText(String.Format("Quantité en stock: {0}", Me.lblStock.Text))
            cp.AddText(String.Format("Observation: {0}", item.observations))
        End Using
    End Sub

    ''' <summary>
    ''' Also used as the first line of the graph title.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        Return String.Format("Historique article {0}", currentIdArt)
    End Function

    ''' <summary>
    ''' Plots the running stock over time. Rows are sorted by date and accumulated, and each date
    ''' key keeps the running total reached at its last row.
    ''' </summary>
    Protected Overrides Sub PrintGraph(Optional ByVal fileName As String = Nothing)
        Dim fgRow As Row
        Dim qttTot As Decimal = 0

        ' Regroupe les valeurs par dates afin de regrouper les opérations d'un même jour.
        Dim list As New SortedList
        ' Sorting first makes the running total follow date order. For rows +10, -3, -2 the totals
        ' are 10, 7, 5.
        Me.fgResult.Sort(SortFlags.Ascending, colDef.dateOp)
        For i As Integer = 0 To dataRows - 1
            fgRow = Me.fgResult.Rows(i + firstDataRow)
            qttTot += CDec(fgRow(colDef.qtt))
            ' A repeated key overwrites the earlier total, so rows sharing the same date value
            ' leave a single point holding the latest total.
            list(CDate(fgRow(colDef.dateOp)).ToOADate) = qttTot
        Next

        ' Les valeurs sont triées en ordre ascendant dans le SortedList.
        Dim nVal As Integer = list.Count
        ' With no rows, nVal is 0 and both arrays are created empty.
        Dim sortedDates(nVal - 1) As Double
        Dim sortedVals(nVal - 1) As Integer
        Dim idx As Integer = 0

        Dim oaDate As Double
        For Each oaDate In list.Keys
            sortedDates(idx) = oaDate
            ' Totals are converted to Integer for the plot, so fractional quantities are rounded.
            sortedVals(idx) = CInt(list(oaDate))
            idx += 1
        Next

        Using dlg As New frmGraphLine
            dlg.SetTitle(String.Format("{0}{1}Magasins: {2}{1}Plage de date: du {3} au {4}", GetTextReportHeader, _
                vbCrLf, gMagSelector.Title, Me.ucDateSel.StartDateStr, Me.ucDateSel.EndDateStr))
            dlg.SetData(sortedDates, sortedVals)
            dlg.ShowDialog()
        End Using
    End Sub

    Private Sub btGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btGraph.Click
        PrintGraph()
    End Sub

    Private Sub frmHistArt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F6 Then PrintGraph()
    End Sub

    ''' <summary>
    ''' Ticking "all periods" disables the date selector. Unticking disables purge, because an empty
    ''' result over a limited period does not prove the article has no history.
    ''' </summary>
    Private Sub chkToutesPeriodes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkToutesPeriodes.CheckedChanged
        If chkToutesPeriodes.Checked Then
            Me.ucDateSel.Enabled = False
            Exit Sub
        End If

        Me.ucDateSel.Enabled = True
        btPurge.Enabled = False
    End Sub

    Private Sub btPurge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPurge.Click
        PurgeArt()
    End Sub

    ''' <summary>
    ''' Runs before every fill. Each of the five views is restricted to the article through
    ''' ArtFilter, and to the date range only when "all periods" is unticked.
    ''' </summary>
    Private Sub DSHistArt_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSHistArt.BeforeFill
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistAchatArt.TableViewName, _
            ArtFilter(Me.currentIdArt)))
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistInventArt.TableViewName, _
            ArtFilter(Me.currentIdArt)))
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistTicketArt.TableViewName, _
            ArtFilter(Me.currentIdArt)))
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistVenteArt.TableViewName, _
            ArtFilter(Me.currentIdArt)))
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistVentesDiffArt.TableViewName, _
            ArtFilter(Me.currentIdArt)))

        If Not chkToutesPeriodes.Checked Then
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistAchatArt.TableViewName, _
                Me.ucDateSel.SearchInterval("[date]")))
            ' The inventory and deferred-sale views pass an extra True to SearchInterval, unlike
            ' the other three.
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistInventArt.TableViewName, _
                Me.ucDateSel.SearchInterval("[date]", True)))
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistTicketArt.TableViewName, _
                Me.ucDateSel.SearchInterval("[date]")))
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistVenteArt.TableViewName, _
                Me.ucDateSel.SearchInterval("[date]")))
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSHistArt, Me.dvHistVentesDiffArt.TableViewName, _
                Me.ucDateSel.SearchInterval("[date]", True)))
        End If
    End Sub

    ''' <summary>
    ''' Condition that ties each history view to the searched article; the model history
    ''' (frmHistMod) widens it to every article of the article's model.
    ''' </summary>
    Protected Overridable Function ArtFilter(ByVal idArt As Long) As String
        Return "idArt=" & CStr(idArt)
    End Function

    ''' <summary>
    ''' Saves the checkbox state and the date range as strings, keyed to this form, for
    ''' LoadDialogOptions to restore.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        slBase.defs.gDialogOptMgr.SetOption(Me, chkToutesPeriodes)
        slBase.defs.gDialogOptMgr.SetOption(Me, "startDate", Me.ucDateSel.StartDateStr)
        slBase.defs.gDialogOptMgr.SetOption(Me, "endDate", Me.ucDateSel.EndDateStr)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        slBase.defs.gDialogOptMgr.GetOption(Me, chkToutesPeriodes, False)
        ' Without saved values, both dates default to today, giving a one-day range.
        Dim startDate As Date = CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "startDate", Date.Now.ToShortDateString))
        Dim endDate As Date = CDate(slBase.defs.gDialogOptMgr.GetOption(Me, "endDate", Date.Now.ToShortDateString))

        Me.ucDateSel.InitValues(startDate, endDate)
    End Sub
End Class
