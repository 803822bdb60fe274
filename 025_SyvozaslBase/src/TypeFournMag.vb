''' <summary>
''' The kinds of FournMag rows (column type), under the names 020 and 002 use; same values as
''' DestType.
''' </summary>
Public Enum TypeFournMag
    Fournisseur = DestType.Fourn
End Enum

Public Enum TypeCli
    Fourn = DestType.Fourn
End Enum
