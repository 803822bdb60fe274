''' <summary>
''' Choice of the pricing of a replenishment transfer: sender's purchase price, receiver's average
''' price unchanged, or a margin in percent.
''' </summary>
Public Class frmReassortRetro

    Public ReadOnly Property ModeRetro As TypeRetro
        Get
            If rbMarge.Checked Then Return TypeRetro.AvecMarge
            If rbSansChangerPAM.Checked Then Return TypeRetro.SansChangerPAMDestinataire
            Return TypeRetro.PrixExpediteur
        End Get
    End Property

    Public ReadOnly Property Marge As Double
        Get
            Return CDbl(If(IsDBNull(tbMarge.Value), 0, tbMarge.Value))
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        tbMarge.Value = 0D
    End Sub

End Class
