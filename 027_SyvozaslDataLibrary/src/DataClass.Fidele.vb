Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the loyalty cards (001 frmFidelRecherche). The views are those of
    ''' CreateDetail.sql (fidelRech...), read only; the screens' filters go to their WHERE.
    ''' </summary>
    Friend Function FideleDataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSFidelRech"
                Return DS(name, TV("fidelRech", "SELECT * FROM fidelRech", Nothing, "id"),
                          TV("fidelRechPeriode", "SELECT * FROM fidelRechPeriode", Nothing, "id"),
                          TV("fidelRechLastMag", "SELECT * FROM fidelRechLastMag", Nothing, "id"),
                          TV("fidelRechPeriodeLastMag", "SELECT * FROM fidelRechPeriodeLastMag", Nothing, "id"))
            Case Else
                Return Nothing
        End Select
    End Function

End Class
