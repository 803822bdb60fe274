Imports Syvoza.slBase

''' <summary>State of an invoice as the invoice screen lists it (same values as EtatFactureClient).</summary>
Public Enum fact_etat As Byte
    notRegl = EtatFactureClient.NonRegle
    EnPortef = EtatFactureClient.Portefeuille
    Reglee = EtatFactureClient.Regle
End Enum

''' <summary>Kinds of delivery note the internal invoicing selects (LivraisonRetour.type).</summary>
Public Enum TypeBL
    Interne = TypeBonLivraison.Retrocession
End Enum
