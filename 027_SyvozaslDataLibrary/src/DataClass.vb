Imports C1.Data.SchemaObjects

''' <summary>
''' The data-set definitions behind C1DataSet.DataSetDef (DataLibrary "slDataLibrary",
''' SchemaClassName "Syvoza.slDataLibrary.DataClass"). Each data set lists its table views: the
''' query that fills the view, the table that Update writes back (Nothing for a read-only view),
''' its key and its identity column. Column names are those the screens bind and read.
''' </summary>
Partial Public Class DataClass
    Implements IDataLibrary

#Region "Colonnes communes"
    Private Const FournMagSimpleCols As String = "SELECT id, type, raison_sociale, initiales, ville, pays, remise, magOptions FROM FournMag"
    Private Const PosteCols As String = "SELECT id, description, assigned, distant, options, idMag, version, reqVersion, modeMAJ, lastExecution, isClosed, CAST(0 AS bit) AS sel FROM Poste"
#End Region

    ''' <summary>
    ''' A new connection with the program's own settings; C1DataSet opens and closes it.
    ''' </summary>
    Public Function CreateConnection() As IDbConnection Implements IDataLibrary.CreateConnection
        Return New SqlClient.SqlConnection(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
    End Function

    ''' <summary>
    ''' Returns Nothing for a name this library does not define.
    ''' </summary>
    Public Function GetDataSetDef(name As String) As DataSetDef Implements IDataLibrary.GetDataSetDef
        Select Case name
            ' --- Postes et magasins
            Case "DSPoste"
                Return DS(name, TV("Poste", PosteCols, "Poste", "id", "id"))
            Case "DSMag"
                Return DS(name, TV("FournMagSimple", FournMagSimpleCols, "FournMag", "id", "id"),
                          TV("FilterMag", "SELECT id, uId FROM FilterMag", "FilterMag", "id,uId"))
            Case "DSMagFilter"
                Return DS(name, TV("CTFilterMag", "SELECT FilterMag.id, FilterMag.uId, FournMag.raison_sociale FROM FilterMag INNER JOIN FournMag ON FournMag.id = FilterMag.id", Nothing, "id,uId"))
            Case "DSMagView"
                Return DS(name, TV("magView", "SELECT idPoste, idMag FROM magView", "magView", "idPoste,idMag"))
            Case "DSMagFull"
                Return DS(name, TV("FournMag", "SELECT * FROM FournMag", "FournMag", "id", "id"))

            ' --- Clients et destinataires
            Case "DSClient"
                Return DS(name, TV("FournMagSimple", FournMagSimpleCols, "FournMag", "id", "id"),
                          TV("FilterCli", "SELECT id, uId FROM FilterCli", "FilterCli", "id,uId"))
            Case "DSClientFilter"
                Return DS(name, TV("CTFilterClient", "SELECT FilterCli.id, FilterCli.uId, FournMag.raison_sociale FROM FilterCli INNER JOIN FournMag ON FournMag.id = FilterCli.id", Nothing, "id,uId"))
            Case "DSCliMag"
                Return DS(name, TV("FournMagSimple", FournMagSimpleCols, "FournMag", "id", "id"),
                          TV("FilterCliMag", "SELECT id, uId FROM FilterCliMag", "FilterCliMag", "id,uId"))
            Case "DSCliMagFilter"
                Return DS(name, TV("CTFilterCliMag", "SELECT FilterCliMag.id, FilterCliMag.uId, FournMag.raison_sociale FROM FilterCliMag INNER JOIN FournMag ON FournMag.id = FilterCliMag.id", Nothing, "id,uId"))
            Case "DSClient_Editor"
                ' The view writes back FournMag; the Client columns are read only.
                Return DS(name, TV("CTClient", "SELECT FournMag.*, Client.idPays, Client.idAgent, Client.devise, Client.modeRegl, Client.encours, Client.livrAdresse, Client.livrAdresse2, Client.livrCodePostal, Client.livrVille, Client.livrPays, Client.numClient, Client.priorite, Client.idZone, Client.dateMandat, Client.typeMandat FROM FournMag LEFT OUTER JOIN Client ON Client.idFournMag = FournMag.id", "FournMag", "id", "id"),
                          TV("Agent", "SELECT id, nom FROM Agent", "Agent", "id", "id"),
                          TV("Pays", "SELECT id, nom FROM Pays", "Pays", "id", "id"))
            Case "DSFournisseur"
                Return DS(name, TV("Fournisseur", "SELECT * FROM FournMag", "FournMag", "id", "id"))
            Case "DSFournSimple"
                Return DS(name, TV("FournMagSimple", FournMagSimpleCols, "FournMag", "id", "id"))

            ' --- Options
            Case "DSMail"
                Return DS(name, TV("Mail", "SELECT id, description, adresse, type, description + ' (' + adresse + ')' AS fullDesc FROM Mail", "Mail", "id", "id"))
            Case "DSOptCompta"
                Return DS(name, TV("OptCompta", "SELECT idMag, nomCompte, numCompte FROM OptCompta", "OptCompta", "idMag,nomCompte"))
            Case "DSVendeurs"
                Return DS(name, TV("Vendeur", "SELECT * FROM Vendeur", "Vendeur", "id", "id"))
            Case "DSAdminOptions"
                Return DS(name, TV("TVA", "SELECT id, tva FROM TVA", "TVA", "id"),
                          TV("TypeRemise", "SELECT id, nom, visible FROM TypeRemise", "TypeRemise", "id"),
                          TV("Devises", "SELECT nom, taux, id FROM Devises", "Devises", "id", "id"),
                          TV("OptPrixRevente", "SELECT id, utilise, formule FROM FormulePR", "FormulePR", "id"))

            ' --- Catégories, gammes, grilles
            Case "DSCatList"
                Return DS(name, TV("Categorie", "SELECT id, nom, IdTva, compteNat, compteExport, compteCE, compteFRExo FROM Categorie", "Categorie", "id", "id"),
                          TV("SousCategorie", "SELECT id, nom, idCat FROM SousCategorie", "SousCategorie", "id", "id"),
                          TV("CTGammeCateg", "SELECT Cat_Gam.idCat AS id, Cat_Gam.idGam, Gamme.nom FROM Cat_Gam INNER JOIN Gamme ON Gamme.id = Cat_Gam.idGam", Nothing, "id,idGam"),
                          TV("CTGrilleCateg", "SELECT Cat_Gri.idCat AS id, Cat_Gri.idGri, Grille.nom FROM Cat_Gri INNER JOIN Grille ON Grille.id = Cat_Gri.idGri", Nothing, "id,idGri"),
                          TV("TVA", "SELECT id, tva FROM TVA", Nothing, "id"))
            Case "DSGamList"
                Return DS(name, TV("Gamme", "SELECT id, nom FROM Gamme", "Gamme", "id", "id"),
                          TV("CTGamCoul", "SELECT gamme.id, couleur.id AS idCoul, couleur.nom AS nomCoul FROM gamme INNER JOIN gam_coul ON gam_coul.idGam = gamme.id INNER JOIN couleur ON couleur.id = gam_coul.idCoul", Nothing, "id,idCoul"))
            Case "DSGriList"
                Return DS(name, TV("Grille", "SELECT id, nom FROM Grille", "Grille", "id", "id"),
                          TV("CTGriTail", "SELECT grille.id, taille.id AS idTail, taille.nom AS nomTail, Gri_Tail.rang FROM grille INNER JOIN Gri_Tail ON Gri_Tail.idGri = grille.id INNER JOIN taille ON taille.id = Gri_Tail.idTail", Nothing, "id,idTail"))
            Case "DSTail"
                Return DS(name, TV("Taille", "SELECT id, nom FROM Taille", "Taille", "id", "id"))
            Case "DSCoul"
                Return DS(name, TV("Couleur", "SELECT id, nom FROM couleur", "couleur", "id", "id"))
            Case "DSCT"
                Return DS(name, TV("couleur", "SELECT id, nom FROM couleur", "couleur", "id", "id"),
                          TV("Taille", "SELECT id, nom FROM Taille", "Taille", "id", "id"))
            ' --- Filtre produits (fournisseur, catégorie, critère, modèle) et couleurs/tailles d'un modèle
            Case "DSModFilter"
                Return DS(name, TV("FournMagSimple", FournMagSimpleCols, Nothing, "id"),
                          TV("Categorie", "SELECT id, nom, IdTva FROM Categorie", Nothing, "id"),
                          TV("SousCategorie", "SELECT id, nom, idCat FROM SousCategorie", Nothing, "id"),
                          TV("Critere", "SELECT id, nom FROM Critere", Nothing, "id"),
                          TV("ModelCritSimple", "SELECT * FROM ModelCritSimple", Nothing, "id"))
            Case "DSModCTL"
                Return DS(name, TV("CTModTail", "SELECT * FROM CTModTail", Nothing, "idMod,idTail"),
                          TV("CTModLong", "SELECT * FROM CTModLong", Nothing, "idMod,idLong"),
                          TV("CTModCoul", "SELECT * FROM CTModCoul", Nothing, "idMod,idCoul"))
            ' --- Étiquettes
            Case "DSEtiqFormat"
                Return DS(name, TV("EtiqFormat", "SELECT * FROM EtiqFormat", "EtiqFormat", "id", "id"))
        End Select
        ' Each area's data sets stand in a partial file of this class (DataClass.<Area>.vb) as a
        ' function <Area>DataSetDef(name) that returns Nothing for a name it does not define.
        For Each m In GetType(DataClass).GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If m.Name.EndsWith("DataSetDef") Then
                Dim def = TryCast(m.Invoke(Me, New Object() {name}), DataSetDef)
                If def IsNot Nothing Then Return def
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function DS(name As String, ParamArray views() As TableViewDef) As DataSetDef
        Return New DataSetDef With {.Name = name,
                                    .TableViews = New List(Of TableViewDef)(views),
                                    .Relations = New List(Of RelationDef)}
    End Function

    ''' <summary>
    ''' primaryKey lists the key columns separated by commas.
    ''' </summary>
    Private Shared Function TV(name As String, selectCommand As String, updateTable As String,
                               primaryKey As String, Optional identityColumn As String = Nothing) As TableViewDef
        Return New TableViewDef With {.Name = name,
                                      .SelectCommand = selectCommand,
                                      .UpdateTable = updateTable,
                                      .PrimaryKey = primaryKey.Split(","c),
                                      .IdentityColumn = identityColumn}
    End Function

End Class
