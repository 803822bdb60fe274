Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the stock screens (011 slStock). The views are those of CreateDetail.sql
    ''' (RechArt..., ZoomStock, InventRech...), read only; the screens' filters go to their WHERE.
    ''' </summary>
    Friend Function StockDataSetDef(name As String) As DataSetDef
        ' Every view in this function has Nothing as its update table, so none of these data sets
        ' writes back. Each key matches the view's grain: an article id, a model and colour pair,
        ' a model, or a store paired with an article or model.
        Select Case name
            Case "DSStockArt"
                Return DS(name, TV("RechArt", "SELECT * FROM RechArt", Nothing, "id"),
                          TV("RechArtCoul", "SELECT * FROM RechArtCoul", Nothing, "idMod,idCoul"),
                          TV("RechStock", "SELECT * FROM RechStock", Nothing, "idMod"),
                          TV("RechArtEffacables", "SELECT * FROM RechArtEffacables", Nothing, "id"),
                          TV("RechArtEffaces", "SELECT * FROM RechArtEffaces", Nothing, "id"),
                          TV("RechArtCoulEffacables", "SELECT * FROM RechArtCoulEffacables", Nothing, "idMod,idCoul"),
                          TV("RechArtCoulEffaces", "SELECT * FROM RechArtCoulEffaces", Nothing, "idMod,idCoul"),
                          TV("RechModEffacables", "SELECT * FROM RechModEffacables", Nothing, "idMod"),
                          TV("RechModEffaces", "SELECT * FROM RechModEffaces", Nothing, "idMod"))
            ' The key is written as idArt,idMag here but as idMag,idArt for InventRechArt. TV
            ' keeps the order written, so the two PrimaryKey arrays differ in order.
            Case "DSZoomStock"
                Return DS(name, TV("ZoomStock", "SELECT * FROM ZoomStock", Nothing, "idArt,idMag"))
            Case "DSInventComp"
                Return DS(name, TV("InventRechArt", "SELECT * FROM InventRechArt", Nothing, "idMag,idArt"))
            Case "DSInventStock"
                Return DS(name, TV("InventRechStock", "SELECT * FROM InventRechStock", Nothing, "idMag,idMod"))
            ' Nothing for an unknown name lets GetDataSetDef move on to the next area function.
            Case Else
                Return Nothing
        End Select
    End Function

End Class
