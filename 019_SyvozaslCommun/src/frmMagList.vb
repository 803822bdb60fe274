Imports Syvoza.slBase

Public Class frmMagList
    Inherits frmBaseElemList

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajouter tout code d'initialisation après l'appel InitializeComponent().

        DSFilterString = "type = 2"

        DS = DSMag
        dvFilter = dvFilterMag
        dvElem = dvMag

        filterType = FilterTableType.MagFilter

        ' With a poste, ShowDialog adds this condition, which limits the list to the shops
        ' FilterMagString allows.
        If MyPoste IsNot Nothing Then
            extendedFilter = New C1.Data.FilterCondition(DSMag, _
                                                         "FournMagSimple", _
                                                         SqlUtils.FilterMagString())
        End If

    End Sub

End Class
