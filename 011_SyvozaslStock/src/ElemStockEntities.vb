#Region "Enums"

''' <summary>
''' Définie un référentiel de type de prix pour le menu à choix
''' </summary>
Friend Enum PriceToChange
    ''' <summary>
    ''' Values are explicit; integer conversions rely on them, so don't renumber.
    ''' </summary>
    PrixVenteSolde = 0
    PrixVente = 1
    PrixAchatMoyen = 2
End Enum


''' <summary>
''' Définie un réferentiel de type de noeud pour la tree de l'inventaire ou autre
''' </summary>
Friend Enum ElemStockPart
    pam = 0
    pa = 1
    pv = 2
    pvs = 3
    emplacement = 4
End Enum

''' <summary>
''' Public, unlike the other enums here, so code outside this assembly can use it.
''' </summary>
Public Enum TypeInventaire
    total = 0
    cat = 1
    fourn = 2
    model = 3
    crit = 4
    partiel = 5 'uniquement pour la scanette
End Enum

''' <summary>
''' What a resale price formula is computed from (cPrixReventeMgr Dependency, a ModeRevente value):
''' Unite is a price entered per article, computed from nothing.
''' </summary>
Friend Enum TypePrixRevente
    Unite = Syvoza.slBase.ModeRevente.None
End Enum

#End Region
