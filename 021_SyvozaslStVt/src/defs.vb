' Lists of display modes, each a ListItem pairing a label with a numeric code, one list per screen
' type. The codes mean the same thing in every list: 1 quantity or ordered quantity, 2 purchase or
' resale price, 3 average purchase price, 4 sale price, 5 sale-price solde, 6 remaining quantity
' and 7 delivered quantity.
Imports Syvoza.slTools

Public Module defs
    ''' <summary>
    ''' Code 2 is left out here, so pa never becomes a display choice.
    ''' </summary>
    Public displayModesCaisse() As ListItem = {New ListItem(My.Resources.TxtQuantite, 1), New ListItem(My.Resources.TxtPrixVente, 4)}
    Public displayModes() As ListItem = {New ListItem(My.Resources.TxtQuantite, 1), _
                                         New ListItem(My.Resources.TxtPrixAchat, 2), New ListItem(My.Resources.TxtPrixVente, 4)}
    ''' <summary>
    ''' Same codes as displayModes, but code 2 is labelled with the literal "Prix Revente" rather
    ''' than a resource.
    ''' </summary>
    Public displayModesGC() As ListItem = {New ListItem(My.Resources.TxtQuantite, 1), _
                                         New ListItem("Prix Revente", 2), New ListItem(My.Resources.TxtPrixVente, 4)}
    Public displayModesStock() As ListItem = {New ListItem(My.Resources.TxtQuantite, 1), _
                                         New ListItem(My.Resources.TxtPrixAchat, 2), New ListItem(My.Resources.TxtPrixAchatMoy, 3), _
                                         New ListItem(My.Resources.TxtPrixVente, 4), New ListItem(My.Resources.TxtPrixVenteSolde, 5)}
    ''' <summary>
    ''' Code 6 comes first, so the remaining quantity is the first entry; code 1 is relabelled as
    ''' the ordered quantity.
    ''' </summary>
    Public extendedDisplayModes() As ListItem = {New ListItem(My.Resources.TxtQuantiteRestante, 6), New ListItem(My.Resources.TxtQuantiteCommandee, 1), _
                                           New ListItem(My.Resources.TxtQuantiteLivree, 7), New ListItem(My.Resources.TxtPrixAchat, 2), _
                                           New ListItem(My.Resources.TxtPrixVente, 4)}
    Public extendedDisplayModesGC() As ListItem = {New ListItem(My.Resources.TxtQuantiteRestante, 6), New ListItem(My.Resources.TxtQuantiteCommandee, 1), _
                                           New ListItem(My.Resources.TxtQuantiteLivree, 7), New ListItem("Prix Revente", 2), _
                                           New ListItem(My.Resources.TxtPrixVente, 4)}
    Public extendedDisplayModesCaisse() As ListItem = {New ListItem(My.Resources.TxtQuantiteRestante, 6), New ListItem(My.Resources.TxtQuantiteCommandee, 1), _
                                           New ListItem(My.Resources.TxtQuantiteLivree, 7), New ListItem(My.Resources.TxtPrixVente, 4)}

End Module
