Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the document screens (028 slBons): the document being shown (DSBon), its
    ''' lines (DSDetailBL, DSDetailBC), the searches (DSRechBL, DSRechBC and the lists of models,
    ''' parcels, operations, open order lines) and the document just entered with its lines
    ''' (DSSaisieBon). Views and tables of CreateDetail.sql (section bons).
    ''' </summary>
    Friend Function BonsDataSetDef(name As String) As DataSetDef
        ' A new definition is built at each call; names are compared as exact strings.
        Select Case name
            Case "DSBon"
                ' An invoice's idMag and idFourn come from the delivery notes whose idFact points
                ' to it. MIN picks one when several notes link: notes of stores 3 and 5 give idMag
                ' 3. With no note, idMag is 0 through ISNULL, while idFourn stays NULL.
                Return DS(name, TV("DetailBL", "SELECT * FROM LivraisonRetour", "LivraisonRetour", "id", "id"),
                          TV("DetailBC", "SELECT * FROM Commande", "Commande", "id", "id"),
                          TV("DetailFacture", "SELECT f.*, ISNULL((SELECT MIN(b.idMag) FROM LivraisonRetour b WHERE b.idFact = f.id), 0) AS idMag, (SELECT MIN(b.idFourn) FROM LivraisonRetour b WHERE b.idFact = f.id) AS idFourn FROM FactureAvoir f", "FactureAvoir", "id", "id"))
            Case "DSDetailBL"
                Return DS(name, TV("LigneDetailBL", "SELECT * FROM LigneDetailBL", Nothing, "id"))
            Case "DSDetailBC"
                Return DS(name, TV("LigneDetailBC", "SELECT * FROM LigneDetailBC", Nothing, "id"))
            Case "DSRechBL"
                Return DS(name, TV("RechLivraison", "SELECT * FROM RechLivraison", Nothing, "id"))
            Case "DSRechBC"
                Return DS(name, TV("RechCommande", "SELECT * FROM RechCommande", Nothing, "id"))
            Case "DSRechModeles"
                Return DS(name, TV("RechModeles", "SELECT * FROM RechModeles", Nothing, "id"))
            Case "DSRechColis"
                Return DS(name, TV("RechColis", "SELECT * FROM RechColis", Nothing, "id"))
            Case "DSOperations"
                Return DS(name, TV("RechOperation", "SELECT * FROM RechOperation", Nothing, "dateOp,idInterne"))
            Case "DSDetailLigneCom"
                Return DS(name, TV("LigneStockCom", "SELECT * FROM LigneStockCom", Nothing, "idCom,idMod"))
            Case "DSSaisieBon"
                ' The rate of a line is reached through article, model, subcategory, category and
                ' TVA, divided by 100. The left joins keep a line whose chain breaks anywhere,
                ' with a rate of 0.
                Dim d = DS(name, TV("BonLivr", "SELECT * FROM LivraisonRetour", "LivraisonRetour", "id", "id"),
                           TV("LigneBonLivr", "SELECT l.*, ISNULL(tv.tva, 0) / 100 AS _txTVA FROM LigneLivr l LEFT OUTER JOIN Article a ON a.id = l.idArt LEFT OUTER JOIN Model m ON m.id = a.idMod LEFT OUTER JOIN SousCategorie sc ON sc.id = m.idSCat LEFT OUTER JOIN Categorie cat ON cat.id = sc.idCat LEFT OUTER JOIN TVA tv ON tv.id = cat.IdTva", Nothing, "id"),
                           TV("BonCom", "SELECT * FROM Commande", "Commande", "id", "id"),
                           TV("LigneBonCom", "SELECT * FROM LigneCommande", Nothing, "id"))
                ' This relation ties the lines to the document just entered through idLivr = id.
                ' Both views it names are defined just above, so renaming one means renaming it
                ' here too.
                d.Relations.Add(New RelationDef With {.Name = "BonLivr_LigneBonLivr", .ParentTableView = "BonLivr", .ChildTableView = "LigneBonLivr",
                                                      .ParentColumns = {"id"}, .ChildColumns = {"idLivr"}})
                ' The same tie for orders, through idCom = id.
                d.Relations.Add(New RelationDef With {.Name = "BonCom_LigneBonCom", .ParentTableView = "BonCom", .ChildTableView = "LigneBonCom",
                                                      .ParentColumns = {"id"}, .ChildColumns = {"idCom"}})
                Return d
            Case Else
                ' A name this section doesn't know gives Nothing.
                Return Nothing
        End Select
    End Function

End Class
