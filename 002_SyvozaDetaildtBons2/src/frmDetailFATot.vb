Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slCommun.defs

''' <summary>
''' Change of the totals of an existing invoice (discount, early-payment discount, parafiscal
''' tax, VAT, transport): OK writes them (procedure UpdateFactTot); the invoice screen then
''' reloads them. forceOK: the totals must be confirmed (no cancel).
''' </summary>
Public Class frmDetailFATot
    Inherits frmTotFact

    ''' <summary>
    ''' The caller's rates go into the fields unchanged, so they must already be fractions; SaveFact
    ''' multiplies them by 100 for the procedure, so a discount of 0.1 is stored as 10. The
    ''' transport amount before tax is passed through without scaling.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idFact As Integer, ByVal num As String, ByVal type As TypeFact, ByVal totalHT As Double, ByVal remise As Double,
                                         ByVal escompte As Double, ByVal tp As Double, ByVal transportHT As Double, ByVal transportTVA As Double,
                                         ByVal tvaFixe As Boolean, ByVal forceOK As Boolean) As DialogResult
        myIdFact = idFact
        numFact = num
        typeFact = type
        montant = totalHT
        skipTVACalc = tvaFixe
        lblHT.Value = totalHT
        tbPRemise.Value = remise
        tbPEscompte.Value = escompte
        tbPTP.Value = tp
        tbMTransport.Value = transportHT
        tbPTransport.Value = transportTVA
        ' With forceOK set, Cancel is greyed out and OK is the only button that leaves the dialog.
        btCancel.Enabled = Not forceOK
        ' Runs once all fields are set, so the totals shown from the start match the values that
        ' were loaded.
        ComputeValues()
        Return ShowDialog()
    End Function

    Protected Overrides Sub SaveFact()
        ' Recomputes before lblTTC and lblHT are read, so the saved totals reflect the user's last
        ' edit.
        ComputeValues()
        Using cp As New cProcExec("UpdateFactTot")
            cp.AddParam("id", myIdFact)
            cp.AddParam("montant", CDbl(lblTTC.Value))
            cp.AddParam("montantht", CDbl(lblHT.Value))
            Dim j As Integer = 0
            ' The VAT amounts fill tva1 to tva5 in order, and any amount after the fifth is
            ' dropped. With two amounts, tva1 and tva2 are set, j ends at 2, and the next loop
            ' sends 0 for tva3 to tva5.
            For Each x As Double In gTVAMgr.GetAmounts
                j += 1
                If j > 5 Then Exit For
                cp.AddParam("tva" & j, x)
            Next
            ' After an Exit For, j is 6 and this loop from 7 to 5 does not run.
            For j = j + 1 To 5 : cp.AddParam("tva" & j, 0) : Next
            cp.AddParam("remise", CDbl(tbPRemise.Value) * 100)
            cp.AddParam("escompte", CDbl(tbPEscompte.Value) * 100)
            cp.AddParam("taxePara", CDbl(tbPTP.Value) * 100)
            cp.AddParam("transportHT", CDbl(tbMTransport.Value))
            cp.AddParam("transportTVA", CDbl(tbPTransport.Value) * 100)
            cp.AddParam("tvaFixe", skipTVACalc)
            cp.Exec()
        End Using
        ' Setting the result before Close lets the caller see OK and reload the totals.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
