' Runs the main detail form's menu actions, function-key tab switching and the dashboard panels.
' The operations dialog raises events that this form answers by opening the matching bon, invoice,
' inventory or log form. Four panel handlers are keyed by position, and each is paired with its
' own background worker. The panel settings are read from configuration into panelOptions, changed
' through frmPanelConfig, saved, and then applied by RefreshPanels. InitPanels must fill panelList
' and infoList before LoadPanelOptions and RefreshPanels run, because RefreshPanels indexes all
' four positions and ProcessInfoPanel looks up every selected info in infoList.
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slBons
Imports Syvoza.slConfigMgr
Imports Syvoza.slBaseGrid
Imports Syvoza.Detail.dtBons2
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools.strTools
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Syvoza.slTools.cNetDrive
Imports C1.Win.C1FlexGrid
Imports System.Threading


Partial Public Class frmDetail
    Inherits frmMain

#Region "Interface"
#Region "MnuAction"
    Private Sub mnuOptTeamViewer_Click(sender As Object, e As System.EventArgs) Handles mnuOptTeamViewer.Click
        cTeamViewer.StartTeamViewer()
    End Sub
    ''' <summary>
    ''' Subscribes four handlers on this dialog instance only, so the operations list can open
    ''' detail forms while it is still shown; the dialog is disposed once ShowDialog returns.
    ''' </summary>
    Private Sub cmd_ConsOperations_Click(sender As Object, e As System.EventArgs) Handles cmd_ConsOperations.Click
        Using frm As New frmOperations
            AddHandler frm.ShowBonClient, AddressOf ShowBonClient
            AddHandler frm.ShowFactureAvoir, AddressOf ShowFactureAvoir
            AddHandler frm.ShowInvent, AddressOf ShowInvent
            AddHandler frm.ShowAutomatisationLog, AddressOf ShowAutomatisationLog
            frm.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' Devis opens frmDetailBCClient and Vente opens frmDetailBLClient, both with no auto-print;
    ''' any other TypeOp matches no case and nothing is shown.
    ''' </summary>
    Private Sub ShowBonClient(sender As Object, e As ShowBonClientEventArgs)
        Select Case e.TypeOp
            Case TypeOperation.Devis
                Using frm As New dtBons2.frmDetailBCClient
                    frm.ShowDialog(e.IdBon, slBaseGrid.defs.AutoPrintMode.None)
                End Using
            Case TypeOperation.Vente
                Using frm As New dtBons2.frmDetailBLClient
                    frm.ShowDialog(e.IdBon, slBaseGrid.defs.AutoPrintMode.None)
                End Using
        End Select
    End Sub
    ''' <summary>
    ''' The libre flag picks FrmDetailFaLibre over FrmDetailFa; both open the same IdBon without
    ''' auto-print.
    ''' </summary>
    Private Sub ShowFactureAvoir(sender As Object, e As ShowFactureAvoirEventArgs)
        If e.libre Then
            Using frm As New dtBons2.FrmDetailFaLibre
                frm.ShowDialog(e.IdBon, slBaseGrid.defs.AutoPrintMode.None)
            End Using
        Else
            Using frm As New dtBons2.FrmDetailFa
                frm.ShowDialog(e.IdBon, slBaseGrid.defs.AutoPrintMode.None)
            End Using
        End If
    End Sub
    Private Sub ShowInvent(sender As Object, e As ShowInventEventArgs)
        Using frm As New frmInventDetail()
            frm.ShowDialog(e.IdInvent)
        End Using
    End Sub
    ''' <summary>
    ''' Shows the whole log at Alert level; the second argument of ShowDialog is the summary chosen
    ''' from Success, and AllowCancel is turned off so the dialog has no cancel choice.
    ''' </summary>
    Private Sub ShowAutomatisationLog(sender As Object, e As ShowAutomatisationLogEventArgs)
        Using frm As New frmExtendedMessage
            Dim txt As String
            If (e.Success) Then
                txt = "Automatisation réussie"
            Else
                txt = "Automatisation en échec"
            End If
            frm.Add(e.Log, frmExtendedMessage.MessageLevel.Alert)
            frm.AllowCancel = False
            frm.ShowDialog("Log automatisation", txt)
        End Using

    End Sub
