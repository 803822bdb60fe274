Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the till (013 Caisse): the articles and this shop's stock kept for the offline
    ''' mode (views CaisseBackup, CaisseBackupStocks), read only.
    ''' </summary>
    Friend Function CaisseDataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSCaisseBackup"
                Dim idMag As Integer = If(Syvoza.slBase.defs.MyPoste Is Nothing, 0, Syvoza.slBase.defs.MyPoste.IdMag)
                Return DS(name, TV("CaisseBackup", "SELECT * FROM CaisseBackup", Nothing, "idArt"),
                          TV("CaisseBackupStocks", "SELECT * FROM CaisseBackupStocks WHERE idMag = " & idMag.ToString, Nothing, "idArt"))
            Case Else
                Return Nothing
        End Select
    End Function

End Class
