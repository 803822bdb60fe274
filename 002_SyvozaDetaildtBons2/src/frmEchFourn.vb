Imports Syvoza.slCommun.defs

''' <summary>
''' Supplier due-date schedule: what the supplier invoices and credit notes fall due, per store,
''' by ten-day period over twelve months from the reference month (view EchFournisseur); a cell
''' opens the invoices of that store and period (frmRechFA in due-date mode).
''' </summary>
Public Class frmEchFourn
    Inherits slBaseGrid.frmBaseEch

    Public Sub New()
        MyBase.New()
        Me.Text = "Echéancier fournisseurs"
    End Sub

    ''' <summary>
    ''' Controls are read and the grid is written through Invoke, while the query in between runs on
    ''' the calling thread. The return value counts the rows read, not the cells filled.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim refDate As Date
        Dim magFilter As String = Nothing
        Me.Invoke(Sub()
                      SetGridDisplay()
                      refDate = CDate(dtpRef.Value)
                      magFilter = gMagSelector.BuildElemFilter("idMag")
                  End Sub)
        ' The window starts on the first of the reference month and runs for twelve months. A
        ' reference of 15/03 gives dates from 01/03 up to, but not including, 01/03 of the next
        ' year, compared as yyyyMMdd strings.
        Dim startDate = New Date(refDate.Year, refDate.Month, 1)
        Dim ds As New C1.Data.C1DataSet With {.DataLibrary = "slDataLibrary", .SchemaClassName = "Syvoza.slDataLibrary.DataClass", .DataSetDef = "DSEchFourn", .Name = "DSEchFourn"}
        Dim fc As New C1.Data.FilterConditions
        Dim cond = String.Format("dateEch >= '{0:yyyyMMdd}' AND dateEch < '{1:yyyyMMdd}'", startDate, startDate.AddMonths(12))
        ' The store filter is added only when the selector produced one.
        If magFilter IsNot Nothing AndAlso magFilter.Length <> 0 Then cond &= " AND " & magFilter
        fc.Add(New C1.Data.FilterCondition(ds, "EchFournisseur", cond))
        ds.Fill(fc, "EchFournisseur")
        Dim dv As New C1.Data.C1DataView With {.DataSet = ds, .TableViewName = "EchFournisseur"}
        Me.Invoke(Sub()
                      For i = 0 To dv.Count - 1
                          Dim dateEch = CDate(dv(i)("dateEch"))
                          Dim r = GetGridLine(dateEch, CInt(dv(i)("idMag")))
                          Dim c = GetGridCol(dateEch)
                          ' A row whose store line or date column is not found (0 or less) is
                          ' skipped.
                          If r > 0 AndAlso c > 0 Then
                              ' Cells add up, with an empty or DBNull cell counting as 0, so two
                              ' amounts due on the same store and period are summed.
                              fgResult(r, c) = If(fgResult(r, c) Is Nothing OrElse fgResult(r, c) Is DBNull.Value, 0D, CDec(fgResult(r, c))) + CDec(dv(i)("montant"))
                          End If
                      Next
                  End Sub)
        Return dv.Count
    End Function

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Dim c = fgResult.Col
        ' Group rows and columns outside the twelve months open nothing.
        If gridRow.IsNode OrElse c < coldef.m1 OrElse c > coldef.m12 Then Exit Sub
        ' The date is the reference date plus the column's month offset: column m1 + 2 gives the
        ' reference date plus two months.
        Dim dateEch = CDate(dtpRef.Value).AddMonths(c - coldef.m1)
        Using frm As New frmRechFA
            frm.ShowDialog(CInt(gridRow(coldef.idMag)), dateEch, CInt(gridRow(coldef.rangeNumber)))
        End Using
    End Sub
End Class
