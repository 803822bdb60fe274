Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace ECaisse

    ''' <summary>
    ''' Maps dbo.FournMag for dcCaisseDataContext: the town halls (type 3) of the town-hall vouchers
    ''' and the client each one carries. Only the columns the till writes or reads are mapped.
    ''' </summary>
    <Table(Name:="dbo.FournMag")>
    Public Class FournMag

        ''' <summary>
        ''' Vouchers whose IdClientMairie equals this row's id, with this row as the voucher's
        ''' client.
        ''' </summary>
        Private _BonMairies As EntitySet(Of BonMairie)
        ''' <summary>
        ''' Vouchers whose idMag equals this row's id; BonMairie refers to FournMag twice, so each
        ''' reference needs its own set and back-reference.
        ''' </summary>
        Private _BonMairies1 As EntitySet(Of BonMairie)
        ''' <summary>
        ''' Holds the single Client whose idFournMag equals this id, or Nothing when there is none.
        ''' </summary>
        Private _Client As EntityRef(Of Client)

        ''' <summary>
        ''' Each set gets attach and detach callbacks: adding a voucher sets its FournMag (or
        ''' FournMag1) to this row, and removing it sets that property to Nothing, so both sides
        ''' stay in step in memory.
        ''' </summary>
        Public Sub New()
            _BonMairies = New EntitySet(Of BonMairie)(Sub(b) b.FournMag = Me, Sub(b) b.FournMag = Nothing)
            _BonMairies1 = New EntitySet(Of BonMairie)(Sub(b) b.FournMag1 = Me, Sub(b) b.FournMag1 = Nothing)
        End Sub

        ''' <summary>
        ''' The database fills the id on insert and LINQ to SQL reads it back after SubmitChanges,
        ''' so new rows leave it at 0.
        ''' </summary>
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="TinyInt NOT NULL")>
        Public Property type As Byte
        ''' <summary>
        ''' The column is NOT NULL, so a new row needs a name here before SubmitChanges.
        ''' </summary>
        <Column(DbType:="VarChar(32) NOT NULL", CanBeNull:=False)>
        Public Property raison_sociale As String
        <Column(DbType:="VarChar(50)")>
        Public Property adresse As String
        <Column(DbType:="VarChar(50)")>
        Public Property adresse2 As String
        <Column(DbType:="VarChar(10)")>
        Public Property code_postal As String
        <Column(DbType:="VarChar(32)")>
        Public Property ville As String
        <Column(DbType:="VarChar(20)")>
        Public Property telephone1 As String
        <Column(DbType:="VarChar(50)")>
        Public Property responsable As String
        <Column(DbType:="TinyInt NOT NULL")>
        Public Property type_arrondi As Byte
        <Column(DbType:="TinyInt NOT NULL")>
        Public Property formule_arrondi As Byte
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property unite_arrondi As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property marge As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property remise As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property taxe_parafiscale As Decimal
        <Column(DbType:="Int NOT NULL")>
        Public Property codeRevente As Integer
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property pEscompte As Decimal
        <Column(DbType:="Int NOT NULL")>
        Public Property typeTVA As Integer
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property transportMontant As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property transportPTotal As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property transportMontantPiece As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property transportTVA As Decimal
        ''' <summary>
        ''' Every Decimal column keeps two decimals except tauxChange, which keeps six.
        ''' </summary>
        <Column(DbType:="Decimal(19,6) NOT NULL")>
        Public Property tauxChange As Decimal
        <Column(DbType:="Int NOT NULL")>
        Public Property idMentionFacture As Integer

        ''' <summary>
        ''' The setter uses Assign to replace the contents, not the set object, so the callbacks
        ''' installed in New stay active.
        ''' </summary>
        <Association(Name:="FournMag_BonMairie", Storage:="_BonMairies", ThisKey:="id", OtherKey:="IdClientMairie")>
        Public Property BonMairies As EntitySet(Of BonMairie)
            Get
                Return _BonMairies
            End Get
            Set(value As EntitySet(Of BonMairie))
                _BonMairies.Assign(value)
            End Set
        End Property

        <Association(Name:="FournMag_BonMairie1", Storage:="_BonMairies1", ThisKey:="id", OtherKey:="idMag")>
        Public Property BonMairies1 As EntitySet(Of BonMairie)
            Get
                Return _BonMairies1
            End Get
            Set(value As EntitySet(Of BonMairie))
                _BonMairies1.Assign(value)
            End Set
        End Property

        ''' <summary>
        ''' IsForeignKey False: the key sits on Client (idFournMag → id), and IsUnique allows at
        ''' most one client per row; setting this only changes the in-memory reference.
        ''' </summary>
        <Association(Name:="FournMag_Client", Storage:="_Client", ThisKey:="id", OtherKey:="idFournMag", IsUnique:=True, IsForeignKey:=False)>
        Public Property Client As Client
            Get
                Return _Client.Entity
            End Get
            Set(value As Client)
                _Client.Entity = value
            End Set
        End Property

    End Class

End Namespace
