' Lets the user fill the corner panels of the detail form with query-driven displays chosen from
' context menus. Each menu handler asks ValidateControl for a target PanelPosition. Unless that is
' None, the handler passes a SupportedQueries value to DisplayPanel, or clears or refreshes that
' panel. A cPanelHandler per position in panelList owns the hosted control, its DataView, the
' current query, a background worker and an optional timer. EndWorkerPanelProcessing then turns
' the DataView left on the handler into an error message, a no-data label or the finished display.
#Region "Imports"

Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Sizer
Imports System.ComponentModel
Imports slReport.DBLoadReport
Imports System.Threading
Imports Syvoza.slCommun
Imports Syvoza.slCommun.frmMain

#End Region

Partial Public Class frmDetail
    Inherits frmMain

    Private Enum QATAvailableElems
        Separator
        Operations
        Options
        Help
        TeamViewer
        StockConsult
        CaisseRech
        CaisseTB
        ReadMail
        SendMail
    End Enum

    ''' <summary>
    ''' None is the value the menu handlers test for before acting on a panel.
    ''' </summary>
    Private Enum PanelPosition
        None
        TopRight
        TopLeft
        BottomRight
        BottomLeft
    End Enum

    Private Enum SupportedInfos
        nbrVentesJour
        CAJour
        ModeleMois
        ModeleSemaine
        VendeurSemaine
        CAMois
    End Enum

    ''' <summary>
    ''' None is the state Clear resets a handler to. CaisseTBGraph and CaisseTBGrid are the two
    ''' queries that cMnuRefresh_Click refreshes in place instead of rerunning.
    ''' </summary>
    Public Enum SupportedQueries
        None
        StockFourn
        StatVenteModMois
        CaisseTBGraph
        CaisseTBGrid
    End Enum

    Public Structure panelOpt
        Public m_PanelRight As Integer
        Public m_PanelLeft As Integer
        Public m_InfoList As String
        Public m_hideTrace As Boolean
        Public m_hideLowerPanels As Boolean
    End Structure

#Region "Panel utility functions"

    '***************************************************************************************************************************
    '***************************************************************************************************************************
    ' Classe regroupant les différentes données d'une info
    Private Class cInfoData
        Public labelText As String
        Public dataType As String
        Public dataCol As Integer

        Public Sub New(ByVal label As String, ByVal dataT As String, ByVal col As Integer)
            labelText = label
            dataType = dataT
            dataCol = col
        End Sub

    End Class

    '***************************************************************************************************************************
    '***************************************************************************************************************************
    ' Classe regroupant les différentes données d'un panel
    Private Class cPanelHandler
        ''' <summary>
        ''' Per-panel state: the hosting Panel, the control shown in it, the DataView produced for
        ''' it, and the query that produced it.
        ''' </summary>
        Private thePanel As Panel
        Private WithEvents thePanelControl As ucBasePanelControl
        Private theDv As DataView
        Private theQuery As SupportedQueries = SupportedQueries.None
        Private theWorker As BackgroundWorker
        Private theTimer As System.Windows.Forms.Timer
        ''' <summary>
        ''' A single label per handler, reused by both DisplayNoData and DisplayError, so only one
        ''' message is shown at a time.
        ''' </summary>
        Private errorLabel As Label = New Label


        Public Sub New(ByVal aPanel As Panel, ByVal aWorker As BackgroundWorker)
            thePanel = aPanel
            theWorker = aWorker
            errorLabel.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            errorLabel.ForeColor = Color.Red
            ' Docked to fill and centred, so the message occupies the whole panel area.
            errorLabel.Dock = DockStyle.Fill
            errorLabel.TextAlign = ContentAlignment.MiddleCenter

        End Sub

        Public Property CurrentDV() As DataView
            Get
                Return theDv
            End Get
            Set(ByVal value As DataView)
                theDv = value
            End Set
        End Property

        Public Property CurrentQuery() As SupportedQueries
            Get
                Return theQuery
            End Get
            Set(ByVal value As SupportedQueries)
                theQuery = value
            End Set
        End Property

        ''' <summary>
        ''' The query travels as the worker's argument, readable in its DoWork handler. Starting a
        ''' worker that is still running throws, so IsBusy can be checked first.
        ''' </summary>
        Public Sub StartWorker(ByVal query As SupportedQueries)
            theWorker.RunWorkerAsync(query)
        End Sub

        Public Sub StartWorker()
            theWorker.RunWorkerAsync()
        End Sub

        Public Function IsBusy() As Boolean
            ' A handler built without a worker reports not busy instead of failing.
            If Not theWorker Is Nothing AndAlso theWorker.IsBusy Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The DataView is disposed and cleared after the control is added, so the control must
        ''' already hold what it needs. CurrentDV is Nothing afterwards, even when aPanelControl is
        ''' Nothing and nothing is added.
        ''' </summary>
        Public Sub DisplayPanelControl(ByVal aPanelControl As ucBasePanelControl)
            thePanelControl = aPanelControl
            If Not thePanelControl Is Nothing Then
                thePanel.Controls.Add(thePanelControl)
            End If
            If Not theDv Is Nothing Then
                theDv.Dispose()
                theDv = Nothing
            End If
        End Sub

        Public Sub DisplayNoData()
            errorLabel.Text = My.Resources.TxtAucuneDonneeDisponible
            thePanel.Controls.Add(errorLabel)
        End Sub

        Public Sub DisplayError(ByVal errorStr As String)
            ' The resource format receives a line break as its first argument and the error text
            ' as its second.
            errorLabel.Text = String.Format(My.Resources.TxtErreurDExecution01, vbNewLine, errorStr)
            thePanel.Controls.Add(errorLabel)
        End Sub

        Public Sub RefreshPanelControl()
            If Not thePanelControl Is Nothing Then
                thePanelControl.RefreshData()
            End If
        End Sub

        ''' <summary>
        ''' interval is in seconds, for example 30 gives 30000 ms. The timer starts at once and is
        ''' kept so Clear can stop it.
        ''' </summary>
        Public Sub SetTimer(ByVal aTimer As System.Windows.Forms.Timer, ByVal interval As Integer)
            theTimer = aTimer
            theTimer.Interval = interval * 1000
            theTimer.Start()
        End Sub

        ''' <summary>
        ''' Returns the panel to an empty state: the hosted control is removed and disposed, the
        ''' timer stopped and released, and the message label removed. The worker and CurrentDV are
        ''' left as they are.
        ''' </summary>
        Public Sub Clear()

            If Not thePanelControl Is Nothing Then
                thePanel.Controls.Remove(thePanelControl)
                thePanelControl.Dispose()
                thePanelControl = Nothing
            End If
            If Not theTimer Is Nothing Then
                theTimer.Stop()
                theTimer = Nothing
            End If
            If thePanel.Controls.Contains(errorLabel) Then
                thePanel.Controls.Remove(errorLabel)
            End If
            ' Resetting to None means a later refresh passes None to DisplayPanel.
            theQuery = SupportedQueries.None
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Chooses the outcome from the handler's DataView. Nothing is shown with the text held in
    ''' lastPanelError, a view with zero rows gets the no-data label, and any rows go to
    ''' CompleteDisplayPanel.
    ''' </summary>
    Private Sub EndWorkerPanelProcessing(ByVal pos As PanelPosition)

        Dim curPan As cPanelHandler
        curPan = panelList(pos)
        If curPan.CurrentDV Is Nothing Then
            curPan.DisplayError(lastPanelError)
        ElseIf curPan.CurrentDV.Count = 0 Then
            curPan.DisplayNoData()
        Else
            CompleteDisplayPanel(curPan)
        End If

    End Sub


    Private Sub cMnuTBCaissesGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuTBCaissesGraph.Click
        ' Validation des données
        Dim panValue As PanelPosition
        panValue = ValidateControl()


        ' ValidateControl returning None means no panel was targeted, so the click does nothing.
        If panValue <> PanelPosition.None Then
            DisplayPanel(panValue, SupportedQueries.CaisseTBGraph)
        End If
    End Sub

    Private Sub cMnuTBCaissesGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuTBCaissesGrid.Click
        ' Validation des données
        Dim panValue As PanelPosition
        panValue = ValidateControl()


        If panValue <> PanelPosition.None Then
            DisplayPanel(panValue, SupportedQueries.CaisseTBGrid)
        End If
    End Sub

    Private Sub cMnuRepartStockFourn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuRepartStockFourn.Click
        ' Validation des données
        Dim panValue As PanelPosition
        panValue = ValidateControl()


        If panValue <> PanelPosition.None Then
            DisplayPanel(panValue, SupportedQueries.StockFourn)
        End If
    End Sub

    Private Sub cMnuStatVenteModMois_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuStatVenteModMois.Click
        ' Validation des données
        Dim panValue As PanelPosition
        panValue = ValidateControl()


        If panValue <> PanelPosition.None Then
            DisplayPanel(panValue, SupportedQueries.StatVenteModMois)
        End If
    End Sub

    Private Sub cMnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuDelete.Click
        Dim panValue As PanelPosition

        panValue = ValidateControl()

        If panValue <> PanelPosition.None Then
            ' After the panel is emptied, the background logo is redrawn.
            panelList(panValue).Clear()
            DisplayBackgroundLogo()
        End If
    End Sub

    Private Sub cMnuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuRefresh.Click
        Dim panValue As PanelPosition

        panValue = ValidateControl()

        If panValue <> PanelPosition.None Then
            Dim currentQuery As SupportedQueries = panelList(panValue).CurrentQuery
            ' Dashboard queries ask the existing control to reload its own data. Every other
            ' stored query, None included, is rerun through DisplayPanel, which rebuilds the
            ' display.
            If currentQuery = SupportedQueries.CaisseTBGraph OrElse currentQuery = SupportedQueries.CaisseTBGrid Then
                panelList(panValue).RefreshPanelControl()
            Else
                DisplayPanel(panValue, panelList(panValue).CurrentQuery)
            End If
        End If
    End Sub

    Private Sub cMnuConfigGraphs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConfigTopPanels.Click
        DisplayPanelOptions(0)
    End Sub

    Private Sub cMnuRefreshInfos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuRefreshInfos.Click
        ' Info refresh runs before the trace refresh.
        DoRefreshWorkerInfo()
        DoRefreshWorkerTraces()
    End Sub

    Private Sub cMnuConfigInfos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuConfigInfos.Click
        DisplayPanelOptions(2)
    End Sub

End Class
