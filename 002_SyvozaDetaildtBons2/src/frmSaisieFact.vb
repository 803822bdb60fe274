' Purchase-invoice entry form built on the order form. On save it totals VAT per rate from the
' child rows of the first bon row, then opens a closing dialog that returns the new invoice id and
' stores it on that row. Printing and logging both use that stored id, so they rely on a
' successful save having run first.
Imports Syvoza.slBase
Imports Syvoza.slBons
Imports Syvoza.slConnect
Imports Syvoza.slCommun

Public Class frmSaisieFact
    Inherits frmCommande

    Private idFact As Integer

    Protected Overrides Function ProcessSaveFacture() As Boolean
        ProcessTVA()

        Using dlg As frmFinSaisieFact = New frmFinSaisieFact()
            dlg.ShowDialog(tbNum.Text, TypeFact.FactureAchat, lblTotal.Value, tbRemise.Value, (CDate(dtpDate.Value)).ToShortDateString, -1D)
            idFact = dlg.idFact

        End Using

        ' A negative id from the dialog means no invoice was created, so the save fails and the
        ' bon row stays unlinked.
        If idFact < 0 Then
            Return False
        Else
            rowsBon(0)("idFact") = idFact
            Return True
        End If

    End Function

    Private Sub ProcessTVA()
        gTVAMgr.InitTVATable()

        Dim r As C1.Data.C1DataRow
        Dim tx, val As Double
        For Each r In rowsBon(0).GetChildRows()
            tx = r("_txTVA")
            ' For example, prixAchat 10, quantite 3 and _txTVA 0.2 add 6 to the 0.2 rate's total.
            val = r("prixAchat") * r("quantite") * tx
            gTVAMgr.AddAmount(tx, val)
        Next
    End Sub

    Protected Overrides Sub PrintBon()
        ' On délègue l'impression à une des formes spécifique "Facture".
        Using frm As FrmDetailFa = New FrmDetailFa()
            frm.ShowDialog(idFact, slBaseGrid.defs.AutoPrintMode.AutoPrint)
        End Using
    End Sub

    Protected Overrides Sub WriteLog()
        slCommun.Utils.LogOperation(rowsBon(0)("idMag"), String.Format("Création facture N°{0} ({1})", tbNum.Text, lblFournT.Text), lblTotal.Value, lblQtt.Value, _
                            TypeOperation.FactureAchat, idFact, True, True)
    End Sub

End Class
