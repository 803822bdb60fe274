Imports System.Data.Linq
Imports System.Data.Linq.Mapping

' LINQ to SQL entities of dcClientDataContext (tables of the Detail database) that the designer
' file does not hold: only the columns the client documents read or write.
Namespace EClient

    <Table(Name:="dbo.FactureAvoir")>
    Partial Public Class FactureAvoir
        ''' <summary>
        ''' Created without the add and remove actions that ERegl.Reglement passes to its set.
        ''' Adding a delivery note here does not touch the note's idFact, so that column has to be
        ''' set directly.
        ''' </summary>
        Private _LivraisonRetours As New EntitySet(Of LivraisonRetour)
        ''' <summary>
        ''' Filled by the database. LINQ to SQL reads the new value back after SubmitChanges.
        ''' </summary>
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(Name:="type", DbType:="TinyInt NOT NULL")>
        Public Property type As Byte
        <Column(DbType:="VarChar(20)")>
        Public Property numero As String
        <Column(DbType:="DateTime NOT NULL")>
        Public Property dateFact As Date
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property montant As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property montantHT As Decimal
        <Column(DbType:="TinyInt NOT NULL")>
        Public Property etat As Byte
        ''' <summary>
        ''' Links FactureAvoir.id to LivraisonRetour.idFact. A note whose idFact is Nothing appears
        ''' under no invoice.
        ''' </summary>
        <Association(Storage:="_LivraisonRetours", ThisKey:="id", OtherKey:="idFact")>
        Public Property LivraisonRetours As EntitySet(Of LivraisonRetour)
            Get
                Return _LivraisonRetours
            End Get
            Set(value As EntitySet(Of LivraisonRetour))
                ' Assign replaces the contents of the existing set, not the set instance held in
                ' the field.
                _LivraisonRetours.Assign(value)
            End Set
        End Property
    End Class

    <Table(Name:="dbo.LivraisonRetour")>
    Partial Public Class LivraisonRetour
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(Name:="type", DbType:="TinyInt NOT NULL")>
        Public Property type As Byte
        <Column(DbType:="Int NOT NULL")>
        Public Property idMag As Integer
        <Column(DbType:="Int")>
        Public Property idFourn As Integer?
        <Column(DbType:="VarChar(10)")>
        Public Property numero As String
        <Column(DbType:="DateTime NOT NULL")>
        Public Property dateLivr As Date
        <Column(DbType:="Decimal(5,2)")>
        Public Property remise As Decimal?
        ''' <summary>
        ''' The key the LivraisonRetours association of FactureAvoir matches on.
        ''' </summary>
        <Column(DbType:="Int")>
        Public Property idFact As Integer?
        <Column(DbType:="Int")>
        Public Property idZoneTransport As Integer?
    End Class

    <Table(Name:="dbo.LigneLivr")>
    Partial Public Class LigneLivr
        ''' <summary>
        ''' BigInt maps to Long, the same type as Article.id, which idArt refers to.
        ''' </summary>
        <Column(DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Long
        <Column(DbType:="Int NOT NULL")>
        Public Property idLivr As Integer
        <Column(DbType:="BigInt NOT NULL")>
        Public Property idArt As Long
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property quantite As Decimal
        ''' <summary>
        ''' The table column is prixAchatExp. Only the property carries the longer name.
        ''' </summary>
        <Column(Name:="prixAchatExp", DbType:="Decimal(19,2)")>
        Public Property prixAchatExpediteur As Decimal?
        <Column(DbType:="VarChar(30)")>
        Public Property lot As String
    End Class

    <Table(Name:="dbo.LigneLivrLibre")>
    Partial Public Class LigneLivrLibre
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="Int NOT NULL")>
        Public Property idLivr As Integer
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property quantite As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property pa As Decimal
    End Class

    <Table(Name:="dbo.StatClient")>
    Partial Public Class StatClient
        ''' <summary>
        ''' idClient and date together form the key, so there is one row per client and per DateTime
        ''' value. Two different times on the same day are different keys.
        ''' </summary>
        <Column(DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property idClient As Integer
        ''' <summary>
        ''' Brackets are needed because Date is a Visual Basic keyword.
        ''' </summary>
        <Column(Name:="date", DbType:="DateTime NOT NULL", IsPrimaryKey:=True)>
        Public Property [date] As Date
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property totVente As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property totVenteHT As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property totAchat As Decimal
        <Column(DbType:="Int NOT NULL")>
        Public Property nbrVente As Integer
        ''' <summary>
        ''' Decimal, so fractional quantities add to the count.
        ''' </summary>
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property nbrArticle As Decimal
    End Class

    <Table(Name:="dbo.Agent")>
    Partial Public Class Agent
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="VarChar(50) NOT NULL")>
        Public Property nom As String
    End Class

    <Table(Name:="dbo.FournMag")>
    Partial Public Class FournMag
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(Name:="type", DbType:="TinyInt NOT NULL")>
        Public Property type As Byte
        <Column(DbType:="VarChar(32) NOT NULL")>
        Public Property raison_sociale As String
        <Column(DbType:="Int NOT NULL")>
        Public Property typeTVA As Integer
        <Column(DbType:="Int NOT NULL")>
        Public Property idMentionFacture As Integer
    End Class

    <Table(Name:="dbo.Article")>
    Partial Public Class Article
        ''' <summary>
        ''' Not generated by the database: the caller supplies the id on insert. The same holds for
        ''' Model.id.
        ''' </summary>
        <Column(DbType:="BigInt NOT NULL", IsPrimaryKey:=True)>
        Public Property id As Long
        ''' <summary>
        ''' No association is declared, so reaching the Model means writing the join in the query.
        ''' </summary>
        <Column(DbType:="Int")>
        Public Property idMod As Integer?
    End Class

    <Table(Name:="dbo.Model")>
    Partial Public Class Model
        <Column(DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property id As Integer
        <Column(DbType:="VarChar(50)")>
        Public Property nom As String
    End Class

    <Table(Name:="dbo.MentionFacture")>
    Partial Public Class MentionFacture
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(Name:="nom", DbType:="VarChar(25) NOT NULL")>
        Public Property nom As String
        <Column(DbType:="VarChar(500) NOT NULL")>
        Public Property mention As String
    End Class
End Namespace
