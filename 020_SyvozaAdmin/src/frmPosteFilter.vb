' Edits which magasins each poste can see, as a check-box grid of postes by magasins. ShowDialog
' builds the grid from the global magasin selector list and DSPoste, putting poste ids in hidden
' column 1 and magasin ids in hidden row 1, and seeds each cell from magV.CanView. OK or F8 runs
' ValidateForm, which writes every cell through magV.SetVisibility and then calls magV.Save.
' Tooltips, row double-click and copy/paste only change grid cells until then.
Imports Syvoza.slCommun.SqlUtils
Imports Syvoza.slCommun.defs
Imports C1.Win.C1FlexGrid
Imports C1.Data
Imports Syvoza.slCommun

Public Class frmPosteFilter

#Region " Déclarations des variables "
    ''' <summary>
    ''' Maps a grid column index to that magasin's raison_sociale, for the tooltips.
    ''' </summary>
    Protected ttips As New Collections.Hashtable()
    Protected magV As New cMagView()
    ''' <summary>
    ''' Format for data-cell tooltips: {0} receives the poste description and {1} the magasin name;
    ''' subclasses set it.
    ''' </summary>
    Protected ttipString As String
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Overloads Function ShowDialog() As DialogResult
        With slCommun.defs.gMagSelector.ElemList
            magV.Init()
            fgResult.Cols(1).Visible = False

            Me.CollerToolStripMenuItem.Enabled = False
            Dim i As Integer
            Dim j As Integer
            Dim col As Column
            ' Each magasin becomes a Boolean column from index 2 on, with its id in row 1; a
            ' missing or empty initiales is shown as ??.
            For i = 0 To .Count - 1
                col = fgResult.Cols.Add()
                If Not .Item(i)("initiales") Is DBNull.Value AndAlso CType(.Item(i)("initiales"), String) <> "" Then
                    col.Caption = CStr(.Item(i)("initiales"))
                Else
                    col.Caption = "??"
                End If
                col.DataType = GetType(Boolean)
                col.ImageAlign = ImageAlignEnum.CenterCenter
                ttips.Add(col.Index, CType(.Item(i)("raison_sociale"), String))
                col.Item(1) = CType(.Item(i)("id"), Integer)
            Next
            fgResult.Rows(1).Visible = False
            DSPoste.Fill()
            ' One row per poste: description in column 0, id in hidden column 1.
            For i = 0 To dvPoste.Count - 1
                With fgResult.Rows.Add
                    .Item(0) = dvPoste.Item(i)("description")
                    .Item(1) = dvPoste.Item(i)("id")
                End With
            Next
            fgResult.AutoSizeCols()
            ' Loops start at 2 to skip the header and id rows and the description and id columns.
            For i = 2 To fgResult.Rows.Count - 1
                For j = 2 To fgResult.Cols.Count - 1
                    fgResult.Item(i, j) = magV.CanView(CType(fgResult.Item(i, 1), Integer), CType(fgResult.Item(1, j), Integer))
                Next
            Next
            ' Sorting after filling keeps each row matched to its poste, since the id travels with
            ' the row in column 1.
            fgResult.Sort(SortFlags.Ascending, 0)

        End With
        Return MyBase.ShowDialog
    End Function
    ''' <summary>
    ''' Overridable so subclasses can add steps after the save.
    ''' </summary>
    Protected Overridable Sub ValidateForm()
        With fgResult
            For i As Integer = 2 To .Rows.Count - 1
                For j As Integer = 2 To .Cols.Count - 1
                    magV.SetVisibility(CType(.Item(i, 1), Integer), CType(.Item(1, j), Integer), CType(.Item(i, j), Boolean))
                Next
            Next
        End With
        magV.Save()
        magV = Nothing
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub
    Protected Overridable Sub HandleDoubleClick()
        With fgResult
            ' The first magasin column decides the toggle: a row reading True, False, True becomes
            ' all False, while False, True, True becomes all True.
            Dim firstTicked As Boolean = CType(.Item(.Row, 2), Boolean)
            For j As Integer = 2 To .Cols.Count - 1
                .Item(.Row, j) = Not firstTicked
            Next
        End With
    End Sub

    Private Sub ShowTTip()
        Dim r As Integer = fgResult.MouseRow
        Dim c As Integer = fgResult.MouseCol
        ' Magasin headers show the full name, column 0 shows the double-click hint, data cells
        ' fill ttipString, and anything else clears the tip.
        If r = 0 And c >= 2 Then
            tTip.SetToolTip(fgResult, CType(ttips.Item(c), String))
        ElseIf c = 0 Then
            tTip.SetToolTip(fgResult, My.Resources.TxtDoubleClickPourChangerTouteLaLigne)
        ElseIf r > 0 AndAlso c > 0 Then
            tTip.SetToolTip(fgResult, String.Format(ttipString, fgResult.Item(r, 0), ttips.Item(c)))
        Else
            tTip.SetToolTip(fgResult, "")
        End If
    End Sub

    Private Sub fgResult_MouseEnterCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.MouseEnterCell
        ShowTTip()
    End Sub
    Private Sub fgResult_MouseLeaveCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.MouseLeaveCell
        tTip.SetToolTip(fgResult, "")
    End Sub
    Private Sub fgResult_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgResult.DoubleClick
        ' Only a double-click on a poste description in a data row toggles its row.
        If fgResult.Col = 0 AndAlso fgResult.Row >= 2 Then HandleDoubleClick()
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub frmPosteFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F8 Then ValidateForm()
    End Sub

    ''' <summary>
    ''' Row under the mouse when the context menu opened; copy and paste act on it, not on the
    ''' current selection.
    ''' </summary>
    Private clickGridRow As Integer = -1
    ''' <summary>
    ''' Source row of the last copy; it stays -1 until the first copy, and until then the paste item
    ''' stays disabled.
    ''' </summary>
    Private rowMagCopy As Integer = -1

    Private Sub ctxMenuGrid_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxMenuGrid.Opening
        clickGridRow = fgResult.MouseRow
    End Sub

    Private Sub CopierToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopierToolStripMenuItem.Click
        If clickGridRow > 0 Then
            rowMagCopy = clickGridRow
            Me.CollerToolStripMenuItem.Enabled = True
        End If
    End Sub

    Private Sub CollerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollerToolStripMenuItem.Click
        ' Pasting onto the source row is skipped; only magasin columns from index 2 are copied, so
        ' the description and id stay as they were.
        If clickGridRow > 0 AndAlso clickGridRow <> rowMagCopy Then
            With fgResult
                For i As Integer = 2 To .Cols.Count - 1
                    .Item(clickGridRow, i) = .Item(rowMagCopy, i)
                Next
            End With
        End If
    End Sub
End Class
