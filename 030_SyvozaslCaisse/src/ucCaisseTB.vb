Imports System.Data.SqlClient
Imports Syvoza.slCommun

''' <summary>
''' Till dashboard panel of the back office (001 frmDetail top panels), as a grid: the registers of
''' the day in the stores this workstation sees, per store, with the figures of frmCaisseTB
''' (tickets, sales, objective). The panel's timer calls RefreshData.
''' </summary>
Public Class ucCaisseTBGrid
    Inherits ucBasePanelControl

    Private WithEvents grid As New DataGridView With {.Name = "grid", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                                      .ReadOnly = True, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                                                      .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .BorderStyle = BorderStyle.None, .TabIndex = 1}
    Private lblTitre As New Label With {.Name = "lblTitre", .Dock = DockStyle.Top, .Height = 22, .TextAlign = ContentAlignment.MiddleCenter,
                                        .Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Bold), .Text = "Tableau de bord des caisses", .TabIndex = 0}

    Public Sub New()
        Controls.Add(grid)
        Controls.Add(lblTitre)
    End Sub

    ''' <summary>Colours the panel and the empty area of the grid (the caller's panel colour).</summary>
    Public Sub SetBackColor(ByVal c As Color)
        BackColor = c
        grid.BackgroundColor = c
    End Sub

    Public Overrides Sub RefreshData()
        Try
            grid.DataSource = LoadDay(Today)
            lblTitre.Text = String.Format("Tableau de bord des caisses du {0:d} ({1:T})", Today, Now)
            lblTitre.ForeColor = ForeColor
            If grid.Columns.Contains("Ventes") Then grid.Columns("Ventes").DefaultCellStyle.Format = "c"
            If grid.Columns.Contains("Objectif") Then grid.Columns("Objectif").DefaultCellStyle.Format = "c"
        Catch ex As Exception
            ' A panel never stops the main window: the error stays in the title until the next tick.
            lblTitre.Text = "Erreur : " & ex.Message
            lblTitre.ForeColor = Color.Red
        End Try
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        RefreshData()
    End Sub

    ''' <summary>
    ''' One row per store of the workstation (magView) with a register opened on that day: Magasin,
    ''' Tickets, Ventes (sum of the tickets, cancelled ones left out), Objectif (the store's objective of the day, 0 without one).
    ''' </summary>
    Friend Shared Function LoadDay(ByVal day As Date) As DataTable
        Const sql As String = "SELECT f.raison_sociale AS Magasin, COUNT(t.id) AS Tickets, ISNULL(SUM(t.montant), 0) AS Ventes, " &
                              "ISNULL((SELECT SUM(o.montant) FROM dbo.Objectif o WHERE o.idMag = c.idMag AND o.[date] = @jour), 0) AS Objectif " &
                              "FROM dbo.Caisse c LEFT JOIN dbo.Ticket t ON t.idCaisse = c.id AND (ISNULL(t.optionTicket, 0) & @annule) = 0 LEFT JOIN dbo.FournMag f ON f.id = c.idMag " &
                              "WHERE c.[date] >= @jour AND c.[date] < @lendemain AND c.idMag IN (SELECT idMag FROM dbo.magView WHERE idPoste = @idPoste) " &
                              "GROUP BY c.idMag, f.raison_sociale ORDER BY f.raison_sociale"
        Dim t As New DataTable("CaisseTB")
        Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            Using da As New SqlDataAdapter(sql, cx)
                da.SelectCommand.Parameters.AddWithValue("@jour", day.Date)
                da.SelectCommand.Parameters.AddWithValue("@lendemain", day.Date.AddDays(1))
                da.SelectCommand.Parameters.AddWithValue("@idPoste", slBase.defs.MyPoste.PosteId)
                da.SelectCommand.Parameters.AddWithValue("@annule", CInt(TicketOptions.Annule))
                da.Fill(t)
            End Using
        End Using
        Return t
    End Function

End Class

''' <summary>
''' Till dashboard panel as a chart: the day's sales and objective per store (same rows as
''' ucCaisseTBGrid). RefreshData rebuilds the chart from a fresh read.
''' </summary>
Public Class ucCaisseTBGraph
    Inherits ucBasePanelControl

    Private graph As ucGraph
    Private lblErreur As New Label With {.Name = "lblErreur", .Dock = DockStyle.Fill, .ForeColor = Color.Red, .TextAlign = ContentAlignment.MiddleCenter, .Visible = False}

    Public Sub New()
        Controls.Add(lblErreur)
    End Sub

    Public Overrides Sub RefreshData()
        Dim dv As DataView
        Try
            dv = ucCaisseTBGrid.LoadDay(Today).DefaultView
        Catch ex As Exception
            lblErreur.Text = "Erreur : " & ex.Message
            lblErreur.Visible = True
            Exit Sub
        End Try
        lblErreur.Visible = False

        ' A new chart each time: the bindings of the old one are dropped with it.
        Dim g As New ucGraph With {.Dock = DockStyle.Fill, .BackColor = BackColor}
        g.NoHeaderBackground()
        g.SetTitle(String.Format("Caisses du {0:d}", Today))
        g.SetAxesText("Magasins", "Montant")
        If dv.Count > 0 Then
            g.BindSeries(dv, "Ventes", 0, "Magasin")
            g.BindSeries(dv, "Objectif", 1)
            g.SetAxisYFormat("c")
            g.SetLegendText(New String() {"Ventes", "Objectif"})
            g.ShowLegend()
            g.RotateAxisX()
        End If
        SuspendLayout()
        If graph IsNot Nothing Then
            Controls.Remove(graph)
            graph.Dispose()
        End If
        graph = g
        graph.ContextMenuStrip = ContextMenuStrip
        Controls.Add(graph)
        ResumeLayout()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        RefreshData()
    End Sub

End Class
