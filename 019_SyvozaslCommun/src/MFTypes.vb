''' <summary>
''' Values of FournMag.type: what a FournMag row stands for.
''' </summary>
Public Enum MFTypes As Byte
    Fournisseur = 1
    Magasin = 2
    Client = 3
End Enum

''' <summary>
''' Constants shared by the selection forms.
''' </summary>
Public NotInheritable Class Constantes
    ''' <summary>
    ''' FournMag.type of the company's own shops.
    ''' </summary>
    Public Const kCliMagSociete As Byte = MFTypes.Magasin
End Class
