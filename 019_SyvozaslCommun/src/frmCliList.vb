Imports Syvoza.slBase

Public Class frmCliList
    Inherits frmBaseElemList

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajouter tout code d'initialisation après l'appel InitializeComponent().
        DSFilterString = "type = 3"

        ' ShowDialog and ProcessOK work through these base fields.
        DS = DSClient
        dvFilter = dvFilterCli
        dvElem = dvClient
        filterType = FilterTableType.ClientFilter
    End Sub

End Class
