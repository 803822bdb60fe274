Imports Syvoza.slCommun.CV

''' <summary>
''' Foot of an invoice: from the total before tax, the discount, early-payment discount and
''' parafiscal tax (fractions, 0.1 = 10 %), the VAT amount and the transport (amount before tax
''' and its VAT rate), works out the total with tax, as frmTotFact does, and shows each step in
''' Grid (printed under the invoice).
''' </summary>
Public Class ucBasFacture
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid

    Public Property TotalHT As Double
    Public Property Remise As Double
    Public Property Escompte As Double
    Public Property TP As Double
    Public Property TVA As Double
    Public Property TransportHT As Double
    Public Property TransportTVA As Double

    Private _totalTTC As Double
    Public ReadOnly Property TotalTTC As Double
        Get
            Return _totalTTC
        End Get
    End Property

    Public Sub New()
        Grid = New C1.Win.C1FlexGrid.C1FlexGrid With {.Dock = DockStyle.Fill, .AllowEditing = False, .Name = "Grid"}
        Grid.Rows.Fixed = 0
        Grid.Cols.Fixed = 0
        Grid.Cols.Count = 2
        Grid.Cols(0).Width = 150
        Grid.Cols(1).Width = 100
        Grid.Cols(1).Format = "c"
        Me.Controls.Add(Grid)
        Me.Size = New Size(260, 140)
    End Sub

    Public Sub Initialize()
        TotalHT = 0 : Remise = 0 : Escompte = 0 : TP = 0 : TVA = 0 : TransportHT = 0 : TransportTVA = 0
        _totalTTC = 0
        Grid.Rows.Count = 0
    End Sub

    Public Sub RecalculateTotal()
        Dim mRemise = CMoney(TotalHT * Remise)
        Dim tRemise = CMoney(TotalHT - mRemise)
        Dim mEscompte = CMoney(tRemise * Escompte)
        Dim tEscompte = CMoney(tRemise - mEscompte)
        Dim mTP = CMoney(tEscompte * TP)
        Dim tTP = CMoney(tEscompte + mTP)
        Dim tTransport = CMoney(TransportHT * (1 + TransportTVA))
        _totalTTC = CMoney(tTP + TVA + tTransport)

        Grid.Rows.Count = 0
        AddLine("Total HT", TotalHT)
        If Remise <> 0 Then AddLine(String.Format("Remise {0:0.##} %", Remise * 100), -mRemise)
        If Escompte <> 0 Then AddLine(String.Format("Escompte {0:0.##} %", Escompte * 100), -mEscompte)
        If TP <> 0 Then AddLine(String.Format("Taxe {0:0.##} %", TP * 100), mTP)
        If Remise <> 0 OrElse Escompte <> 0 OrElse TP <> 0 Then AddLine("Net HT", tTP)
        AddLine("TVA", TVA)
        If TransportHT <> 0 Then AddLine("Transport TTC", tTransport)
        AddLine("Total TTC", _totalTTC)
    End Sub

    Private Sub AddLine(caption As String, value As Double)
        Dim r = Grid.Rows.Add()
        r(0) = caption
        r(1) = value
    End Sub
End Class
