Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the till (013 Caisse): the articles and this shop's stock kept for the offline
    ''' mode (views CaisseBackup, CaisseBackupStocks), read only. The stocks are those of the
    ''' user's store filter (FilterMag), which cCaisseBackup sets to this shop before the fill.
    ''' The back office's restocking (001 frmReassort): the till's sales per store and article of
    ''' the user's stores and period (view CaisseArticlesVendus), read only.
    ''' </summary>
    Friend Function CaisseDataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSCaisseBackup"
                Return DS(name, TV("CaisseBackup", "SELECT * FROM CaisseBackup", Nothing, "idArt"),
                          TV("CaisseBackupStocks", "SELECT * FROM CaisseBackupStocks WHERE idMag IN (SELECT id FROM FilterMag WHERE uId = dbo.FidelUserId())", Nothing, "idArt"))
            Case "DSCaisseArticlesVendus"
                Return DS(name, TV("CaisseArticlesVendus", "SELECT * FROM CaisseArticlesVendus", Nothing, "idMag,idArt"))
            Case Else
                Return Nothing
        End Select
    End Function

End Class
