Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of 018 dtStock: article/model history, stock on order, thresholds. The views are
    ''' those of CreateDetail.sql (dtStock block); ZoomSeuil is written back through UpdateSeuilArt
    ''' by the screen itself, the others are read only.
    ''' </summary>
    Friend Function DtStockDataSetDef(name As String) As DataSetDef
        ' Each case builds a fresh definition; the SQL here has no WHERE clause, so any filtering
        ' is left to the views themselves.
        Select Case name
            Case "DSHistArt"
                ' The article history groups five views side by side: purchases, inventories,
                ' tickets, sales and deferred sales. They share one data set, so a single fill
                ' brings them all.
                Return DS(name, TV("HistAchatArt", "SELECT * FROM HistAchatArt", Nothing, "idLivr,idArt"),
                          TV("HistInventArt", "SELECT * FROM HistInventArt", Nothing, "idLog,idArt"),
                          TV("HistTicketArt", "SELECT * FROM HistTicketArt", Nothing, "idLigne"),
                          TV("HistVenteArt", "SELECT * FROM HistVenteArt", Nothing, "idStat"),
                          TV("HistVentesDiffArt", "SELECT * FROM HistVentesDiffArt", Nothing, "idLigne"))
            Case "DSRechStockCom"
                Return DS(name, TV("RechStockCom", "SELECT * FROM RechStockCom", Nothing, "idLigne"),
                          TV("RechStockComGC", "SELECT * FROM RechStockComGC", Nothing, "idLigne"))
            Case "DSDetailLigneBon"
                ' Six zoom views come in pairs, each with its GC counterpart: the order line, its
                ' deliveries and its settlements.
                Return DS(name, TV("ZoomLigneStockCom", "SELECT * FROM ZoomLigneStockCom", Nothing, "idLigne"),
                          TV("ZoomLigneStockComLiv", "SELECT * FROM ZoomLigneStockComLiv", Nothing, "idLigne"),
                          TV("ZoomLigneStockComRegl", "SELECT * FROM ZoomLigneStockComRegl", Nothing, "idLigne"),
                          TV("ZoomLigneStockComGC", "SELECT * FROM ZoomLigneStockComGC", Nothing, "idLigne"),
                          TV("ZoomLigneStockComLivGC", "SELECT * FROM ZoomLigneStockComLivGC", Nothing, "idLigne"),
                          TV("ZoomLigneStockComReglGC", "SELECT * FROM ZoomLigneStockComReglGC", Nothing, "idLigne"))
            Case "DSRepartStockComGC"
                ' Both views are sorted by store, so rows come grouped by idMag in the order they
                ' are read.
                Return DS(name, TV("RepartStockComGC", "SELECT * FROM RepartStockComGC ORDER BY idMag", Nothing, "idMag,idArt"),
                          TV("RepartStockComMag", "SELECT * FROM RepartStockComMag ORDER BY idMag", Nothing, "idMag,idArt"))
            Case "DSRechSeuil2"
                ' The threshold search pairs the thresholds with the matching order view, over the
                ' same article and store columns.
                Return DS(name, TV("RechSeuil2", "SELECT * FROM RechSeuil2", Nothing, "idArt,idMag"),
                          TV("RechSeuilCom2", "SELECT * FROM RechSeuilCom2", Nothing, "idArt,idMag"))
            Case "DSZoomSeuil"
                Return DS(name, TV("ZoomSeuil", "SELECT * FROM ZoomSeuil", Nothing, "idArt,idMag"))
            Case Else
                ' Any other name gives Nothing.
                Return Nothing
        End Select
    End Function

End Class
