Imports Syvoza.slConnect.defs

''' <summary>
''' What the entry screens (frmCommande by grid, frmSaisieCB by scan or code file) write: one
''' document of a TypeBon with its lines, as an order (Commande/LigneCommande) or as a delivery
''' note (LivraisonRetour/LigneLivr).
''' </summary>
Public Class cBonEntry

    Public Class Ligne
        Public idArt As Long
        Public code As String
        Public designation As String
        Public quantite As Decimal
        Public prixAchat As Decimal
        Public prixVente As Decimal
        ''' <summary>The sender's purchase price, which a transfer's pricing starts from (PrixRetro).</summary>
        Public prixAchatExp As Decimal
    End Class

    ''' <summary>True when the TypeBon is an order (supplier, internal or client).</summary>
    Public Shared Function IsCommande(ByVal typeDeBon As TypeBon) As Boolean
        Return typeDeBon = TypeBon.Commande OrElse typeDeBon = TypeBon.CommandeRetro OrElse typeDeBon = TypeBon.CommandeClient
    End Function

    ''' <summary>Delivery-note type stored for an entry TypeBon.</summary>
    Public Shared Function TypeBL(ByVal typeDeBon As TypeBon) As TypeBonLivraison
        Select Case typeDeBon
            Case TypeBon.Retour, TypeBon.Avoir : Return TypeBonLivraison.Retour
            Case TypeBon.Retro : Return TypeBonLivraison.Retrocession
            Case TypeBon.SortieStock : Return TypeBonLivraison.SortieStock
            Case TypeBon.CreationStock : Return TypeBonLivraison.CreationStock
            Case TypeBon.LivraisonClient, TypeBon.FactureClient : Return TypeBonLivraison.LivraisonClient
            Case TypeBon.RetourClient, TypeBon.AvoirClient : Return TypeBonLivraison.RetourClient
            Case Else : Return TypeBonLivraison.Livraison
        End Select
    End Function

    ''' <summary>True when the note takes the goods out of the store's stock.</summary>
    Public Shared Function IsSortie(ByVal typeDeBon As TypeBon) As Boolean
        Select Case TypeBL(typeDeBon)
            Case TypeBonLivraison.Retour, TypeBonLivraison.Retrocession, TypeBonLivraison.SortieStock, TypeBonLivraison.LivraisonClient
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>Article of a code: its barcode, else its id; Nothing when unknown.</summary>
    Public Shared Function FindArticle(ByVal code As String, ByVal idMag As Integer) As Ligne
        Using cpe As New cProcExec("GetArtFromCode")
            cpe.AddParam("code", code, 15, ParameterDirection.Input)
            cpe.AddParam("idMag", idMag)
            cpe.AddParam("idArt", 0L, ParameterDirection.Output)
            cpe.AddParam("designation", "", 255, ParameterDirection.Output)
            cpe.AddParam("pa", 0D, ParameterDirection.Output)
            cpe.AddParam("pv", 0D, ParameterDirection.Output)
            cpe.Exec()
            Dim idArt = cpe.LngParamValue("idArt")
            If idArt <= 0 Then Return Nothing
            Return New Ligne With {.idArt = idArt, .code = code, .designation = cpe.StrParamValue("designation"),
                                   .prixAchat = CDec(cpe.DblParamValue("pa")), .prixVente = CDec(cpe.DblParamValue("pv")), .prixAchatExp = CDec(cpe.DblParamValue("pa"))}
        End Using
    End Function

    ''' <summary>
    ''' Writes the document and returns its id: an order (AddBC/AddLigneBC) or a delivery note
    ''' (AddBL/AddLigneBL). The note is written with tempo = 1 when tempo, for a validation that
    ''' follows (detail screen); otherwise its stock is applied at once.
    ''' </summary>
    Public Shared Function Save(ByVal typeDeBon As TypeBon, ByVal idMag As Integer, ByVal idFourn As Integer, ByVal numero As String, ByVal dateBon As Date,
                                ByVal remise As Decimal, ByVal obs As String, ByVal lignes As IEnumerable(Of Ligne), ByVal tempo As Boolean) As Integer
        Dim id As Integer
        If IsCommande(typeDeBon) Then
            Using cpe As New cProcExec("AddBC")
                cpe.AddParam("idMag", idMag)
                cpe.AddParam("idFourn", idFourn)
                cpe.AddParam("numero", numero, 10, ParameterDirection.Input)
                cpe.AddParam("dateCom", dateBon)
                cpe.AddParam("remise", remise)
                cpe.AddParam("obs", obs, 300, ParameterDirection.Input)
                cpe.AddParam("interne", typeDeBon = TypeBon.CommandeRetro)
                cpe.AddParam("id", 0, ParameterDirection.Output)
                cpe.Exec()
                id = cpe.IntParamValue("id")
            End Using
            For Each l In lignes
                Using cpe As New cProcExec("AddLigneBC")
                    cpe.AddParam("idCom", id)
                    cpe.AddParam("idArt", l.idArt)
                    cpe.AddParam("quantite", l.quantite)
                    cpe.AddParam("prixAchat", l.prixAchat)
                    cpe.AddParam("prixVente", l.prixVente)
                    cpe.Exec()
                End Using
            Next
        Else
            Using cpe As New cProcExec("AddBL")
                cpe.AddParam("type", CInt(TypeBL(typeDeBon)))
                cpe.AddParam("idMag", idMag)
                cpe.AddParam("idFourn", If(idFourn > 0, CObj(idFourn), DBNull.Value))
                cpe.AddParam("numero", numero, 20, ParameterDirection.Input)
                cpe.AddParam("dateLivr", dateBon)
                cpe.AddParam("pointe", False)
                cpe.AddParam("idFact", DBNull.Value)
                cpe.AddParam("totAtypique", 0D)
                cpe.AddParam("remise", remise)
                cpe.AddParam("comRetro", 1D)
                cpe.AddParam("obs", obs, 300, ParameterDirection.Input)
                cpe.AddParam("id", 0, ParameterDirection.Output)
                cpe.Exec()
                id = cpe.IntParamValue("id")
            End Using
            For Each l In lignes
                Using cpe As New cProcExec("AddLigneBL")
                    cpe.AddParam("idLivr", id)
                    cpe.AddParam("idArt", l.idArt)
                    cpe.AddParam("quantite", l.quantite)
                    cpe.AddParam("prixAchat", l.prixAchat)
                    cpe.AddParam("prixVente", l.prixVente)
                    ' The sender's purchase price, where a store sends the goods.
                    cpe.AddParam("prixAchatExp", If(IsSortie(typeDeBon), l.prixAchatExp, 0D))
                    cpe.Exec()
                End Using
            Next
            If tempo Then
                Using cpe As New cProcExec("SetBLTempo")
                    cpe.AddParam("idBL", id)
                    cpe.AddParam("tempo", True)
                    cpe.Exec()
                End Using
            Else
                ApplyStock(typeDeBon, id)
            End If
        End If
        Return id
    End Function

    ''' <summary>
    ''' Purchase prices of a transfer's lines by the pricing picked (frmReassortRetro): the
    ''' sender's purchase price, that price with a margin in percent, or the receiving store's
    ''' average purchase price.
    ''' </summary>
    Public Shared Sub PrixRetro(ByVal lignes As IEnumerable(Of Ligne), ByVal typeRetro As TypeRetro, ByVal marge As Double, ByVal idDest As Integer)
        Using dc As New dcBonsDataContext(gDBConfigMgr.cxString)
            For Each l In lignes
                Dim idArt = l.idArt
                Select Case typeRetro
                    Case TypeRetro.AvecMarge
                        l.prixAchat = Math.Round(l.prixAchatExp * CDec(1 + marge / 100), 2, MidpointRounding.AwayFromZero)
                    Case TypeRetro.SansChangerPAMDestinataire
                        l.prixAchat = (From s In dc.StockMags Where s.idArt = idArt AndAlso s.idMag = idDest Select s.prixAchatMoy).FirstOrDefault()
                    Case Else
                        l.prixAchat = l.prixAchatExp
                End Select
            Next
        End Using
    End Sub

    ''' <summary>Stock moves of a validated delivery note of this TypeBon.</summary>
    Public Shared Sub ApplyStock(ByVal typeDeBon As TypeBon, ByVal idBL As Integer)
        cToolsBon.DoAddStockFromBL(idBL, IsSortie(typeDeBon), typeDeBon = TypeBon.Livraison OrElse typeDeBon = TypeBon.Retro, False, typeDeBon = TypeBon.Retro)
    End Sub

End Class