#End Region
#Region "onglets"

    ''' <summary>
    ''' Only reacts when no modifier key is held, so Shift+F2 or Ctrl+F5 leave the tabs alone; F10
    ''' has an empty case and selects no tab.
    ''' </summary>
    Private Sub frmDetail_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Modifiers = 0 Then
            Select Case e.KeyCode
                Case Keys.F2
                    rbTabFiches.Selected = True
                Case Keys.F3
                    rbTabFourn.Selected = True
                Case Keys.F4
                    rbTabInterne.Selected = True
                Case Keys.F5
                    rbTabStocks.Selected = True
                Case Keys.F6
                    rbTabCaisses.Selected = True
                Case Keys.F7
                    rbTabStats.Selected = True
                Case Keys.F8
                    rbTabEtiq.Selected = True
                Case Keys.F9
                    rbTabFidel.Selected = True
                Case Keys.F10
                Case Keys.F11
                    rbTabGC.Selected = True
                Case Keys.F12
                    rbTabTools.Selected = True
            End Select
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Hides the ribbon configuration toolbar on narrow windows: a width of 1000 hides it, and 1024
    ''' or more shows it again.
    ''' </summary>
    Private Sub frmDetail_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        If Width < 1024 Then
            RibbonConfigToolBar1.Visible = False
        Else
            RibbonConfigToolBar1.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Calls SaveQAT each time the form starts closing.
    ''' </summary>
    Private Sub frmDetail_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveQAT()
    End Sub

    ''' <summary>
    ''' Passes the same fixed identifier to CallGenerateFacture on every click.
    ''' </summary>
    Private Sub rbFacturXTest_Click(sender As Object, e As EventArgs) Handles rbFacturXTest.Click
        FacturXCaller.CallGenerateFacture(84287)
    End Sub


#Region "Panels Management"
    ''' <summary>
    ''' RefreshPanels hands these timers to the bottom panel handlers through SetTimer;
    ''' timerInfoPanel's tick drives the info refresh.
    ''' </summary>
    Private WithEvents timerInfoPanel As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    Private WithEvents traceInfoPanel As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
