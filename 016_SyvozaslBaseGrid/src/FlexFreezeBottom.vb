Imports C1.Win.C1FlexGrid

''' <summary>
''' Keeps the last rows of a grid (the grand total when totals are below the data) in view: a
''' second grid under the first one shows a copy of them, with the same columns, and follows the
''' horizontal scrolling of the first grid.
''' </summary>
Public Class FlexFreezeBottom
    Private WithEvents fg As C1FlexGrid
    Private ReadOnly footer As New C1FlexGrid
    Private ReadOnly nbRows As Integer
    Private updating As Boolean

    Public Sub New(ByVal grid As C1FlexGrid, ByVal rowCount As Integer)
        fg = grid
        nbRows = rowCount
        footer.Rows.Fixed = 0
        footer.Cols.Fixed = 0
        footer.Rows.Count = nbRows
        footer.AllowEditing = False
        footer.ScrollBars = ScrollBars.None
        footer.Dock = DockStyle.Bottom
        footer.Height = nbRows * fg.Rows.DefaultSize + 4
        footer.Visible = False
        If fg.Parent IsNot Nothing Then
            fg.Parent.Controls.Add(footer)
            ' The footer is added last, so it docks before the grid and the grid fills the rest.
            footer.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Copies the columns and the last rows of the grid into the footer, each time the grid is
    ''' drawn (after a fill, a sort, a scroll or a resize).
    ''' </summary>
    Private Sub fg_Paint(sender As Object, e As PaintEventArgs) Handles fg.Paint
        If updating Then Return
        updating = True
        Try
            Dim dataRows As Integer = fg.Rows.Count - fg.Rows.Fixed
            footer.Visible = dataRows > nbRows
            If Not footer.Visible Then Return
            footer.Cols.Count = fg.Cols.Count
            For c As Integer = 0 To fg.Cols.Count - 1
                footer.Cols(c).Width = fg.Cols(c).WidthDisplay
                footer.Cols(c).Visible = fg.Cols(c).Visible
                footer.Cols(c).Format = fg.Cols(c).Format
                footer.Cols(c).TextAlign = fg.Cols(c).TextAlign
                For r As Integer = 0 To nbRows - 1
                    footer(r, c) = fg(fg.Rows.Count - nbRows + r, c)
                Next
            Next
            footer.ScrollPosition = New Point(fg.ScrollPosition.X, 0)
        Finally
            updating = False
        End Try
    End Sub
End Class
