Imports C1.Win.C1FlexGrid

Public Class HostedControl

  Friend _flex As C1FlexGrid
  Friend _ctl As Control
  Friend _row As Row
  Friend _col As Column

  Public Sub New(ByVal flex As C1FlexGrid, ByVal hosted As Control, ByVal row As Integer, ByVal col As Integer)
    Me._flex = flex
    Me._ctl = hosted
    Me._row = flex.Rows(row)
    Me._col = flex.Cols(col)

    Me._flex.Controls.Add(Me._ctl)
  End Sub

  Public Function UpdatePosition() As Boolean

    ' Row and Column objects are stored so the control follows sorting and moves. A negative index
    ' means the row or column left the grid.
    Dim row As Integer = Me._row.Index
    Dim col As Integer = Me._col.Index

    If row < 0 Or col < 0 Then
      Return False
    End If

    ' Get the display range of row & col cell
    Dim r As Rectangle = Me._flex.GetCellRect(row, col, False)

    ' Check if control is visible or not
    If (r.Width <= 0 Or r.Height <= 0 Or Not r.IntersectsWith(Me._flex.ClientRectangle)) Then
      Me._ctl.Visible = False
      Return True
    End If

    ' Move the control to new position
    Me._ctl.Bounds = r
    Me._ctl.Visible = True

    Return True
  End Function
End Class
