' Fills the dashboard panels of the detail form from SQL Server, always limited to the stores that
' magView links to the current poste. GetInfo returns short text or count indicators. The trace
' grid shows the five newest log rows and reloads on the workerTraces background worker. Graph
' panels work in two steps: a Display method clears a panel and starts a worker with a query id,
' then the worker's DoWork runs the matching Compute function through ProcessGraphWork and stores
' the query and DataView on the panel, and RunWorkerCompleted passes the position to
' EndWorkerPanelProcessing. The caisse dashboard panels get their control at once and are
' refreshed by their own timer whenever no transaction is in progress.
Imports System.ComponentModel

Imports C1.Win.C1FlexGrid

Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slCaisse
Imports Syvoza.slStVt
Imports Syvoza.slTools
Imports Syvoza.slSQL
Imports Syvoza.slConnect
Imports Syvoza.slConfigMgr

Partial Public Class frmDetail
    Inherits slCommun.frmMain

#Region "Constructor and data members"

#Region "Data Members"

    ''' <summary>
    ''' Each caisse panel hands its timer to its panel handler through SetTimer, with refreshTimout.
    ''' WithEvents is what lets the Tick handlers below attach with Handles.
    ''' </summary>
    Private WithEvents timerTBCaissesGraph As Timer = New Timer
    Private WithEvents timerTBCaissesGrid As Timer = New Timer

#End Region

#End Region