#Region "Options pour les panels"

    ''' <summary>
    ''' InitPanels pairs each worker with one panel; workerInfo is also started directly by
    ''' RefreshInfoList and DoRefreshWorkerInfo.
    ''' </summary>
    Private WithEvents workerPanelRight As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
    Private WithEvents workerPanelLeft As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
    Private WithEvents workerInfo As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
    Private WithEvents workerTraces As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker
    Private Sub LoadPanelOptions()
        panelOptions = ConfigurationManager.Read("PanelConfig")
        ' An empty saved info list is a valid choice. Only a missing one counts as missing
        ' configuration, and then both top panels are reset to None and saved.
        If panelOptions.m_InfoList Is Nothing Then
            'Panel par défaut
            panelOptions.m_InfoList = ""
            panelOptions.m_PanelLeft = SupportedQueries.None
            panelOptions.m_PanelRight = SupportedQueries.None
            SavePanelOptions()
        End If
        ' PasStatsFournStocks works as a restriction: when the workstation has it, the
        ' stock-by-supplier entry is hidden here, left out of the choices in DisplayPanelOptions
        ' and refused in DisplayPanel.
        If gAdminOptMgr.HasRight(PosteAccess.PasStatsFournStocks) Then
            cMnuRepartStockFourn.Visible = False
        End If
        ' The cash dashboard menus need either StatsCaisse or StatsCaisseFiliale; lacking both
        ' hides the graph and grid entries.
        If Not (gAccessRights.HasAccess(UserAccess.StatsCaisse) Or gAccessRights.HasAccess(UserAccess.StatsCaisseFiliale)) Then
            cMnuTBCaissesGraph.Visible = False
            cMnuTBCaissesGrid.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Writes the whole panelOptions object under the same key that LoadPanelOptions reads.
    ''' </summary>
    Private Sub SavePanelOptions()
        ConfigurationManager.Write("PanelConfig", panelOptions)
    End Sub
    ''' <summary>
    ''' Builds the choice lists and seeds the dialog with the current five settings. Only on OK are
    ''' they copied back, saved and applied with RefreshPanels, so cancelling changes nothing.
    ''' </summary>
    Private Sub DisplayPanelOptions(panelNumber As Integer)
        Dim LstInfo As New List(Of ListItem)
        If (gAccessRights.HasAccess(UserAccess.StatsCaisse) Or gAccessRights.HasAccess(UserAccess.StatsCaisseFiliale)) Then
            LstInfo.Add(New ListItem(My.Resources.Resources.TxtTableauDeBordDesCaissesGraphe, SupportedQueries.CaisseTBGraph))
            LstInfo.Add(New ListItem(My.Resources.Resources.TxtTableauDeBordDesCaissesGrille, SupportedQueries.CaisseTBGrid))
        End If
        If Not (gAdminOptMgr.HasRight(PosteAccess.PasStatsFournStocks)) Then
            LstInfo.Add(New ListItem(My.Resources.Resources.TxtRepartitionDesStocksParFournisseur, SupportedQueries.StockFourn))
        End If
        ' The monthly model statistics choice has no rights check, so this list always holds at
        ' least one entry.
        LstInfo.Add(New ListItem(My.Resources.Resources.TxtStatistiquesDeVentesDuMoisParModele, SupportedQueries.StatVenteModMois))

        ' Built with the same filters and items as LstInfo.
        Dim LstCols As New List(Of ListItem)
        If (gAccessRights.HasAccess(UserAccess.StatsCaisse) Or gAccessRights.HasAccess(UserAccess.StatsCaisseFiliale)) Then
            LstCols.Add(New ListItem(My.Resources.Resources.TxtTableauDeBordDesCaissesGraphe, SupportedQueries.CaisseTBGraph))
            LstCols.Add(New ListItem(My.Resources.Resources.TxtTableauDeBordDesCaissesGrille, SupportedQueries.CaisseTBGrid))
        End If
        If Not (gAdminOptMgr.HasRight(PosteAccess.PasStatsFournStocks)) Then
            LstCols.Add(New ListItem(My.Resources.Resources.TxtRepartitionDesStocksParFournisseur, SupportedQueries.StockFourn))
        End If
        LstCols.Add(New ListItem(My.Resources.Resources.TxtStatistiquesDeVentesDuMoisParModele, SupportedQueries.StatVenteModMois))

        ' The six info choices are offered to every user, with no rights filter.
        Dim lstInfoPanel As New List(Of ListItem) From {
            New ListItem(My.Resources.Resources.TxtNombreDeVentesDeLaJournee, SupportedInfos.nbrVentesJour),
            New ListItem(My.Resources.Resources.TxtChiffreDAffaireDeLaJournee, SupportedInfos.CAJour),
            New ListItem(My.Resources.Resources.TxtModeleDuMoisStatsVentes, SupportedInfos.ModeleMois),
            New ListItem(My.Resources.Resources.TxtModeleDeLaSemaineStatsVentes, SupportedInfos.ModeleSemaine),
            New ListItem(My.Resources.Resources.TxtVendeurDeLaSemaineStatsVentes, SupportedInfos.VendeurSemaine),
            New ListItem(My.Resources.Resources.TxtChiffreDAffaireDuMoisStatsVentes, SupportedInfos.CAMois)
        }

        Using frm As New frmPanelConfig(LstInfo, LstCols, lstInfoPanel, panelNumber)
            frm.InfoList = panelOptions.m_InfoList
            frm.LeftPanel = panelOptions.m_PanelLeft
            frm.RightPanel = panelOptions.m_PanelRight
            frm.HideTracePanel = panelOptions.m_hideTrace
            frm.HideLowerPanels = panelOptions.m_hideLowerPanels
            If (frm.ShowDialog() = DialogResult.OK) Then
                panelOptions.m_InfoList = frm.InfoList
                panelOptions.m_PanelLeft = frm.LeftPanel
                panelOptions.m_PanelRight = frm.RightPanel
                panelOptions.m_hideTrace = frm.HideTracePanel
                panelOptions.m_hideLowerPanels = frm.HideLowerPanels
                SavePanelOptions()
                RefreshPanels()
            End If
        End Using
        LstInfo.Clear()
        LstCols.Clear()
        lstInfoPanel.Clear()
    End Sub
#End Region
    ''' <summary>
    ''' Creates the four position handlers and the six info definitions, then loads the saved
    ''' preferences and displays them; the registrations must come first.
    ''' </summary>
    Private Sub InitPanels()
        panelList.Add(PanelPosition.TopRight, New cPanelHandler(pnlTopRight, workerPanelRight))
        panelList.Add(PanelPosition.TopLeft, New cPanelHandler(pnlTopLeft, workerPanelLeft))
        panelList.Add(PanelPosition.BottomRight, New cPanelHandler(pnlDownRight, workerInfo))
        panelList.Add(PanelPosition.BottomLeft, New cPanelHandler(pnlDownLeft, workerTraces))

        infoList.Add(SupportedInfos.nbrVentesJour, New cInfoData(My.Resources.Resources.TxtNbrVentesDuJour, "g", 0))
        infoList.Add(SupportedInfos.CAJour, New cInfoData(My.Resources.Resources.TxtCADeLaJournee, "", 0))
        infoList.Add(SupportedInfos.ModeleMois, New cInfoData(My.Resources.Resources.TxtModeleDuMois, "", 3))
        infoList.Add(SupportedInfos.ModeleSemaine, New cInfoData(My.Resources.Resources.TxtModeleDeLaSemaine, "", 3))
        infoList.Add(SupportedInfos.VendeurSemaine, New cInfoData(My.Resources.Resources.TxtVendeurDeLaSemaine, "", 3))
        infoList.Add(SupportedInfos.CAMois, New cInfoData(My.Resources.Resources.TxtCADuMois, "c", 3))
        'Recharge les préférences d'affichage
        LoadPanelOptions()
        RefreshPanels()
    End Sub
    ''' <summary>
    ''' Returns True when any position other than skipPos currently shows query, e.g. TopLeft
    ''' showing StockFourn with skipPos TopRight gives True.
    ''' </summary>
    Private Function QueryIsRunning(query As SupportedQueries, skipPos As PanelPosition) As Boolean
        For Each pos As PanelPosition In panelList.Keys
            If (panelList(pos).CurrentQuery = query AndAlso pos <> skipPos) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the first handler in enumeration order whose CurrentQuery matches, or Nothing when
    ''' no panel shows that query.
    ''' </summary>
    Private Function GetPanel(query As SupportedQueries) As cPanelHandler
        For Each pnl As cPanelHandler In panelList.Values
            If pnl.CurrentQuery = query Then
                Return pnl
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Only the two top panels count, and a CurrentQuery of 0 is taken as no query.
    ''' </summary>
    Private Function HasPanelDisplayed() As Boolean
        Return (panelList(PanelPosition.TopLeft).CurrentQuery <> 0) OrElse (panelList(PanelPosition.TopRight).CurrentQuery <> 0)
    End Function
    ''' <summary>
    ''' Resets lastPanelError, then checks access rights again, so a saved choice the current user
    ''' may no longer see displays nothing. A refused or unknown query leaves the panel as it was.
    ''' </summary>
    Private Sub DisplayPanel(pos As PanelPosition, query As SupportedQueries)
        lastPanelError = ""
        Select Case query
            Case SupportedQueries.StockFourn
                If Not gAdminOptMgr.HasRight(PosteAccess.PasStatsFournStocks) Then
                    DisplayStockFourn(pos)
                End If
            Case SupportedQueries.StatVenteModMois
                DisplayStatVenteModMois(pos)
            Case SupportedQueries.CaisseTBGraph
                If gAccessRights.HasAccess(UserAccess.StatsCaisse) Or gAccessRights.HasAccess(UserAccess.StatsCaisseFiliale) Then
                    DisplayCaisseTBGraph(pos)
                End If
            Case SupportedQueries.CaisseTBGrid
                If gAccessRights.HasAccess(UserAccess.StatsCaisse) Or gAccessRights.HasAccess(UserAccess.StatsCaisseFiliale) Then
                    DisplayCaisseTBGrid(pos)
                End If
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Only StockFourn and StatVenteModMois have a completion step here; the cash dashboard queries
    ''' match no case.
    ''' </summary>
    Private Sub CompleteDisplayPanel(pnl As cPanelHandler)
        Select Case pnl.CurrentQuery
            Case SupportedQueries.StockFourn
                CompleteDisplayStockFourn(pnl)
            Case SupportedQueries.StatVenteModMois
                CompleteDisplayStatVenteModMois(pnl)
        End Select
    End Sub
    ''' <summary>
    ''' A top panel set to None is cleared, and any other setting is displayed. The lower row is
    ''' then either collapsed or given its timers and reloaded.
    ''' </summary>
    Private Sub RefreshPanels()

        If panelOptions.m_PanelLeft = SupportedQueries.None Then
            panelList(PanelPosition.TopLeft).Clear()
        Else
            DisplayPanel(PanelPosition.TopLeft, panelOptions.m_PanelLeft)
        End If
        If panelOptions.m_PanelRight = SupportedQueries.None Then
            panelList(PanelPosition.TopRight).Clear()
        Else
            DisplayPanel(PanelPosition.TopRight, panelOptions.m_PanelRight)
        End If
        'Affiche le logo si necessaire
        DisplayBackgroundLogo()

        If panelOptions.m_hideLowerPanels Then
            panelList(PanelPosition.BottomLeft).Clear()
            panelList(PanelPosition.BottomRight).Clear()
            ' A row height of 0 collapses the lower row; the else branch restores it to 84, and
            ' the tooltips are emptied while the lists are out of sight.
            TableLayoutPanel1.RowStyles(1).Height = 0
            tTip.SetToolTip(lstInfos, "")
            tTip.SetToolTip(lstEvents, "")
        Else
            panelList(PanelPosition.BottomRight).SetTimer(timerInfoPanel, refreshTimout)

            ' The same condition is passed to RefreshTraces below, so the trace timer and the
            ' trace loading always agree on whether traces are hidden.
            If panelOptions.m_hideTrace OrElse gAdminOptMgr.HasRight(PosteAccess.PasStatsFournStocks) Then
                'Si on veut masquer la section trace ou que le poste ne supporte pas l'admin => 
                panelList(PanelPosition.BottomLeft).Clear()
            Else
                panelList(PanelPosition.BottomLeft).SetTimer(traceInfoPanel, refreshTimout)
            End If

            'Récupère les infos du panel
            RefreshInfoList(panelOptions.m_InfoList)
            'Récupère les traces du panel
            RefreshTraces(panelOptions.m_hideTrace OrElse gAdminOptMgr.HasRight(PosteAccess.PasStatsFournStocks))
            TableLayoutPanel1.RowStyles(1).Height = 84

        End If
    End Sub

    ''' <summary>
    ''' The saved string is pipe-separated, and the loop converts each piece to SupportedInfos, so
    ''' the pieces must be numeric enum values; order is kept and duplicates are shown twice. An
    ''' empty string leaves the list empty, but the worker still runs and blanks the grid.
    ''' </summary>
    Private Sub RefreshInfoList(strInfoList As String)
        displayInfoList.Clear()
        If strInfoList.Length <> 0 Then
            Dim lstInfo() As String = strInfoList.Split("|")
            For Each inf As SupportedInfos In lstInfo
                displayInfoList.Add(inf)
            Next
        End If
        ' Unlike DoRefreshWorkerInfo, this path does not wait for a transaction to finish; it only
        ' skips the run if the worker is already busy.
        If Not (workerInfo.IsBusy) Then
            workerInfo.RunWorkerAsync()
        End If
    End Sub
    Private Sub timerInfoPanel_Tick(sender As System.Object, e As System.EventArgs) Handles timerInfoPanel.Tick
        DoRefreshWorkerInfo()
    End Sub
    ''' <summary>
    ''' Skips a tick while a fill is running or gTxMgr reports a transaction in progress; the next
    ''' tick tries again.
    ''' </summary>
    Private Sub DoRefreshWorkerInfo()
        If Not (workerInfo.IsBusy) AndAlso Not (gTxMgr.HasTransactionInProgress) Then
            workerInfo.RunWorkerAsync()
        End If
    End Sub
    ''' <summary>
    ''' Invoke blocks the worker until ProcessInfoPanel returns, so IsBusy stays true for the whole
    ''' fill and the IsBusy checks prevent overlapping fills.
    ''' </summary>
    Private Sub workerInfo_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles workerInfo.DoWork
        ' The grid and the info list belong to the UI thread, so the panel is filled there.
        Me.Invoke(New MethodInvoker(AddressOf ProcessInfoPanel))
    End Sub
    ''' <summary>
    ''' Blanks the grid content and lays out each selected info as a label and value pair. Entries
    ''' with dataCol 0 fill columns 0 and 1, and all others fill columns 3 and 4, each side taking
    ''' at most four rows; further entries are dropped.
    ''' </summary>
    Private Sub ProcessInfoPanel()
        lstInfos.BeginUpdate()
        lstInfos.Clear(ClearFlags.Content)
        For Each info As SupportedInfos In displayInfoList
            ' dataType becomes the format specifier: with "c" the pattern is "{0:c}" and a value
            ' of 1234.5 is shown in the current culture's currency format, while an empty dataType
            ' gives "{0:}", the value's default text.
            Dim formatedValue As String = String.Format("{0:" + infoList(info).dataType + "}", GetInfo(info))
            ' Declared inside the loop without an initializer, i and j keep their values across
            ' iterations in Visual Basic and act as row counters for the left and right sides.
            Dim i, j As Integer
            If infoList(info).dataCol = 0 Then
                If i < 4 Then
                    lstInfos(i, 0) = infoList(info).labelText
                    lstInfos(i, 1) = formatedValue
                    i = i + 1
                End If
            Else
                If j < 4 Then
                    lstInfos(j, 3) = infoList(info).labelText
                    lstInfos(j, 4) = formatedValue
                    j = j + 1
                End If
            End If
        Next
        ' Putting spaces in column 2 gives AutoSizeCols some content to size, so that column stays
        ' a visible gap between the two sides.
        lstInfos(0, 2) = "   "
        lstInfos.EndUpdate()
        lstInfos.AutoSizeCols()
    End Sub
#End Region


#End Region

End Class
