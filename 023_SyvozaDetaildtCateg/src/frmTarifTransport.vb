' Edits one transport tariff as a price grid where each row is a zone, each column is a weight
' bracket, and each cell is a price. ShowDialog loads the tariff and fills the grid. Zone and
' borne additions, renames and deletions go straight to the Tarif object and are mirrored in the
' grid. Prices are copied back only on OK, which saves the tariff, while Cancel reloads it to drop
' every change. The layout keeps grid row i+1 as zone i, column j+1 as Bornes(j), and one final
' column for weights above the last borne.
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid

Public Class frmTarifTransport
    Inherits frmBaseDlg

#Region "Attributes"
    ''' <summary>
    ''' Set only by ShowDialog(idTarif); every other member reads it, so that overload must be the
    ''' way the form is opened.
    ''' </summary>
    Private currentTarif As Transport.Tarif
#End Region

#Region "Public functions"
    Public Shadows Function ShowDialog(ByVal idTarif As Integer) As DialogResult
        currentTarif = defs.gTransportManager.GetTarif(idTarif)
        Me.tbGrilleTarif.Text = currentTarif.Nom
        Me.lblTansporteur.Text = currentTarif.TransporterName
        SetIcon(My.Resources.Transport_16)
        ' Row 0 is the caption row, so zone rows start at 1.
        Me.fgPrix.Rows.Count = currentTarif.Zones.Count + 1
        Dim r As Integer = 1
        For Each l As Transport.Zone In currentTarif.Zones
            Me.fgPrix.Item(r, 0) = l.Nom
            r += 1
        Next
        ' Column 0 holds zone names and each borne gets a column, plus one more for weights above
        ' the last borne, e.g. 3 bornes give 5 columns.
        Me.fgPrix.Cols.Count = currentTarif.Bornes.Count + 2
        Me.fgPrix.Cols(0).AllowEditing = False
        For r = 1 To Me.fgPrix.Cols.Count - 1
            Me.fgPrix.Cols(r).Format = "c"
            Me.fgPrix.Cols(r).DataType = GetType(Double)
        Next
        Me.RefreshCaptions()

        Dim c As Integer = 1
        r = 1
        ' Item takes (row, column), so c walks rows and r walks columns: each inner list of Prix
        ' fills one zone row, left to right from column 1, matching how btOK_Click reads it back.
        For Each l As List(Of Decimal) In currentTarif.Prix
            For Each d As Decimal In l
                fgPrix.Item(c, r) = d
                r += 1
            Next
            c += 1
            r = 1
        Next
        Return MyBase.ShowDialog
    End Function
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Rebuilds the caption row from Bornes. For example, Bornes {100, 500} give "p &lt;= 100 g",
    ''' "100 g &lt; p &lt;= 500 g" and "p &gt; 500 g". Bornes(0) needs at least one borne, which
    ''' btDelBorne_Click keeps. It must rerun after any borne change.
    ''' </summary>
    Private Sub RefreshCaptions()
        Dim l As Integer = currentTarif.Bornes.Count
        fgPrix.Item(0, 1) = "p <= " & currentTarif.Bornes(0) & " g"
        For i As Integer = 1 To l - 1
            fgPrix.Item(0, i + 1) = currentTarif.Bornes(i - 1) & " g < p <= " & currentTarif.Bornes(i) & " g"
        Next
        fgPrix.Item(0, l + 1) = "p > " & currentTarif.Bornes(l - 1) & " g"
        fgPrix.AutoSizeCols()
        Return
    End Sub

    ''' <summary>
    ''' Rename a zone
    ''' </summary>
    Private Sub RenameZone(ByVal r As Integer)
        Dim n As String = cTools.GetInput("Nom de zone", 20, fgPrix.Item(r, 0))
        ' VB string equality treats an empty string as Nothing, so both a cancelled prompt and an
        ' empty name leave the zone unchanged.
        If n = Nothing Then
            Return
        End If
        ' The grid cell is updated only when the tariff accepts the new name.
        If currentTarif.RenameZone(fgPrix.Item(r, 0), n) = Transport.TransportError.DuplicateZone Then
            SyvozaMessage.Show("Ce nom de zone existe déjà.", "Transport")
            Return
        End If
        fgPrix.Item(r, 0) = n
        Return
    End Sub

    ''' <summary>
    ''' Rename a border
    ''' </summary>
    Private Sub RenameBorne(ByVal c As Integer)
        Dim b As Double = currentTarif.Bornes(c - 1)
        Dim mi As Double
        ' The bounds keep bornes increasing in steps of at least 0.1. For example, Bornes {100,
        ' 500, 1000} with c = 2 allow 100.1 to 999.9.
        If c = 1 Then mi = 0 Else mi = currentTarif.Bornes(c - 2) + 0.1
        Dim ma As Double
        ' Cols.Count - 2 is the last borne column, so only an upper bound far above any weight
        ' applies.
        If c = Me.fgPrix.Cols.Count - 2 Then
            ma = 10000000000
        Else
            ma = currentTarif.Bornes(c) - 0.1
        End If
        If cTools.EnterDoubleNumber("Borne ", b, mi, ma) Then
            currentTarif.RenameBorne(currentTarif.Bornes(c - 1), b)
            Me.RefreshCaptions()
            Return
        End If
    End Sub

#End Region

#Region "Private events"
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        currentTarif.Nom = tbGrilleTarif.Text
        Dim r As Integer
        For r = 1 To fgPrix.Rows.Count - 1
            Dim c As Integer
            For c = 1 To fgPrix.Cols.Count - 1
                ' Grid cell (r, c) maps to Prix(r - 1)(c - 1), which reverses the filling done in
                ' ShowDialog.
                currentTarif.Prix(r - 1)(c - 1) = fgPrix.Item(r, c)
            Next
        Next
        currentTarif.SaveTarif()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        ' Structural edits were already applied to currentTarif, so reloading is what discards
        ' them.
        currentTarif.ReloadTarif()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Add a new zone
    ''' </summary>
    Private Sub btAddZone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddZone.Click
        Dim z As String = cTools.GetInput("Nouvelle zone", 50)
        If z Is Nothing Then Return
        If currentTarif.AddZone(z) = Transport.TransportError.DuplicateZone Then SyvozaMessage.Show("Cette zone existe déjà dans la grille", "Transport") : Return
        Dim r As Row = Me.fgPrix.Rows.Add
        r(0) = z
        For c As Integer = 1 To Me.fgPrix.Cols.Count - 1
            ' A new zone starts with a zero price in every bracket.
            r(c) = 0
        Next
        fgPrix.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Delete a zone
    ''' </summary>
    Private Sub btDelZone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelZone.Click
        If currentTarif.Zones.Count = 1 Then
            SyvozaMessage.Show("Une grille de tarif doit avoir au moins une zone.", "Transport")
            Return
        End If
        Dim r As Integer = Me.fgPrix.RowSel
        ' Row 0 is the caption row, so r <= 0 means no zone row is selected.
        If r <= 0 Then SyvozaMessage.Show("Vous devez selectionner une case de la grille pour effectuer cette opération.", "Transport") : Return
        If SyvozaMessage.Show("Confirmez-vous l'effacement de la borne sélectionnée et des prix associés ?", _
            "Transport", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return
        If currentTarif.DeleteZone(r - 1) = Transport.TransportError.CannotDeleteZone Then _
            SyvozaMessage.Show("Des clients utilisent ce transporteur.", "Il ne peut pas être effacé", "Transporteur") : Return
        ' The row is removed only after the tariff deleted the zone, so grid rows stay aligned
        ' with zone indexes.
        fgPrix.Rows.Remove(r)
        Return
    End Sub

    ''' <summary>
    ''' Add a new borne
    ''' </summary>
    Private Sub btAddBorne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddBorne.Click
        Dim b As Double = 0.0
        If Not cTools.EnterDoubleNumber("Nouvelle borne", b) Then Return
        Dim c As Column
        Dim p As Integer = currentTarif.AddBorne(b)
        ' AddBorne returns the borne's index, which sits in grid column p + 1 after the name
        ' column. A result of -1 appends the column at the end instead.
        If p = -1 Then c = fgPrix.Cols.Add() Else c = fgPrix.Cols.Insert(p + 1)
        c.Format = "c"
        c.DataType = GetType(Double)
        For i As Integer = 1 To fgPrix.Rows.Count - 1
            c(i) = 0
        Next

        Me.RefreshCaptions()
        Return
    End Sub

    ''' <summary>
    ''' Delete a borne
    ''' </summary>
    Private Sub btDelBorne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelBorne.Click
        If currentTarif.Bornes.Count = 1 Then SyvozaMessage.Show("Une grille de tarif doit avoir au moins une borne.", "Transport") : Return
        Dim c As Integer = Me.fgPrix.ColSel
        If c <= 0 Then SyvozaMessage.Show("Vous devez selectionner une case de la grille pour effectuer cette opération.", "Transport") : Return
        If SyvozaMessage.Show("Confirmez-vous l'effacement de la borne sélectionnée et des prix associés ?", _
            "Transport", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return
        ' Column c holds Bornes(c - 1), so the model and the grid drop the same bracket.
        currentTarif.DeleteBorne(c - 1)
        fgPrix.Cols.Remove(c)

        Me.RefreshCaptions()
        Return
    End Sub

    Private Sub fgPrix_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgPrix.DoubleClick
        Dim r As Integer = Me.fgPrix.MouseRow
        Dim c As Integer = Me.fgPrix.MouseCol
        If c = 0 Then
            'Double click on zone name
            If r <= 0 Then Return
            RenameZone(r)
            Return
        End If
        ' The last column has no borne of its own, since its caption is derived from the previous
        ' one, so it cannot be renamed.
        If r = 0 And c > 0 And c <> Me.fgPrix.Cols.Count - 1 Then
            'Double click on border response
            RenameBorne(c)
            Return
        End If
    End Sub

#End Region

End Class