#Region "Infos"
    ''' <summary>
    ''' Builds one indicator for the current poste's stores by putting PosteId and dates into SQL
    ''' text with String.Format; dates are written as yyyyMMdd. nbrVentesJour returns an Integer,
    ''' other supported infos return a String, and unsupported values return an empty string.
    ''' </summary>
    Private Function GetInfo(info As SupportedInfos) As Object
        Dim res As Object
        Dim strQuery As String = ""

        Select Case info
            Case SupportedInfos.nbrVentesJour
                ' Counts today's distinct tickets whose optionTicket has bits 2, 4 and 8 all
                ' clear. For example, optionTicket 1 passes (1 & 14 = 0) and 6 is dropped (6 & 14
                ' = 6).
                strQuery = "SELECT COUNT(DISTINCT Ticket.id) FROM " &
                           "Ticket " & WithNoLock & " INNER JOIN Caisse " & WithNoLock & " ON Ticket.idCaisse = Caisse.id " &
                           "WHERE (Caisse.idMag IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) " &
                             "AND (Caisse.date = '{1:yyyyMMdd}') AND (Ticket.optionTicket & 14 = 0)"
                res = SqlUtils.GetIntegerFromBase(String.Format(strQuery, MyPoste.PosteId, Now))

            Case SupportedInfos.caJour
                ' Only settlement types 1, 2, 3 and 5 add to the sum; other types add 0. The
                ' ticket filter here tests only bit 2, so a ticket with optionTicket 4 counts
                ' toward revenue but not toward the sales count above.
                strQuery = "SELECT " &
                             "SUM(CASE WHEN idTypeRegl IN (1, 2, 3, 5) THEN dbo.TicketReglement.montant ELSE 0 END) " &
                           "FROM Caisse INNER JOIN Ticket ON Caisse.id = Ticket.idCaisse " &
                             "INNER JOIN TicketReglement ON Ticket.id = TicketReglement.idTicket " &
                           "WHERE (Caisse.idMag IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) " &
                             "AND (Caisse.date = '{1:yyyyMMdd}') AND (Ticket.optionTicket & 2 = 0)"
                Dim ca As Double = SqlUtils.GetDoubleFromBase(String.Format(strQuery, MyPoste.PosteId, Now))

                strQuery = "SELECT SUM(montant) FROM Objectif WHERE (idMag IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) AND (date = '{1:yyyyMMdd}')"
                Dim obj As Double = SqlUtils.GetDoubleFromBase(String.Format(strQuery, MyPoste.PosteId, Now))

                ' A zero objective sum gives plain currency text. Otherwise the resource format
                ' gets revenue and objective, e.g. ca 1250.5 and obj 2000 are passed as {0} and
                ' {1}.
                If obj = 0 Then
                    res = String.Format("{0:c}", ca)
                Else
                    res = String.Format(My.Resources.TxtFormatCObjectif1C, ca, obj)
                End If

            Case SupportedInfos.modeleMois
                ' Both queries pick the model with the highest quantity sold in the current month
                ' and build its label in SQL as "name: qty ventes (amount €)". With the
                ' Fournisseur right, the label leaves out the supplier name. Grouping is still by
                ' supplier and model, so one model name under two suppliers gives two separate
                ' rows.
                If gAdminOptMgr.HasRight(PosteAccess.Fournisseur) Then
                    strQuery = "SELECT TOP (1) Model.nom + ': ' + CAST(SUM(StatVente.quantite) AS varchar(10)) + ' ventes (' + " &
                                  "CAST(SUM(StatVente.prixVente * StatVente.quantite) AS varchar(15)) + ' €)', " &
                                "SUM(StatVente.quantite) AS quantite FROM " &
                                  "StatVente INNER JOIN Model " & WithNoLock & " INNER JOIN FournMag " & WithNoLock & " ON Model.idFourn = FournMag.id ON StatVente.idMod = Model.id " &
                                "WHERE (StatVente.idMag IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) " &
                                  "AND (StatVente.date >= '{1:yyyyMMdd}') AND (StatVente.date <= '{2:yyyyMMdd}') " &
                                "GROUP BY FournMag.raison_sociale, Model.nom " &
                                "ORDER BY quantite DESC"

                Else
                    strQuery = "SELECT TOP (1) Model.nom + ' (' + FournMag.raison_sociale + '): ' + CAST(SUM(StatVente.quantite) AS varchar(10)) + ' ventes (' + " &
                                  "CAST(SUM(StatVente.prixVente * StatVente.quantite) AS varchar(15)) + ' €)', " &
                                "SUM(StatVente.quantite) AS quantite FROM " &
                                  "StatVente INNER JOIN Model " & WithNoLock & " INNER JOIN FournMag " & WithNoLock & " ON Model.idFourn = FournMag.id ON StatVente.idMod = Model.id " &
                                "WHERE (StatVente.idMag IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) " &
                                  "AND (StatVente.date >= '{1:yyyyMMdd}') AND (StatVente.date <= '{2:yyyyMMdd}') " &
                                "GROUP BY FournMag.raison_sociale, Model.nom " &
                                "ORDER BY quantite DESC"
                End If
                res = SqlUtils.GetStringFromBase(String.Format(strQuery, MyPoste.PosteId,
                                                               cTools.FirstDayOfMonth(Today),
                                                               cTools.LastDayOfMonth(Today)))
            Case SupportedInfos.modeleSemaine
                ' Same as the monthly case but bounded by the week dates from cTools; these
                ' variants also put WithNoLock on the magView subquery.
                If gAdminOptMgr.HasRight(PosteAccess.Fournisseur) Then
                    strQuery = "SELECT TOP (1) Model.nom + ': ' + CAST(SUM(StatVente.quantite) AS varchar(10)) + ' ventes (' + " &
                                  "CAST(SUM(StatVente.prixVente * StatVente.quantite) AS varchar(15)) + ' €)', " &
                                "SUM(StatVente.quantite) AS quantite FROM " &
                                  "StatVente INNER JOIN Model " & WithNoLock & " INNER JOIN FournMag " & WithNoLock & " ON Model.idFourn = FournMag.id ON StatVente.idMod = Model.id " &
                                "WHERE (StatVente.idMag IN (SELECT idMag FROM magView " & WithNoLock & " WHERE (idPoste = {0}))) " &
                                  "AND (StatVente.date >= '{1:yyyyMMdd}') AND (StatVente.date <= '{2:yyyyMMdd}') " &
                                "GROUP BY FournMag.raison_sociale, Model.nom " &
                                "ORDER BY quantite DESC"

                Else
                    strQuery = "SELECT TOP (1) Model.nom + ' (' + FournMag.raison_sociale + '): ' + CAST(SUM(StatVente.quantite) AS varchar(10)) + ' ventes (' + " &
                                  "CAST(SUM(StatVente.prixVente * StatVente.quantite) AS varchar(15)) + ' €)', " &
                                "SUM(StatVente.quantite) AS quantite FROM " &
                                  "StatVente INNER JOIN Model " & WithNoLock & " INNER JOIN FournMag " & WithNoLock & " ON Model.idFourn = FournMag.id ON StatVente.idMod = Model.id " &
                                "WHERE (StatVente.idMag IN (SELECT idMag FROM magView " & WithNoLock & " WHERE (idPoste = {0}))) " &
                                  "AND (StatVente.date >= '{1:yyyyMMdd}') AND (StatVente.date <= '{2:yyyyMMdd}') " &
                                "GROUP BY FournMag.raison_sociale, Model.nom " &
                                "ORDER BY quantite DESC"
                End If
                res = SqlUtils.GetStringFromBase(String.Format(strQuery, MyPoste.PosteId,
                                                               cTools.FirstDayOfWeekDate(Today),
                                                               cTools.LastDayOfWeekDate(Today)))
            Case SupportedInfos.vendeurSemaine
                ' Picks the seller with the largest total sales over the week, ordered by amount
                ' and not by article count. The label reads "nom prenom: n articles (total €)".
                strQuery = "SELECT TOP (1) Vendeur.nom + ' ' + Vendeur.prenom + ': ' + CAST(SUM(StatVendeur.nbrArticle) AS varchar(10)) " &
                             "+ ' articles (' + CAST(SUM(StatVendeur.totVente) AS varchar(15)) + ' €)', " &
                             "SUM(StatVendeur.totVente) AS tot FROM " &
                           "StatVendeur INNER JOIN Vendeur " & WithNoLock & " ON Vendeur.id = StatVendeur.idVendeur " &
                           "WHERE (StatVendeur.idMag IN (SELECT idMag FROM magView " & WithNoLock & " WHERE (idPoste = {0}))) " &
                             "AND (StatVendeur.date >= '{1:yyyyMMdd}') AND (StatVendeur.date <= '{2:yyyyMMdd}') " &
                           "GROUP BY Vendeur.nom, Vendeur.prenom " &
                           "ORDER BY tot DESC"
                res = SqlUtils.GetStringFromBase(String.Format(strQuery, MyPoste.PosteId,
                                                               cTools.FirstDayOfWeekDate(Today),
                                                               cTools.LastDayOfWeekDate(Today)))
            Case SupportedInfos.caMois
                ' Monthly revenue is read from the StatMag aggregate rather than from tickets. The
                ' objective is summed over every day of the month, and the result follows the same
                ' zero-objective rule as caJour.
                strQuery = "SELECT SUM(totVente) FROM StatMag WHERE (idMag IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) " &
                               "AND (date >= '{1:yyyyMMdd}' AND date <= '{2:yyyyMMdd}')"
                Dim ca As Double = SqlUtils.GetDoubleFromBase(String.Format(strQuery, MyPoste.PosteId,
                                                                            cTools.FirstDayOfMonth(Today),
                                                                            cTools.LastDayOfMonth(Today)))

                strQuery = "SELECT SUM(montant) FROM Objectif WHERE (idMag IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) " &
                               "AND (date >= '{1:yyyyMMdd}' AND date <= '{2:yyyyMMdd}')"
                Dim obj As Double = SqlUtils.GetDoubleFromBase(String.Format(strQuery, MyPoste.PosteId,
                                                                            cTools.FirstDayOfMonth(Today),
                                                                            cTools.LastDayOfMonth(Today)))

                If obj = 0 Then
                    res = String.Format("{0:c}", ca)
                Else
                    res = String.Format(My.Resources.TxtFormatCObjectif1C, ca, obj)
                End If

            Case Else
                res = ""
        End Select

        Return res

    End Function
#End Region

#Region "Traces"
    ''' <summary>
    ''' Columns 1 and 4 of the info grid show a tooltip whose title comes from the cell just to the
    ''' left. For example, hovering row 2, column 4 uses lstInfos(2,3) as title and lstInfos(2,4) as
    ''' text. Errors are ignored, so a failure leaves the tooltip unchanged.
    ''' </summary>
    Private Sub lstInfos_MouseEnterCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles lstInfos.MouseEnterCell

        Try
            Dim row, col As Integer

            row = lstInfos.MouseRow
            col = lstInfos.MouseCol

            ' MouseRow is negative outside the data rows, and any other column clears the tooltip
            ' text.
            If row >= 0 AndAlso (col = 1 OrElse col = 4) Then
                tTip.RemoveAll()
                tTip.ToolTipTitle = CStr(lstInfos(row, col - 1))
                tTip.SetToolTip(lstInfos, CStr(lstInfos(row, col)))
            Else
                tTip.SetToolTip(lstInfos, "")
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub lstInfos_MouseLeaveCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles lstInfos.MouseLeaveCell
        tTip.SetToolTip(lstInfos, "")
    End Sub


    ''' <summary>
    ''' Hiding clears the grid and its tooltip. Otherwise the worker starts at once, without the
    ''' IsBusy check done in DoRefreshWorkerTraces, so callers must make sure it is idle because
    ''' RunWorkerAsync throws while the worker is busy.
    ''' </summary>
    Private Sub RefreshTraces(hideTracePanel As Boolean)
        If hideTracePanel Then
            lstEvents.Clear()
            tTip.SetToolTip(lstEvents, "")
        Else
            workerTraces.RunWorkerAsync()
        End If
    End Sub

    Private Sub traceInfoPanel_Tick(sender As Object, e As EventArgs) Handles traceInfoPanel.Tick
        DoRefreshWorkerTraces()
    End Sub

    ''' <summary>
    ''' A tick that comes while the worker is busy or a transaction is open is dropped; the next
    ''' tick tries again.
    ''' </summary>
    Private Sub DoRefreshWorkerTraces()
        If Not workerTraces.IsBusy AndAlso Not gTxMgr.HasTransactionInProgress() Then
            workerTraces.RunWorkerAsync()
        End If
    End Sub

    Private Sub workerDownLeft_DoWork(sender As Object, e As DoWorkEventArgs) Handles workerTraces.DoWork
        ProcessTracePanel()
    End Sub

    ''' <summary>
    ''' Runs on the workerTraces thread. The query, table and adapter are Static locals, built on
    ''' the first call and reused for the life of the form. PosteId and the ShowPrivate right are
    ''' therefore captured once.
    ''' </summary>
    Private Sub ProcessTracePanel()
        If Not panelOptions.m_hideTrace Then
            Static straEvents As String

            If straEvents Is Nothing Then
                straEvents = String.Format("SELECT TOP (5) [date], nomLieu, operation, montant, FournMag.raison_sociale " &
                                            "FROM [Log] " & WithNoLock & " INNER JOIN FournMag " & WithNoLock & " ON [Log].idMag = FournMag.id " &
                                            "WHERE ([Log].idMag IN (SELECT idMag FROM magView " & WithNoLock & " WHERE (idPoste = {0}))) ", MyPoste.PosteId)

                ' Rows of the sensible type are hidden unless the user has ShowPrivate.
                ' Specialized-panel rows are always excluded, and ordering by Log.id DESC makes
                ' TOP (5) the newest entries.
                If Not gAccessRights.HasAccess(UserAccess.ShowPrivate) Then
                    straEvents &= " AND typeOp <> " & CInt(eTraceType.sensible)
                End If
                straEvents &= " AND typeop <> " & CInt(eTraceType.eSpecializedPanel)

                straEvents &= " ORDER BY [Log].id DESC"
            End If

            Static tbEvents As DataTable

            If tbEvents Is Nothing Then
                tbEvents = New DataTable
            End If

            Static daEvents As SqlClient.SqlDataAdapter

            If daEvents Is Nothing Then
                daEvents = New SqlClient.SqlDataAdapter(straEvents, gDBConfigMgr.cxString)
            End If

            ' Fill appends rows to a table that has no primary key, so clearing first stops each
            ' refresh from stacking the previous five rows.
            tbEvents.Clear()

            daEvents.Fill(tbEvents)

            ' Column 0 is the log date and column 3 the amount. Column 2, the operation text, is
            ' passed to AdjustGridOnCol here and again on resize.
            lstEvents.AutoResize = False
            lstEvents.DataSource = tbEvents
            lstEvents.Cols(0).Format = "dd/MM/yy HH:mm"
            lstEvents.Cols(3).Format = "c"

            slCommun.Utils.AdjustGridOnCol(lstEvents, 2)
        End If
    End Sub

    ''' <summary>
    ''' Whatever cell is hovered, the tooltip shows that row's operation text from column 2.
    ''' </summary>
    Private Sub lstEvents_MouseEnterCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles lstEvents.MouseEnterCell
        If Not panelOptions.m_hideTrace Then
            Try
                Dim row, col As Integer

                row = lstEvents.MouseRow
                col = lstEvents.MouseCol

                If row >= 0 AndAlso col >= 0 Then
                    tTip.RemoveAll()
                    tTip.ToolTipTitle = My.Resources.TitleTraceDOperation
                    tTip.SetToolTip(lstEvents, CStr(lstEvents(row, 2)))
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub lstEvents_MouseLeaveCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles lstEvents.MouseLeaveCell
        tTip.SetToolTip(lstEvents, "")
    End Sub

    ''' <summary>
    ''' Reapplies the column-2 adjustment whenever the grid is resized; errors are ignored.
    ''' </summary>
    Private Sub lstEvents_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstEvents.SizeChanged
        Try
            slCommun.Utils.AdjustGridOnCol(lstEvents, 2)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Stats"
