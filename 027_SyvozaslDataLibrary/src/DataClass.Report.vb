Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the distribution reports (012 slReport): the category and supplier lists of
    ''' frmRepartBase's filters, read only (the form adds its blank "no filter" rows locally).
    ''' </summary>
    Friend Function ReportDataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSRepart"
                Return DS(name, TV("Categorie", "SELECT id, nom, IdTva AS idTva FROM Categorie", Nothing, "id"),
                          TV("FournMagSimple", FournMagSimpleCols, Nothing, "id"))
            Case Else
                Return Nothing
        End Select
    End Function

End Class
