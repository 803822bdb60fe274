Imports Syvoza.slConnect
Imports Syvoza.slTools

''' <summary>
''' Base of the statistics screens of the back office: a search over a period (ucDateSel) and the
''' stores chosen in the selector (the user's FilterMag rows), made by one stored procedure whose
''' result columns are the grid's columns in order. Each screen gives its columns (Columns), its
''' procedure (ProcName) and the parameters it adds (AddParams); printing and exports are those of
''' frmBaseGrid, the chart (custom menu "Graphique") draws GraphValueCol against GraphLabelCol.
''' </summary>
Public Class frmStatBase

    Protected typeStat As slCommun.defs.TypeStatEnum = slCommun.defs.TypeStatEnum.STAT_VENTE
    ''' <summary>Parameters of the search, read on the UI thread before the fill thread starts.</summary>
    Protected searchParams As New List(Of KeyValuePair(Of String, Object))

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ucDateSel.InitValues(New Date(Today.Year, Today.Month, 1), Today)
        ShowOptions(False, False, False, False)
    End Sub

    ''' <summary>Opens the screen on purchases or sales (the statistics commands pass the mode).</summary>
    Public Overloads Function ShowDialog(ByVal mode As slCommun.defs.TypeStatEnum) As DialogResult
        typeStat = mode
        Return Me.ShowDialog()
    End Function

    Protected Sub ShowOptions(ByVal showOption As Boolean, ByVal showFiltre As Boolean, ByVal showNombre As Boolean, ByVal showAction As Boolean)
        lblOption.Visible = showOption : cbOption.Visible = showOption
        lblFiltre.Visible = showFiltre : cbFiltre.Visible = showFiltre
        lblNombre.Visible = showNombre : nudNombre.Visible = showNombre
        btAction.Visible = showAction
    End Sub

    Protected Sub SetList(ByVal cb As ComboBox, ByVal items As IEnumerable(Of ListItem))
        cb.DisplayMember = "Value"
        cb.ValueMember = "ID"
        cb.DataSource = items.ToList()
    End Sub

    ''' <summary>"Tous" then the rows (id, label) of a query.</summary>
    Protected Function ListWithAll(ByVal sql As String) As List(Of ListItem)
        Dim l As New List(Of ListItem) From {New ListItem("(Tous)", 0)}
        l.AddRange(SqlUtils.GetListOfListItemFromDB(sql))
        Return l
    End Function

    Protected Function SelectedId(ByVal cb As ComboBox) As Integer
        If cb.SelectedValue Is Nothing Then Return 0
        Return CInt(cb.SelectedValue)
    End Function

#Region "À définir par chaque écran"
    Protected Overridable Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc)
    End Function

    Protected Overridable ReadOnly Property ProcName As String
        Get
            Return ""
        End Get
    End Property

    Protected Overridable Sub AddParams(ByVal params As List(Of KeyValuePair(Of String, Object)))
    End Sub

    Protected Overridable ReadOnly Property GraphLabelCol As Integer
        Get
            Return -1
        End Get
    End Property

    Protected Overridable ReadOnly Property GraphValueCol As Integer
        Get
            Return -1
        End Get
    End Property
#End Region

    Protected Shared Function Col(ByVal caption As String, ByVal type As cGridColDesc.gridColType, Optional ByVal total As Boolean = False) As cGridColDesc
        Return New cGridColDesc(caption, type) With {.HasTotal = total}
    End Function

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        ColList = Columns()
        printOptions.docTitle = Me.Text
    End Sub

    Protected Overrides Sub PostInitializeDialog()
        MyBase.PostInitializeDialog()
        If GraphValueCol >= 0 Then AddCustomMenu(1, "Graphique")
    End Sub

    Protected Overrides Function PreProcessSearch() As Boolean
        searchParams = New List(Of KeyValuePair(Of String, Object)) From {
            New KeyValuePair(Of String, Object)("user", slConnect.defs.gDBConfigMgr.userId),
            New KeyValuePair(Of String, Object)("datedebut", ucDateSel.StartDate()),
            New KeyValuePair(Of String, Object)("datefin", ucDateSel.EndDate())}
        AddParams(searchParams)
        Return MyBase.PreProcessSearch()
    End Function

    ''' <summary>Runs the screen's procedure with the search parameters and returns its rows.</summary>
    Protected Function ReadProc(ByVal name As String, ByVal params As IEnumerable(Of KeyValuePair(Of String, Object))) As DataTable
        Dim dt As New DataTable
        Using pr As New cProcExec(name)
            For Each p As KeyValuePair(Of String, Object) In params
                pr.AddParam(p.Key, If(p.Value, DBNull.Value))
            Next
            Using rd As SqlClient.SqlDataReader = pr.ExecReader()
                dt.Load(rd)
            End Using
        End Using
        Return dt
    End Function

    Protected Overrides Function FillGrid() As Integer
        BeginDatabaseSearch()
        Dim dt As DataTable = ReadProc(ProcName, searchParams)
        EndDatabaseSearch()
        For Each dr As DataRow In dt.Rows
            Dim r As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add()
            For c As Integer = 0 To Math.Min(dt.Columns.Count, fgResult.Cols.Count) - 1
                If Not IsDBNull(dr(c)) Then r(c) = dr(c)
            Next
        Next
        Return dt.Rows.Count
    End Function

    ''' <summary>The chart of the result: one bar per data row.</summary>
    Protected Overrides Sub HandleCustomMenu1()
        Dim labels As New List(Of String)
        Dim values As New List(Of Double)
        For r As Integer = fgResult.Rows.Fixed To fgResult.Rows.Count - 1
            If fgResult.Rows(r).IsNode Then Continue For
            labels.Add(CStr(fgResult(r, GraphLabelCol)))
            values.Add(If(fgResult(r, GraphValueCol) Is Nothing, 0, CDbl(fgResult(r, GraphValueCol))))
        Next
        Using frm As New frmGraph
            frm.SetTitle(Me.Text)
            frm.SetData(labels.ToArray(), values.ToArray(), 0)
            frm.SetAxesText("", fgResult.Cols(GraphValueCol).Caption)
            frm.ShowDialog(CStr(Nothing))
        End Using
    End Sub

    Protected Overrides Sub PrepareHeaders()
        SetDefaultHeaderTable(ucDateSel)
    End Sub

    Private Sub ucDateSel_ValueChanged(sender As Object, e As EventArgs) Handles ucDateSel.ValueChanged
        ' Shown results no longer match a changed period.
        EnableActionButtons(False)
    End Sub

End Class