#Region "StockFournisseur"

    ''' <summary>
    ''' Nothing happens if this query is already running at that position. Otherwise the panel is
    ''' emptied and its worker is started with the StockFourn id.
    ''' </summary>
    Private Sub DisplayStockFourn(pos As PanelPosition)
        If Not QueryIsRunning(SupportedQueries.StockFourn, pos) Then
            Dim pnl As cPanelHandler = panelList(pos)
            pnl.Clear()

            pnl.StartWorker(SupportedQueries.StockFourn)
        End If
    End Sub

    ''' <summary>
    ''' Builds the graph from the DataView the worker stored in pnl.CurrentDV, with Libelle as the X
    ''' labels on series 0. Users who may view purchase prices get Montant (purchase value) and PV
    ''' bars; others see only PV as series 0. Quantity is drawn as a dot series with its own axis
    ''' text.
    ''' </summary>
    Private Sub CompleteDisplayStockFourn(pnl As cPanelHandler)
        Dim StockFourn As slCommun.ucGraph = New ucGraph

        StockFourn.BackColor = Color.Snow
        StockFourn.ContextMenuStrip = contextMenuTopPanels
        StockFourn.Dock = DockStyle.Fill
        StockFourn.NoHeaderBackground()

        StockFourn.SetTitle(My.Resources.TxtRepartitionDesStocksParFournisseurs)
        StockFourn.SetAxesText(My.Resources.TxtFournisseurs, My.Resources.TxtMontant)

        If slCommun.Utils.CanViewPA Then
            StockFourn.BindSeries(pnl.CurrentDV, "Montant", 0,
                                   "Libelle")
            StockFourn.BindSeries(pnl.CurrentDV, "PV", 1)
            StockFourn.SetLegendText(New String() {My.Resources.TxtPA, My.Resources.TxtPV})
        Else
            StockFourn.BindSeries(pnl.CurrentDV, "PV", 0,
                                   "Libelle")
            StockFourn.SetLegendText(New String() {My.Resources.TxtPV})
        End If

        StockFourn.SetAxisYFormat("#,##0")

        StockFourn.BindSeriesDot(pnl.CurrentDV, "Quantite", 0)
        StockFourn.SetAxeDotText(My.Resources.TxtQuantites)
        StockFourn.SetLegendDotText(New String() {My.Resources.ButtonQuantite})
        StockFourn.ShowLegend()

        StockFourn.RotateAxisX()

        pnl.DisplayPanelControl(StockFourn)
    End Sub

    ''' <summary>
    ''' Returns the 15 suppliers with the highest stock value at average purchase price, e.g. 10
    ''' units at 4.5 add 45 to Montant. FournMag is joined twice, once as the store and once as the
    ''' supplier, and supplier id 0 is excluded. On any error the message goes to lastPanelError and
    ''' Nothing is returned.
    ''' </summary>
    Private Function ComputeStockFourn() As DataView
        Const strSql As String = "SELECT TOP (15) Fournisseur.raison_sociale AS Libelle, SUM(StockMag.prixAchatMoy * StockMag.quantite) AS Montant, SUM(StockMag.prixVente * StockMag.quantite) AS PV, " &
                                                  "SUM(StockMag.quantite) AS Quantite FROM " &
                                                  "FournMag AS Magasin with (nolock)INNER JOIN " &
                                                  "Article with (nolock) INNER JOIN " &
                                                  "StockMag with (nolock) ON Article.id = StockMag.idArt ON Magasin.id = StockMag.idMag INNER JOIN " &
                                                  "Model with (nolock) ON Article.idMod = Model.id INNER JOIN " &
                                                  "FournMag AS Fournisseur with (nolock) ON Model.idFourn = Fournisseur.id " &
                                                  "WHERE (Magasin.id IN (SELECT idMag FROM magView WHERE (idPoste = {0}))) " &
                                                    "AND (Fournisseur.id <> 0)" &
                                                  "GROUP BY Fournisseur.raison_sociale " &
                                                  "ORDER BY Montant DESC"
        Dim DtDV As DataView

        Try
            Using daStockFourn As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(String.Format(strSql, MyPoste.PosteId), gDBConfigMgr.cxString)
                Dim tbStockFourn As DataTable = New DataTable("MyDt")

                daStockFourn.Fill(tbStockFourn)
                DtDV = tbStockFourn.DefaultView
            End Using
        Catch ex As Exception
            lastPanelError = ex.Message
            DtDV = Nothing
        End Try

        Return DtDV
    End Function

