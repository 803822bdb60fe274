''' <summary>
''' Grid dialog for reviewing and editing VAT amounts per rate held by gTVAMgr. FillGrid loads five
''' rates with a summed Total row. The parameterised ShowDialog scales each amount by the discount,
''' cash-discount and surcharge factors and copies the result into tvaInit. OK or F8 writes back
''' only the changed amounts and sets DialogResult.
''' </summary>
Public Class frmSaisieTVA

    ''' <summary>
    ''' True when the dialog opens without adjustment factors, so saving returns OK even if nothing
    ''' was edited.
    ''' </summary>
    Private fixedValues As Boolean

    Private Enum colDef
        tx
        tva
        tvaInit
        lastcol
    End Enum

    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult

        fixedValues = True
        FillGrid()
        Return MyBase.ShowDialog()

    End Function

    Public Overloads Function ShowDialog(ByVal pRemise As Double, ByVal pEscompte As Double, ByVal pTP As Double) As System.Windows.Forms.DialogResult

        fixedValues = False
        FillGrid()
        Dim i As Integer
        Dim tmp As Double
        For i = 1 To fgTVA.Rows.Count - 1
            ' For example, tva 100, pRemise 0.1, pEscompte 0.02 and pTP 0 give 100 × 0.9 × 0.98 =
            ' 88.2.
            tmp = Math.Round(CDbl(fgTVA.Rows(i).Item(colDef.tva)) * (1 - pRemise) * (1 - pEscompte) * (1 + pTP), 2)
            fgTVA.Rows(i).Item(colDef.tva) = tmp
            fgTVA.Rows(i).Item(colDef.tvaInit) = tmp
        Next
        Return MyBase.ShowDialog()

    End Function

    Private Sub FillGrid()

        Dim r As C1.Win.C1FlexGrid.Row
        Dim i As Integer

        For i = 1 To 5
            r = fgTVA.Rows.Add()
            r(colDef.tx) = gTVAMgr.GetTaux(i)
            r(colDef.tva) = gTVAMgr.GetValue(i)
            r(colDef.tvaInit) = gTVAMgr.GetValue(i)
        Next


        ' Existing subtotal rows are cleared before the sum over column 1, the tva column, is
        ' added under the label Total.
        fgTVA.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
        fgTVA.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, -1, -1, 1, "Total")
        fgTVA.AutoSizeCols()

    End Sub

    Private Sub SaveData()

        Dim i As Integer
        Dim bModif As Boolean
        Dim r As C1.Win.C1FlexGrid.Row

        bModif = False
        ' The loop stops one row before the end, so the last grid row is never compared or saved.
        For i = 1 To fgTVA.Rows.Count - 2
            r = fgTVA.Rows(i)
            If CDbl(r(colDef.tva)) <> CDbl(r(colDef.tvaInit)) Then
                gTVAMgr.SetValue(r(colDef.tx), r(colDef.tva))
                bModif = True
            End If
        Next

        If bModif Or fixedValues Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        SaveData()
    End Sub

    Private Sub frmSaisieTVA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F8 Then
            SaveData()
            e.Handled = True
        End If
    End Sub


End Class
