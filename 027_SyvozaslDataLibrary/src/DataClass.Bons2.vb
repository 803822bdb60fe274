Imports C1.Data.SchemaObjects

Partial Public Class DataClass

    ''' <summary>
    ''' Data sets of the invoice screens and the client documents (002 dtBons2): invoice detail
    ''' (due dates, notes, lines by model/article, free lines), the notes to invoice, the searches
    ''' of invoices and client notes, the supplier due-date schedule. Views and tables of
    ''' CreateDetail.sql (sections bons2).
    ''' </summary>
    Friend Function Bons2DataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSDetailFA"
                Return DS(name, TV("EchFact", "SELECT dateEch, montant, id, idFact FROM EchFact", "EchFact", "id", "id"),
                          TV("DetailFactureBL", "SELECT * FROM DetailFactureBL", Nothing, "idBL"))
            Case "DSDetailFA2"
                Return DS(name, TV("DetailFactureModel", "SELECT * FROM DetailFactureModel", Nothing, "idFact,idMod,prixAchat"),
                          TV("DetailFactureArt", "SELECT * FROM DetailFactureArt", Nothing, "idFact,idLivr,idArt"),
                          TV("DetailFactureModelBL", "SELECT * FROM DetailFactureModelBL", Nothing, "idFact,idLivr,idMod,prixAchat"),
                          TV("DetailFactureModelCouleur", "SELECT * FROM DetailFactureModelCouleur", Nothing, "idFact,idMod,nomCoul,prixAchat"),
                          TV("DetailFactureModelCouleurBL", "SELECT * FROM DetailFactureModelCouleurBL", Nothing, "idFact,idLivr,idMod,nomCoul,prixAchat"))
            Case "DSDetailFALibre"
                Return DS(name, TV("DetailFactureLibre", "SELECT * FROM DetailFactureLibre", Nothing, "id"),
                          TV("EchFact", "SELECT dateEch, montant, id, idFact FROM EchFact", "EchFact", "id", "id"))
            Case "DSFactBL"
                Return DS(name, TV("ListBL", "SELECT * FROM ListBL", Nothing, "idLivr,txTVA"))
            Case "DSFactBLInterne"
                ' The internal invoice takes its discount from the destination store (cCalcFact):
                ' a transfer's own discount is already taken off its amounts here.
                Return DS(name, TV("ListeBLInterne", "SELECT idLivr, idFourn, idMag, [type], txTVA, obs, totAtypique, quantite, montantHTAvecRemise AS montantHT, montantHTAvecRemise * txTVA / 100 AS montantTVA FROM ListBL", Nothing, "idLivr,txTVA"))
            Case "DSFactBLClient"
                Return DS(name, TV("ListBLClient", "SELECT * FROM ListBLClient", Nothing, "idLivr,txTVA"))
            Case "DSRechBLClient"
                Return DS(name, TV("RechLivClient", "SELECT * FROM RechLivClient", Nothing, "id"))
            Case "DSRechBLI"
                Return DS(name, TV("RechLivInterne", "SELECT * FROM RechLivInterne", Nothing, "id"))
            Case "DSRechFacture"
                Return DS(name, TV("RechFacture", "SELECT * FROM RechFacture", Nothing, "id"),
                          TV("RechFactureEch", "SELECT * FROM RechFactureEch", Nothing, "id,dateEch"))
            Case "DSRechFactureClient"
                Return DS(name, TV("RechFactureClient", "SELECT * FROM RechFactureClient", Nothing, "id,dateEch"),
                          TV("RechFactureClientLibre", "SELECT * FROM RechFactureClientLibre", Nothing, "id,dateEch"))
            Case "DSRechFactureI"
                Return DS(name, TV("RechFactureInterne", "SELECT * FROM RechFactureInterne", Nothing, "id"))
            Case "DSEchFourn"
                Return DS(name, TV("EchFournisseur", "SELECT * FROM EchFournisseur", Nothing, "idFact,dateEch"))
            Case Else
                Return Nothing
        End Select
    End Function

End Class
