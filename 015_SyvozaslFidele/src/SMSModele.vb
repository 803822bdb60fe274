''' <summary>
''' Two plain data holders with public fields only. SMSFidelData keeps every customer and card
''' value, counts and dates included, as text. SMSFidelExtendedData keeps current and remaining
''' amounts and item counts as Double, a next-discount deadline as Date, and first and last voucher
''' expiries as text with their amounts as Decimal.
''' </summary>
Public Class SMSFidelData
    Public Tel As String
    Public NumCarte As String
    Public Intitule As String
    Public Nom As String
    Public Prenom As String
    Public NbrPassagesTotal As String
    Public NbrArtTotal As String
    Public MontantAchatTotal As String
    Public DateDernierAchat As String
    Public DateCreation As String
    Public Observations As String
End Class
Public Class SMSFidelExtendedData
    Public MontantCourant As Double
    Public MontantRestant As Double
    Public NbrArtCourant As Double
    Public NbrArtRestant As Double
    Public DateMaxProchaineRemise As Date
    Public DateExpirationPremierBonAchat As String
    Public MontantPremierBonAchat As Decimal
    Public DateExpirationDernierBonAchat As String
    Public MontantDernierBonAchat As Decimal
End Class
