' LINQ to SQL rows of the tables that Article, LivraisonRetour, VenteDiff and InventLogDetail link to
' (dbo.LigneLivr, FournMag, TicketLigne, StockMag, StatVente, StatAchat, InventLog): the columns of
' CreateDetail.sql that this part reads, and the links the existing entities set from their side.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' Maps dbo.LigneLivr. Each row links to one Article through idArt and to one LivraisonRetour
''' through idLivr. Both links are declared as foreign keys on this side, so this row holds the key
''' values that LINQ to SQL writes.
''' </summary>
<Table(Name:="dbo.LigneLivr")> _
Public Class LigneLivr

    Private _id As Long
    Private _idLivr As Integer
    Private _idArt As Long
    Private _quantite As Decimal
    Private _prixAchat As Decimal
    Private _prixVente As Decimal
    Private _prixAchatExp As Decimal
    Private _lot As String
    ''' <summary>
    ''' EntityRef is a structure, so Nothing here gives its default value. Entity reads Nothing
    ''' until LINQ to SQL loads the linked Article on first access, or until the Article setter
    ''' assigns one.
    ''' </summary>
    Private _Article As EntityRef(Of Article) = Nothing
    Private _LivraisonRetour As EntityRef(Of LivraisonRetour) = Nothing

    ''' <summary>
    ''' With IsDbGenerated and AutoSync.OnInsert, id is left out of the INSERT. After SubmitChanges
    ''' the identity value the server created is read back into _id, so a value set here before the
    ''' insert is not the one the row receives.
    ''' </summary>
    <Column(Storage:="_id", Name:="[id]", DbType:="BigInt NOT NULL IDENTITY", AutoSync:=AutoSync.OnInsert, IsDbGenerated:=True, IsPrimaryKey:=True)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            Me._id = value
        End Set
    End Property

    <Column(Storage:="_idLivr", Name:="[idLivr]", DbType:="Int NOT NULL")> _
    Public Property idLivr() As Integer
        Get
            Return Me._idLivr
        End Get
        Set(ByVal value As Integer)
            Me._idLivr = value
        End Set
    End Property

    ''' <summary>
    ''' The Storage string names the field that LINQ to SQL reads and fills directly, bypassing the
    ''' setter. Renaming _idArt therefore means updating this attribute as well.
    ''' </summary>
    <Column(Storage:="_idArt", Name:="[idArt]", DbType:="BigInt NOT NULL")> _
    Public Property idArt() As Long
        Get
            Return Me._idArt
        End Get
        Set(ByVal value As Long)
            Me._idArt = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal(19,2) keeps two decimals and at most 17 digits before the point (19 - 2). The same
    ''' mapping is used for every quantity and price in these tables.
    ''' </summary>
    <Column(Storage:="_quantite", Name:="[quantite]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(ByVal value As Decimal)
            Me._quantite = value
        End Set
    End Property

    <Column(Storage:="_prixAchat", Name:="[prixAchat]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property prixAchat() As Decimal
        Get
            Return Me._prixAchat
        End Get
        Set(ByVal value As Decimal)
            Me._prixAchat = value
        End Set
    End Property

    <Column(Storage:="_prixVente", Name:="[prixVente]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property prixVente() As Decimal
        Get
            Return Me._prixVente
        End Get
        Set(ByVal value As Decimal)
            Me._prixVente = value
        End Set
    End Property

    <Column(Storage:="_prixAchatExp", Name:="[prixAchatExp]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property prixAchatExp() As Decimal
        Get
            Return Me._prixAchatExp
        End Get
        Set(ByVal value As Decimal)
            Me._prixAchatExp = value
        End Set
    End Property

    ''' <summary>
    ''' lot is the only nullable column of LigneLivr. As VarChar(30), a value longer than 30
    ''' characters is refused by SQL Server when the row is written.
    ''' </summary>
    <Column(Storage:="_lot", Name:="[lot]", DbType:="VarChar(30)", CanBeNull:=True)> _
    Public Property lot() As String
        Get
            Return Me._lot
        End Get
        Set(ByVal value As String)
            Me._lot = value
        End Set
    End Property

    ''' <summary>
    ''' ThisKey and OtherKey name members, not columns: idArt on this class and id on Article.
    ''' Renaming either property without changing this attribute breaks the join.
    ''' </summary>
    <Association(Name:="Article_LigneLivr", Storage:="_Article", ThisKey:="idArt", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Article() As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            ' The parent's set calls this when a row is added to it; the key follows the parent.
            Me._Article.Entity = value
            ' Assigning Nothing clears the link but leaves _idArt at its previous value. The row
            ' then still carries the former article's key when it is saved.
            If value IsNot Nothing Then Me._idArt = value.id
        End Set
    End Property

    <Association(Name:="LivraisonRetour_LigneLivr", Storage:="_LivraisonRetour", ThisKey:="idLivr", OtherKey:="id", IsForeignKey:=True)> _
    Public Property LivraisonRetour() As LivraisonRetour
        Get
            Return Me._LivraisonRetour.Entity
        End Get
        Set(ByVal value As LivraisonRetour)
            ' The parent's set calls this when a row is added to it; the key follows the parent.
            Me._LivraisonRetour.Entity = value
            ' The same rule holds here: _idLivr changes only when a LivraisonRetour is given, and
            ' is kept as it was when Nothing is assigned.
            If value IsNot Nothing Then Me._idLivr = value.id
        End Set
    End Property

End Class

''' <summary>
''' Maps dbo.FournMag. It is only the parent side of its links: a set of VenteDiff rows and two sets
''' of LivraisonRetour rows, each joined on a different column of the child table.
''' </summary>
<Table(Name:="dbo.FournMag")> _
Public Class FournMag

    Private _id As Integer
    Private _type As Byte
    Private _raison_sociale As String
    Private _societe As String
    Private _initiales As String
    Private _ville As String
    Private _nomCourt As String
    ''' <summary>
    ''' The sets are created together with the object, so their getters never return Nothing. On an
    ''' object not loaded through a DataContext they start empty.
    ''' </summary>
    Private _VenteDiffs As New EntitySet(Of VenteDiff)
    Private _LivraisonRetours As New EntitySet(Of LivraisonRetour)
    ''' <summary>
    ''' This is a second set over the same child table. _LivraisonRetours gathers rows whose idMag
    ''' equals this id, and this one gathers rows whose idFourn equals it. For example, a row with
    ''' idMag 12 and idFourn 12 appears in both sets of FournMag 12.
    ''' </summary>
    Private _LivraisonRetours1 As New EntitySet(Of LivraisonRetour)

    <Column(Storage:="_id", Name:="[id]", DbType:="Int NOT NULL IDENTITY", AutoSync:=AutoSync.OnInsert, IsDbGenerated:=True, IsPrimaryKey:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            Me._id = value
        End Set
    End Property

    ''' <summary>
    ''' The brackets let a keyword serve as both the VB property name and the column name. TinyInt
    ''' maps to Byte, so only 0 to 255 fit.
    ''' </summary>
    <Column(Storage:="_type", Name:="[type]", DbType:="TinyInt NOT NULL")> _
    Public Property [type]() As Byte
        Get
            Return Me._type
        End Get
        Set(ByVal value As Byte)
            Me._type = value
        End Set
    End Property

    ''' <summary>
    ''' The column is NOT NULL and has no CanBeNull, so raison_sociale must hold a string before
    ''' insert. VarChar(32) limits it to 32 characters.
    ''' </summary>
    <Column(Storage:="_raison_sociale", Name:="[raison_sociale]", DbType:="VarChar(32) NOT NULL")> _
    Public Property raison_sociale() As String
        Get
            Return Me._raison_sociale
        End Get
        Set(ByVal value As String)
            Me._raison_sociale = value
        End Set
    End Property

    <Column(Storage:="_societe", Name:="[societe]", DbType:="VarChar(50)", CanBeNull:=True)> _
    Public Property societe() As String
        Get
            Return Me._societe
        End Get
        Set(ByVal value As String)
            Me._societe = value
        End Set
    End Property

    <Column(Storage:="_initiales", Name:="[initiales]", DbType:="VarChar(5)", CanBeNull:=True)> _
    Public Property initiales() As String
        Get
            Return Me._initiales
        End Get
        Set(ByVal value As String)
            Me._initiales = value
        End Set
    End Property

    <Column(Storage:="_ville", Name:="[ville]", DbType:="VarChar(32)", CanBeNull:=True)> _
    Public Property ville() As String
        Get
            Return Me._ville
        End Get
        Set(ByVal value As String)
            Me._ville = value
        End Set
    End Property

    <Column(Storage:="_nomCourt", Name:="[nomCourt]", DbType:="VarChar(10)", CanBeNull:=True)> _
    Public Property nomCourt() As String
        Get
            Return Me._nomCourt
        End Get
        Set(ByVal value As String)
            Me._nomCourt = value
        End Set
    End Property

    ''' <summary>
    ''' VenteDiff rows are matched on VenteDiff.idMag = id. There is no IsForeignKey on this side,
    ''' so the key value lives on the VenteDiff row.
    ''' </summary>
    <Association(Name:="FournMag_VenteDiff", Storage:="_VenteDiffs", ThisKey:="id", OtherKey:="idMag")> _
    Public Property VenteDiffs() As EntitySet(Of VenteDiff)
        Get
            Return Me._VenteDiffs
        End Get
        Set(ByVal value As EntitySet(Of VenteDiff))
            ' Assign replaces the contents of the existing set with the given entities instead of
            ' swapping the set object. A reference to the set taken earlier therefore sees the new
            ' rows.
            Me._VenteDiffs.Assign(value)
        End Set
    End Property

    <Association(Name:="FournMag_LivraisonRetour", Storage:="_LivraisonRetours", ThisKey:="id", OtherKey:="idMag")> _
    Public Property LivraisonRetours() As EntitySet(Of LivraisonRetour)
        Get
            Return Me._LivraisonRetours
        End Get
        Set(ByVal value As EntitySet(Of LivraisonRetour))
            Me._LivraisonRetours.Assign(value)
        End Set
    End Property

    <Association(Name:="FournMag_LivraisonRetour1", Storage:="_LivraisonRetours1", ThisKey:="id", OtherKey:="idFourn")> _
    Public Property LivraisonRetours1() As EntitySet(Of LivraisonRetour)
        Get
            Return Me._LivraisonRetours1
        End Get
        Set(ByVal value As EntitySet(Of LivraisonRetour))
            Me._LivraisonRetours1.Assign(value)
        End Set
    End Property

End Class

''' <summary>
''' Maps dbo.TicketLigne, whose only link is to Article. Its key column is named idArticle rather
''' than idArt, and the ThisKey of the association below follows that name.
''' </summary>
<Table(Name:="dbo.TicketLigne")> _
Public Class TicketLigne

    Private _id As Long
    Private _idTicket As Integer
    Private _idArticle As Long
    Private _quantite As Decimal
    Private _pVente As Decimal
    Private _remise As Decimal
    Private _TVA As Decimal
    Private _pAchat As Decimal
    Private _typeSpecial As Integer
    Private _Article As EntityRef(Of Article) = Nothing

    ''' <summary>
    ''' BigInt identity maps to Long here. As with LigneLivr, the id is known only after the insert
    ''' has been submitted.
    ''' </summary>
    <Column(Storage:="_id", Name:="[id]", DbType:="BigInt NOT NULL IDENTITY", AutoSync:=AutoSync.OnInsert, IsDbGenerated:=True, IsPrimaryKey:=True)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            Me._id = value
        End Set
    End Property

    <Column(Storage:="_idTicket", Name:="[idTicket]", DbType:="Int NOT NULL")> _
    Public Property idTicket() As Integer
        Get
            Return Me._idTicket
        End Get
        Set(ByVal value As Integer)
            Me._idTicket = value
        End Set
    End Property

    <Column(Storage:="_idArticle", Name:="[idArticle]", DbType:="BigInt NOT NULL")> _
    Public Property idArticle() As Long
        Get
            Return Me._idArticle
        End Get
        Set(ByVal value As Long)
            Me._idArticle = value
        End Set
    End Property

    <Column(Storage:="_quantite", Name:="[quantite]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(ByVal value As Decimal)
            Me._quantite = value
        End Set
    End Property

    <Column(Storage:="_pVente", Name:="[pVente]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pVente() As Decimal
        Get
            Return Me._pVente
        End Get
        Set(ByVal value As Decimal)
            Me._pVente = value
        End Set
    End Property

    <Column(Storage:="_remise", Name:="[remise]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property remise() As Decimal
        Get
            Return Me._remise
        End Get
        Set(ByVal value As Decimal)
            Me._remise = value
        End Set
    End Property

    <Column(Storage:="_TVA", Name:="[TVA]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property TVA() As Decimal
        Get
            Return Me._TVA
        End Get
        Set(ByVal value As Decimal)
            Me._TVA = value
        End Set
    End Property

    <Column(Storage:="_pAchat", Name:="[pAchat]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pAchat() As Decimal
        Get
            Return Me._pAchat
        End Get
        Set(ByVal value As Decimal)
            Me._pAchat = value
        End Set
    End Property

    <Column(Storage:="_typeSpecial", Name:="[typeSpecial]", DbType:="Int NOT NULL")> _
    Public Property typeSpecial() As Integer
        Get
            Return Me._typeSpecial
        End Get
        Set(ByVal value As Integer)
            Me._typeSpecial = value
        End Set
    End Property

    <Association(Name:="Article_TicketLigne", Storage:="_Article", ThisKey:="idArticle", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Article() As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            ' The parent's set calls this when a row is added to it; the key follows the parent.
            Me._Article.Entity = value
            ' _idArticle is a Long that cannot be null, so assigning Nothing leaves it at its old
            ' value rather than setting it to zero.
            If value IsNot Nothing Then Me._idArticle = value.id
        End Set
    End Property

End Class

''' <summary>
''' Maps dbo.StockMag, which has no identity. Its key is the pair idArt plus idMag, so there is one
''' row per pair. Article 7 with idMag 2 and article 7 with idMag 3 are two rows, while a second row
''' for (7, 2) collides on the key.
''' </summary>
<Table(Name:="dbo.StockMag")> _
Public Class StockMag

    Private _idArt As Long
    Private _idMag As Integer
    Private _quantite As Decimal
    Private _prixAchatMoy As Decimal
    Private _prixVente As Decimal
    Private _alarm1 As Decimal
    Private _alarm2 As Decimal
    Private _alarm3 As Decimal
    Private _Article As EntityRef(Of Article) = Nothing

    ''' <summary>
    ''' idArt is half of the composite key, and the Article setter writes this field. Linking a new
    ''' StockMag to an Article therefore decides the key it is inserted under.
    ''' </summary>
    <Column(Storage:="_idArt", Name:="[idArt]", DbType:="BigInt NOT NULL", IsPrimaryKey:=True)> _
    Public Property idArt() As Long
        Get
            Return Me._idArt
        End Get
        Set(ByVal value As Long)
            Me._idArt = value
        End Set
    End Property

    ''' <summary>
    ''' This is the other half of the key. Nothing in this class sets it from a parent object, so it
    ''' must be assigned before insert.
    ''' </summary>
    <Column(Storage:="_idMag", Name:="[idMag]", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            Me._idMag = value
        End Set
    End Property

    <Column(Storage:="_quantite", Name:="[quantite]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(ByVal value As Decimal)
            Me._quantite = value
        End Set
    End Property

    <Column(Storage:="_prixAchatMoy", Name:="[prixAchatMoy]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property prixAchatMoy() As Decimal
        Get
            Return Me._prixAchatMoy
        End Get
        Set(ByVal value As Decimal)
            Me._prixAchatMoy = value
        End Set
    End Property

    <Column(Storage:="_prixVente", Name:="[prixVente]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property prixVente() As Decimal
        Get
            Return Me._prixVente
        End Get
        Set(ByVal value As Decimal)
            Me._prixVente = value
        End Set
    End Property

    ''' <summary>
    ''' The three alarm columns are NOT NULL like the amounts. A Decimal that was never set is
    ''' stored as 0.
    ''' </summary>
    <Column(Storage:="_alarm1", Name:="[alarm1]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property alarm1() As Decimal
        Get
            Return Me._alarm1
        End Get
        Set(ByVal value As Decimal)
            Me._alarm1 = value
        End Set
    End Property

    <Column(Storage:="_alarm2", Name:="[alarm2]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property alarm2() As Decimal
        Get
            Return Me._alarm2
        End Get
        Set(ByVal value As Decimal)
            Me._alarm2 = value
        End Set
    End Property

    <Column(Storage:="_alarm3", Name:="[alarm3]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property alarm3() As Decimal
        Get
            Return Me._alarm3
        End Get
        Set(ByVal value As Decimal)
            Me._alarm3 = value
        End Set
    End Property

    <Association(Name:="Article_StockMag", Storage:="_Article", ThisKey:="idArt", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Article() As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            ' The parent's set calls this when a row is added to it; the key follows the parent.
            Me._Article.Entity = value
            If value IsNot Nothing Then Me._idArt = value.id
        End Set
    End Property

End Class

''' <summary>
''' Maps dbo.StatVente. Unlike the tables above, idArt and idBL may be NULL, so a row can exist with
''' no Article at all.
''' </summary>
<Table(Name:="dbo.StatVente")> _
Public Class StatVente

    Private _id As Long
    Private _idMag As Integer
    Private _idMod As Integer
    ''' <summary>
    ''' Nullable(Of Long) matches a BigInt that allows NULL. While it holds Nothing, the Article
    ''' property reads Nothing because no Article.id can match.
    ''' </summary>
    Private _idArt As Global.System.Nullable(Of Long)
    Private _date As Date
    Private _quantite As Decimal
    Private _prixVente As Decimal
    Private _idBL As Global.System.Nullable(Of Integer)
    Private _Article As EntityRef(Of Article) = Nothing

    <Column(Storage:="_id", Name:="[id]", DbType:="BigInt NOT NULL IDENTITY", AutoSync:=AutoSync.OnInsert, IsDbGenerated:=True, IsPrimaryKey:=True)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            Me._id = value
        End Set
    End Property

    <Column(Storage:="_idMag", Name:="[idMag]", DbType:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            Me._idMag = value
        End Set
    End Property

    <Column(Storage:="_idMod", Name:="[idMod]", DbType:="Int NOT NULL")> _
    Public Property idMod() As Integer
        Get
            Return Me._idMod
        End Get
        Set(ByVal value As Integer)
            Me._idMod = value
        End Set
    End Property

    ''' <summary>
    ''' The association below uses this property as ThisKey. A nullable key is what lets the link be
    ''' optional.
    ''' </summary>
    <Column(Storage:="_idArt", Name:="[idArt]", DbType:="BigInt", CanBeNull:=True)> _
    Public Property idArt() As Global.System.Nullable(Of Long)
        Get
            Return Me._idArt
        End Get
        Set(ByVal value As Global.System.Nullable(Of Long))
            Me._idArt = value
        End Set
    End Property

    ''' <summary>
    ''' SmallDateTime keeps whole minutes only, so seconds are rounded by the server. The default
    ''' Date value of the field lies below the range this type accepts, so [date] must be set before
    ''' insert.
    ''' </summary>
    <Column(Storage:="_date", Name:="[date]", DbType:="SmallDateTime NOT NULL")> _
    Public Property [date]() As Date
        Get
            Return Me._date
        End Get
        Set(ByVal value As Date)
            Me._date = value
        End Set
    End Property

    <Column(Storage:="_quantite", Name:="[quantite]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(ByVal value As Decimal)
            Me._quantite = value
        End Set
    End Property

    <Column(Storage:="_prixVente", Name:="[prixVente]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property prixVente() As Decimal
        Get
            Return Me._prixVente
        End Get
        Set(ByVal value As Decimal)
            Me._prixVente = value
        End Set
    End Property

    ''' <summary>
    ''' idBL is a plain nullable value in this class: no association is declared on it here.
    ''' </summary>
    <Column(Storage:="_idBL", Name:="[idBL]", DbType:="Int", CanBeNull:=True)> _
    Public Property idBL() As Global.System.Nullable(Of Integer)
        Get
            Return Me._idBL
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            Me._idBL = value
        End Set
    End Property

    <Association(Name:="Article_StatVente", Storage:="_Article", ThisKey:="idArt", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Article() As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            ' The parent's set calls this when a row is added to it; the key follows the parent.
            Me._Article.Entity = value
            ' value.id widens from Long into Nullable(Of Long). Assigning Nothing keeps the old
            ' key, so only setting idArt itself to Nothing stores NULL.
            If value IsNot Nothing Then Me._idArt = value.id
        End Set
    End Property

End Class

''' <summary>
''' Maps dbo.StatAchat. It has the same shape as StatVente, with prixAchat instead of prixVente and
''' no idBL column.
''' </summary>
<Table(Name:="dbo.StatAchat")> _
Public Class StatAchat

    Private _id As Long
    Private _idMag As Integer
    Private _idMod As Integer
    Private _idArt As Global.System.Nullable(Of Long)
    Private _date As Date
    Private _quantite As Decimal
    Private _prixAchat As Decimal
    Private _Article As EntityRef(Of Article) = Nothing

    <Column(Storage:="_id", Name:="[id]", DbType:="BigInt NOT NULL IDENTITY", AutoSync:=AutoSync.OnInsert, IsDbGenerated:=True, IsPrimaryKey:=True)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            Me._id = value
        End Set
    End Property

    <Column(Storage:="_idMag", Name:="[idMag]", DbType:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            Me._idMag = value
        End Set
    End Property

    <Column(Storage:="_idMod", Name:="[idMod]", DbType:="Int NOT NULL")> _
    Public Property idMod() As Integer
        Get
            Return Me._idMod
        End Get
        Set(ByVal value As Integer)
            Me._idMod = value
        End Set
    End Property

    <Column(Storage:="_idArt", Name:="[idArt]", DbType:="BigInt", CanBeNull:=True)> _
    Public Property idArt() As Global.System.Nullable(Of Long)
        Get
            Return Me._idArt
        End Get
        Set(ByVal value As Global.System.Nullable(Of Long))
            Me._idArt = value
        End Set
    End Property

    ''' <summary>
    ''' This column has the same minute rounding and the same range as StatVente.[date], so it must
    ''' also be filled before insert.
    ''' </summary>
    <Column(Storage:="_date", Name:="[date]", DbType:="SmallDateTime NOT NULL")> _
    Public Property [date]() As Date
        Get
            Return Me._date
        End Get
        Set(ByVal value As Date)
            Me._date = value
        End Set
    End Property

    <Column(Storage:="_quantite", Name:="[quantite]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(ByVal value As Decimal)
            Me._quantite = value
        End Set
    End Property

    <Column(Storage:="_prixAchat", Name:="[prixAchat]", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property prixAchat() As Decimal
        Get
            Return Me._prixAchat
        End Get
        Set(ByVal value As Decimal)
            Me._prixAchat = value
        End Set
    End Property

    <Association(Name:="Article_StatAchat", Storage:="_Article", ThisKey:="idArt", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Article() As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            ' The parent's set calls this when a row is added to it; the key follows the parent.
            Me._Article.Entity = value
            ' As in StatVente, a Long id widens into the nullable key, and assigning Nothing keeps
            ' the key that was there before.
            If value IsNot Nothing Then Me._idArt = value.id
        End Set
    End Property

End Class

''' <summary>
''' Maps dbo.InventLog. It holds no EntityRef of its own and reaches its InventLogDetail rows only
''' through the set below.
''' </summary>
<Table(Name:="dbo.InventLog")> _
Public Class InventLog

    Private _id As Integer
    Private _idMag As Integer
    Private _dateOp As Date
    Private _desc As String
    Private _InventLogDetails As New EntitySet(Of InventLogDetail)

    <Column(Storage:="_id", Name:="[id]", DbType:="Int NOT NULL IDENTITY", AutoSync:=AutoSync.OnInsert, IsDbGenerated:=True, IsPrimaryKey:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            Me._id = value
        End Set
    End Property

    <Column(Storage:="_idMag", Name:="[idMag]", DbType:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            Me._idMag = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime, unlike SmallDateTime, keeps seconds and fractions of about 3 ms. The default Date
    ''' value is below its range as well, so dateOp must be set before insert.
    ''' </summary>
    <Column(Storage:="_dateOp", Name:="[dateOp]", DbType:="DateTime NOT NULL")> _
    Public Property dateOp() As Date
        Get
            Return Me._dateOp
        End Get
        Set(ByVal value As Date)
            Me._dateOp = value
        End Set
    End Property

    ''' <summary>
    ''' desc is bracketed because it is an SQL keyword. It is a VarChar(50) that may be NULL.
    ''' </summary>
    <Column(Storage:="_desc", Name:="[desc]", DbType:="VarChar(50)", CanBeNull:=True)> _
    Public Property desc() As String
        Get
            Return Me._desc
        End Get
        Set(ByVal value As String)
            Me._desc = value
        End Set
    End Property

    ''' <summary>
    ''' InventLogDetail rows are matched on InventLogDetail.idLog = id. For a log read through a
    ''' DataContext, LINQ to SQL loads the set on first access. For a new log, the set holds only
    ''' the rows added to it.
    ''' </summary>
    <Association(Name:="InventLog_InventLogDetail", Storage:="_InventLogDetails", ThisKey:="id", OtherKey:="idLog")> _
    Public Property InventLogDetails() As EntitySet(Of InventLogDetail)
        Get
            Return Me._InventLogDetails
        End Get
        Set(ByVal value As EntitySet(Of InventLogDetail))
            Me._InventLogDetails.Assign(value)
        End Set
    End Property

End Class
