Imports Syvoza.slBase

Public Class frmCliMagList
    Inherits frmBaseElemList

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' ProcessOK stores the recipient choice under this filter type.
        filterType = FilterTableType.CliMagFilter
        ' Ajouter tout code d'initialisation après l'appel InitializeComponent().
    End Sub

End Class
