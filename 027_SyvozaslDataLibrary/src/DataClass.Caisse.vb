Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the till (013 Caisse): the articles and this shop's stock kept for the offline
    ''' mode (views CaisseBackup, CaisseBackupStocks), read only. The stocks are those of the
    ''' user's store filter (FilterMag), which cCaisseBackup sets to this shop before the fill.
    ''' </summary>
    Friend Function CaisseDataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSCaisseBackup"
                Return DS(name, TV("CaisseBackup", "SELECT * FROM CaisseBackup", Nothing, "idArt"),
                          TV("CaisseBackupStocks", "SELECT * FROM CaisseBackupStocks WHERE idMag IN (SELECT id FROM FilterMag WHERE uId = dbo.FidelUserId())", Nothing, "idArt"))
            Case Else
                Return Nothing
        End Select
    End Function

End Class
