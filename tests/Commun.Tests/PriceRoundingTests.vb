Imports Syvoza.slBase

''' <summary>Resale prices rounded as the options set them (Utils.ComputeArrondiValue).</summary>
Public Class PriceRoundingTests

    <Fact>
    Public Sub RoundedPriceLandsOnItsStep()
        ' Down to the half euro: 12.004 has no cent, so it goes to 12.
        Assert.Equal(12.0, Syvoza.slCommun.Utils.ComputeArrondiValue(12.004, TypeArrondi.Mezzo, SensArrondi.Bas, 0))
        ' Up to 0 or 5 euros: 20 is already on a step and stays 20.
        Assert.Equal(20.0, Syvoza.slCommun.Utils.ComputeArrondiValue(20.0, TypeArrondi.Bizz, SensArrondi.Haut, 0))
    End Sub

End Class
