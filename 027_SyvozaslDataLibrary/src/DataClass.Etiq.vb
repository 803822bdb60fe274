Imports C1.Data.SchemaObjects

''' <summary>
''' Data sets of the labels (022 slEtiq): the print lists read by the label printing and the
''' pending-label screens. The views (020 db/CreateDetail.sql) give the columns in the order the
''' label fields read them.
''' </summary>
Partial Public Class DataClass

    Friend Function EtiqDataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSEtiqPrint"
                Return DS(name, TV("EtiqPrintList", "SELECT * FROM EtiqPrintList", Nothing, "id"))
            Case "DSFidelPrint"
                Return DS(name, TV("FidelPrintList", "SELECT * FROM FidelPrintList", Nothing, "id"))
            Case "DSColisPrint"
                Return DS(name, TV("ColisPrintList", "SELECT * FROM ColisPrintList", Nothing, "id"),
                          TV("ColisPrintPlanche", "SELECT * FROM ColisPrintPlanche", Nothing, "id"))
            Case Else
                Return Nothing
        End Select
    End Function

End Class
