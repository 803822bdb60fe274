Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slCommun.defs

''' <summary>
''' Closing step of an invoice entry: shows the totals of the new invoice (before tax, discount,
''' early-payment discount, parafiscal tax, VAT of the shared VAT table, transport) and on OK
''' records it (procedure AddFact); idFact is then its id, else -1.
''' </summary>
Public Class frmFinSaisieFact
    Inherits frmTotFact

    Public idFact As Integer = -1
    Public MontantTTC As Double
    Private _dateFact As String
    Private _allowRemise As Boolean

    ''' <summary>The discount may be changed in this dialog (free client invoices).</summary>
    Public Sub AllowChangeRemise()
        _allowRemise = True
    End Sub

    ''' <summary>montantHT: the amount before tax net of the discount; remise: the discount's rate (0.1 for 10 %).</summary>
    Public Overloads Function ShowDialog(ByVal num As String, ByVal type As TypeFact, ByVal montantHT As Double, ByVal remise As Double, ByVal dateFact As String, ByVal nbrPieces As Decimal) As DialogResult
        numFact = num
        typeFact = type
        montant = montantHT
        _dateFact = dateFact
        idFact = -1
        lblHT.Value = Math.Round(montantHT / (1 - remise), 2)
        tbPRemise.Value = remise
        tbPRemise.Enabled = _allowRemise
        tbPEscompte.Value = 0.0
        tbPTP.Value = 0.0
        tbMTransport.Value = 0.0
        tbPTransport.Value = gTVAMgr.GetBaseTVA
        ComputeValues()
        Return ShowDialog()
    End Function

    Protected Overrides Sub SaveFact()
        ComputeValues()
        Using cp As New cProcExec("AddFact")
            cp.AddParam("type", typeFact)
            cp.AddParam("numero", numFact)
            cp.AddParam("date", _dateFact)
            cp.AddParam("montant", CDbl(lblTTC.Value))
            cp.AddParam("montantht", CDbl(lblHT.Value))
            cp.AddParam("ech", 0)
            Dim j As Integer = 0
            For Each x As Double In gTVAMgr.GetAmounts
                j += 1
                If j > 5 Then Exit For
                cp.AddParam("tva" & j, x)
            Next
            For j = j + 1 To 5 : cp.AddParam("tva" & j, 0) : Next
            cp.AddParam("remise", CDbl(tbPRemise.Value) * 100)
            cp.AddParam("escompte", CDbl(tbPEscompte.Value) * 100)
            cp.AddParam("taxePara", CDbl(tbPTP.Value) * 100)
            cp.AddParam("transportHT", CDbl(tbMTransport.Value))
            cp.AddParam("transportTVA", CDbl(tbPTransport.Value) * 100)
            cp.AddParam("tvaFixe", skipTVACalc)
            cp.AddParam("id", 0, ParameterDirection.Output)
            cp.Exec()
            idFact = cp.IntParamValue("id")
        End Using
        MontantTTC = CDbl(lblTTC.Value)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
