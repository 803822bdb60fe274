Imports System.Data.SqlClient

''' <summary>
''' Common frame of the till's search and list screens: a period (optional), a grid filled by
''' the screen's query, Rechercher / Valider / Fermer.
''' </summary>
Public Class frmCaisseListe
    Inherits Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below, and those of derived screens, bind to these
    ''' controls.
    ''' </summary>
    Protected WithEvents pnlFiltre As New Panel With {.Name = "pnlFiltre", .Dock = DockStyle.Top, .Height = 40}
    Protected lblDu As New Label With {.Text = "Du :", .Location = New Point(10, 12), .Size = New Size(30, 20)}
    Protected WithEvents dtDebut As New DateTimePicker With {.Name = "dtDebut", .Location = New Point(42, 9), .Size = New Size(130, 22), .Format = DateTimePickerFormat.Short, .TabIndex = 0}
    Protected lblAu As New Label With {.Text = "Au :", .Location = New Point(185, 12), .Size = New Size(30, 20)}
    Protected WithEvents dtFin As New DateTimePicker With {.Name = "dtFin", .Location = New Point(217, 9), .Size = New Size(130, 22), .Format = DateTimePickerFormat.Short, .TabIndex = 1}
    Protected WithEvents btRechercher As New Button With {.Name = "btRechercher", .Text = "Rechercher", .Location = New Point(360, 7), .Size = New Size(100, 26), .TabIndex = 2}
    Protected WithEvents grid As New DataGridView With {.Name = "grid", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ReadOnly = True, .RowHeadersVisible = False,
                                                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .TabIndex = 3}
    Protected pnlBoutons As New Panel With {.Name = "pnlBoutons", .Dock = DockStyle.Bottom, .Height = 44}
    Protected WithEvents btValider As New Button With {.Name = "btValider", .Text = "Valider", .Size = New Size(100, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .TabIndex = 4, .Visible = False}
    Protected WithEvents btFermer As New Button With {.Name = "btFermer", .Text = "Fermer", .Size = New Size(100, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .TabIndex = 5, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.New("", False)
    End Sub

    ''' <summary>
    ''' withPeriod only shows or hides the filter panel. Derived screens may fill that panel with
    ''' their own controls.
    ''' </summary>
    Protected Sub New(ByVal title As String, ByVal withPeriod As Boolean)
        Text = title
        ClientSize = New Size(760, 480)
        StartPosition = FormStartPosition.CenterParent
        pnlFiltre.Controls.AddRange(New Control() {lblDu, dtDebut, lblAu, dtFin, btRechercher})
        pnlFiltre.Visible = withPeriod
        ' The buttons are anchored to the right of the panel: placed in it at its docked width.
        pnlBoutons.Width = ClientSize.Width
        ' With a client width of 760, Valider sits at x 540 and Fermer at x 650, leaving 10 pixels
        ' between the two 100-pixel buttons.
        btValider.Location = New Point(ClientSize.Width - 220, 7)
        btFermer.Location = New Point(ClientSize.Width - 110, 7)
        pnlBoutons.Controls.AddRange(New Control() {btValider, btFermer})
        ' Docking is laid out from the last control added to the first. The button and filter
        ' panels take the bottom and the top, then the grid, added first, fills what is left
        ' instead of lying under them.
        Controls.Add(grid)
        Controls.Add(pnlFiltre)
        Controls.Add(pnlBoutons)
        CancelButton = btFermer
        ' The default period is the last 30 days, up to today.
        dtDebut.Value = Now.Date.AddDays(-30)
        dtFin.Value = Now.Date
    End Sub

    ''' <summary>The rows the screen lists (overridden by each screen).</summary>
    Protected Overridable Function LoadData() As DataTable
        ' Empty table for a screen that does not override it.
        Return New DataTable
    End Function

    Public Sub RefreshData()
        ' Each call binds a new table, and the grid's columns take the names given by the query's
        ' aliases.
        grid.DataSource = LoadData()
    End Sub

    ''' <summary>The rows listed (after Load or RefreshData).</summary>
    Public ReadOnly Property Rows As DataTable
        Get
            ' Nothing until a DataTable has been bound.
            Return TryCast(grid.DataSource, DataTable)
        End Get
    End Property

    Public Property DateDebut As Date
        Get
            ' Time of day is dropped, so queries compare whole days.
            Return dtDebut.Value.Date
        End Get
        Set(value As Date)
            dtDebut.Value = value
        End Set
    End Property

    Public Property DateFin As Date
        Get
            Return dtFin.Value.Date
        End Get
        Set(value As Date)
            dtFin.Value = value
        End Set
    End Property

    ''' <summary>Runs a query with parameters given as name, value, name, value...</summary>
    Protected Shared Function Query(ByVal sql As String, ParamArray params() As Object) As DataTable
        Dim t As New DataTable
        Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            Using da As New SqlDataAdapter(sql, cx)
                ' Parameters are read as pairs. ("@a", 1, "@b", Nothing) gives @a = 1 and @b =
                ' DBNull; a trailing name with no value is ignored.
                For i As Integer = 0 To params.Length - 2 Step 2
                    da.SelectCommand.Parameters.AddWithValue(CStr(params(i)), If(params(i + 1), DBNull.Value))
                Next
                da.Fill(t)
            End Using
        End Using
        Return t
    End Function

    ''' <summary>
    ''' Same parameter pairs as Query; returns the number of rows affected.
    ''' </summary>
    Protected Shared Function Exec(ByVal sql As String, ParamArray params() As Object) As Integer
        Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            Using cmd As New SqlCommand(sql, cx)
                For i As Integer = 0 To params.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(CStr(params(i)), If(params(i + 1), DBNull.Value))
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Protected ReadOnly Property SelectedRow As DataRow
        Get
            ' Nothing when no row is current or none is bound, or when the current grid row is
            ' past the table's rows.
            If grid.CurrentRow Is Nothing OrElse Rows Is Nothing OrElse grid.CurrentRow.Index >= Rows.Rows.Count Then Return Nothing
            Return CType(grid.CurrentRow.DataBoundItem, DataRowView).Row
        End Get
    End Property

    ''' <summary>
    ''' An error on the first load is shown as a message and the form still opens with an empty
    ''' grid. Rechercher has no such catch.
    ''' </summary>
    Private Sub frmCaisseListe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            RefreshData()
        Catch ex As Exception
            SyvozaMessage.Show(ex.Message, Text, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btRechercher_Click(sender As Object, e As EventArgs) Handles btRechercher.Click
        RefreshData()
    End Sub

    Protected Overridable Sub OnValider()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btValider_Click(sender As Object, e As EventArgs) Handles btValider.Click
        OnValider()
    End Sub

    ''' <summary>A list shown modeless (the back office's dashboard) is closed by Fermer too: its DialogResult closes only a dialog.</summary>
    Private Sub btFermer_Click(sender As Object, e As EventArgs) Handles btFermer.Click
        ' In a dialog, the button's Cancel DialogResult closes the form by itself.
        If Not Modal Then Close()
    End Sub

    ''' <summary>A screen's own caption for Valider gets the room it needs, the button growing to the left of Fermer.</summary>
    Private Sub btValider_TextChanged(sender As Object, e As EventArgs) Handles btValider.TextChanged
        Dim w As Integer = Math.Max(100, TextRenderer.MeasureText(btValider.Text, btValider.Font).Width + 20)
        ' The right edge stays where it was. For example, with a right edge at 640 and a needed
        ' width of 140, the button starts at 500.
        btValider.SetBounds(btValider.Right - w, btValider.Top, w, btValider.Height)
    End Sub

    Private Sub grid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid.CellDoubleClick
        ' A double-click is a shortcut for Valider only where Valider is shown; the header row
        ' (index -1) is ignored.
        If btValider.Visible AndAlso e.RowIndex >= 0 Then OnValider()
    End Sub

End Class
