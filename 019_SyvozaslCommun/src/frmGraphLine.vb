''' <summary>
''' Line-chart form. SetData fills the X and Y values of the first series, and if any Y value is
''' negative it turns on the automatic Y minimum so those values can be shown. SetTitle sets the
''' header, and Escape closes the form.
''' </summary>
Public Class frmGraphLine

    Public Sub SetData(xp() As Double, yp() As Integer)
        cGraph.ChartGroups(0).ChartData.SeriesList(0).X.CopyDataIn(xp)
        cGraph.ChartGroups(0).ChartData.SeriesList(0).Y.CopyDataIn(yp)
        For Each y As Integer In yp
            If y < 0 Then
                cGraph.ChartArea.AxisY.AutoMin = True
                Exit For
            End If
        Next
    End Sub

    Public Sub SetTitle(text As String)
        cGraph.Header.Text = text
    End Sub

    Private Sub frmGraphTest_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
End Class
