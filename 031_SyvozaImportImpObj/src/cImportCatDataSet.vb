''' <summary>
''' The data set of the category importer. A new range (ga_) or size grid (gr_) row names its
''' category in idCat; the database keeps that link in Cat_Gam / Cat_Gri, which Update adds
''' before writing (the temporary ids are replaced by the real ones as the rows are written).
''' </summary>
Public Class cImportCatDataSet
    Inherits C1.Data.C1DataSet

    Public Shadows Sub Update()
        AddLinks("ImportGam", "CatGam", "idGam")
        AddLinks("ImportGri", "CatGri", "idGri")
        MyBase.Update()
    End Sub

    Private Sub AddLinks(ByVal tableView As String, ByVal linkView As String, ByVal linkColumn As String)
        Using rows As New C1.Data.C1DataView With {.DataSet = Me, .TableViewName = tableView}, links As New C1.Data.C1DataView With {.DataSet = Me, .TableViewName = linkView}
            For Each row As DataRow In CType(rows, DataView).Table.Select("", "", DataViewRowState.Added)
                If IsDBNull(row("idCat")) Then Continue For
                Dim link As C1.Data.C1DataRow = links.AddNew()
                link("idCat") = row("idCat")
                link(linkColumn) = row("id")
                link.EndEdit()
            Next
        End Using
    End Sub

End Class