#End Region

#Region "StatVente"

    ''' <summary>
    ''' Same start-up pattern as DisplayStockFourn, with the monthly model sales query.
    ''' </summary>
    Private Sub DisplayStatVenteModMois(pos As PanelPosition)
        If Not QueryIsRunning(SupportedQueries.StatVenteModMois, pos) Then
            Dim pnl As cPanelHandler = panelList(pos)

            pnl.Clear()
            pnl.StartWorker(SupportedQueries.StatVenteModMois)
        End If
    End Sub

    ''' <summary>
    ''' Amount and quantity are bound as two bar series on one Y axis formatted as currency,
    ''' labelled with Libelle.
    ''' </summary>
    Private Sub CompleteDisplayStatVenteModMois(pnl As cPanelHandler)
        Dim MovGraph As slCommun.ucGraph = New ucGraph
        MovGraph.BackColor = Color.Snow
        MovGraph.ContextMenuStrip = contextMenuTopPanels
        MovGraph.Dock = DockStyle.Fill
        MovGraph.NoHeaderBackground()

        MovGraph.SetTitle(My.Resources.TxtStatistiquesDeVentesDuMoisParModele)
        MovGraph.SetAxesText(My.Resources.TxtModeles, My.Resources.ButtonMontant)

        MovGraph.BindSeries(pnl.CurrentDV, "Montant", 0,
                               "Libelle")
        MovGraph.BindSeries(pnl.CurrentDV, "Quantite", 1)
        MovGraph.SetAxisYFormat("c")
        MovGraph.SetLegendText(New String() {My.Resources.TxtPV, My.Resources.ButtonQuantite})
        MovGraph.ShowLegend()

        MovGraph.RotateAxisX()

        pnl.DisplayPanelControl(MovGraph)
    End Sub

    ''' <summary>
    ''' Returns the 15 models with the highest sale amount this month. The month bounds are written
    ''' with the Date's default culture format and parsed by SQL with CONVERT style 103
    ''' (dd/mm/yyyy), so the thread culture must produce day-first dates. Errors are stored in
    ''' lastPanelError and give Nothing.
    ''' </summary>
    Private Function ComputeStatVenteModMois() As DataView
        Const strSql As String = "SELECT TOP 15 Model.nom As Libelle, " &
                                    "SUM(prixVente * quantite) AS Montant, " &
                                    "SUM(quantite) AS Quantite FROM " &
                                    "StatVente " & WithNoLock & " INNER JOIN " &
                                    "Model " & WithNoLock & " ON StatVente.idMod = Model.id INNER JOIN " &
                                    "FournMag " & WithNoLock & " ON Model.idFourn = FournMag.id INNER JOIN " &
                                    "FournMag Magasin " & WithNoLock & " ON StatVente.idMag = Magasin.id " &
                                    "WHERE (Magasin.id IN (SELECT idMag FROM magView " & WithNoLock & " WHERE (idPoste = {0}))) " &
                                    "AND (StatVente.date >= CONVERT(DATETIME, '{1}', 103) AND StatVente.date <= CONVERT(DATETIME, '{2}', 103)) " &
                                    "GROUP BY Model.nom ORDER BY Montant DESC"
        Dim DtDV As DataView

        Try
            Using daStatVenteModMois As SqlClient.SqlDataAdapter =
                  New SqlClient.SqlDataAdapter(
                  String.Format(strSql, MyPoste.PosteId,
                                cTools.FirstDayOfMonth(Today),
                                cTools.LastDayOfMonth(Today)),
                  gDBConfigMgr.cxString)
                Dim tbStatVenteModMois As DataTable = New DataTable("MyDt")

                daStatVenteModMois.Fill(tbStatVenteModMois)
                DtDV = tbStatVenteModMois.DefaultView
            End Using
        Catch ex As Exception
            lastPanelError = ex.Message
            DtDV = Nothing
        End Try

        Return DtDV
    End Function

#End Region
#End Region

#Region "Caisses TB"
    ''' <summary>
    ''' Only one graph-type caisse panel exists at a time: if GetPanel already finds one, the call
    ''' does nothing. No worker is used; CurrentQuery is set by hand so that GetPanel and the timer
    ''' can find this panel.
    ''' </summary>
    Private Sub DisplayCaisseTBGraph(pos As PanelPosition)
        If GetPanel(SupportedQueries.CaisseTBGraph) Is Nothing Then
            Dim pnl As cPanelHandler = panelList(pos)

            pnl.Clear()
            pnl.CurrentQuery = SupportedQueries.CaisseTBGraph

            Dim ucCgr As ucCaisseTBGraph = New ucCaisseTBGraph
            ucCgr.BackColor = Color.Snow
            ucCgr.ContextMenuStrip = contextMenuTopPanels
            ucCgr.Dock = DockStyle.Fill

            pnl.DisplayPanelControl(ucCgr)

            pnl.SetTimer(timerTBCaissesGraph, refreshTimout)

            DisplayBackgroundLogo()
        End If
    End Sub

    ''' <summary>
    ''' Looks the panel up again on every tick, so once the panel shows another query, nothing is
    ''' refreshed. Ticks during a transaction are skipped.
    ''' </summary>
    Private Sub timerTBCaissesGraph_Tick(sender As Object, e As EventArgs) Handles timerTBCaissesGraph.Tick
        If Not gTxMgr.HasTransactionInProgress Then
            Dim pnl As cPanelHandler = GetPanel(SupportedQueries.CaisseTBGraph)

            If pnl IsNot Nothing Then
                pnl.RefreshPanelControl()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the graph variant, this one also starts the worker with CaisseTBGrid.
    ''' ProcessGraphWork returns Nothing for that id, so the worker leaves CurrentDV as Nothing. The
    ''' grid control is then shown and refreshed by its own timer.
    ''' </summary>
    Private Sub DisplayCaisseTBGrid(pos As PanelPosition)
        If GetPanel(SupportedQueries.CaisseTBGrid) Is Nothing Then
            Dim pnl As cPanelHandler = panelList(pos)

            pnl.Clear()
            pnl.StartWorker(SupportedQueries.CaisseTBGrid)

            Dim ucGrid As ucCaisseTBGrid = New ucCaisseTBGrid()
            ucGrid.ContextMenuStrip = contextMenuTopPanels
            ucGrid.Dock = DockStyle.Fill

            pnl.DisplayPanelControl(ucGrid)

            ucGrid.SetBackColor(Color.Snow)

            pnl.SetTimer(timerTBCaissesGrid, refreshTimout)
        End If
    End Sub

    ''' <summary>
    ''' Same skip rules as the graph timer: no refresh during a transaction or when no panel holds
    ''' CaisseTBGrid.
    ''' </summary>
    Private Sub timerTBCaissesGrid_Tick(sender As Object, e As EventArgs) Handles timerTBCaissesGrid.Tick
        If Not gTxMgr.HasTransactionInProgress Then
            Dim pnl As cPanelHandler = GetPanel(SupportedQueries.CaisseTBGrid)

            If pnl IsNot Nothing Then
                pnl.RefreshPanelControl()
            End If
        End If
    End Sub
#End Region

#Region "Graph computions"
    ''' <summary>
    ''' Each worker is tied to one position: this one always writes to TopRight, whatever panel
    ''' started it. Both the query and the DataView are set from e.Argument, and a failed query
    ''' leaves CurrentDV as Nothing.
    ''' </summary>
    Private Sub workerPanelRight_DoWork(sender As Object, e As DoWorkEventArgs) Handles workerPanelRight.DoWork
        panelList(PanelPosition.TopRight).CurrentQuery = CType(e.Argument, SupportedQueries)
        panelList(PanelPosition.TopRight).CurrentDV = ProcessGraphWork(CType(e.Argument, SupportedQueries))

        e.Result = Nothing

        DisplayBackgroundLogo()
    End Sub

    ''' <summary>
    ''' TopLeft counterpart of the right worker. It leaves e.Result at its default rather than
    ''' setting it.
    ''' </summary>
    Private Sub workerPanelLeft_DoWork(sender As Object, e As DoWorkEventArgs) Handles workerPanelLeft.DoWork
        panelList(PanelPosition.TopLeft).CurrentQuery = CType(e.Argument, SupportedQueries)
        panelList(PanelPosition.TopLeft).CurrentDV = ProcessGraphWork(CType(e.Argument, SupportedQueries))

        DisplayBackgroundLogo()
    End Sub

    ''' <summary>
    ''' Maps a query id to its Compute function. Any other id, including CaisseTBGraph and
    ''' CaisseTBGrid, yields Nothing.
    ''' </summary>
    Private Function ProcessGraphWork(theQuery As SupportedQueries) As DataView
        Select Case theQuery
            Case SupportedQueries.StockFourn
                Return ComputeStockFourn()
            Case SupportedQueries.StatVenteModMois
                Return ComputeStatVenteModMois()
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Completion events only forward the fixed position to EndWorkerPanelProcessing. They are
    ''' raised on the thread that started the worker when that thread has a synchronization context,
    ''' such as the UI thread.
    ''' </summary>
    Private Sub workerPanelRight_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles workerPanelRight.RunWorkerCompleted
        EndWorkerPanelProcessing(PanelPosition.TopRight)
    End Sub

    Private Sub workerPanelLeft_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles workerPanelLeft.RunWorkerCompleted
        EndWorkerPanelProcessing(PanelPosition.TopLeft)
    End Sub
#End Region

End Class
