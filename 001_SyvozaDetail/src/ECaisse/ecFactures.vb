Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace ECaisse
    ''' <summary>
    ''' A supplier or client invoice/credit note (dbo.FactureAvoir): frmBonMairie bills the
    ''' town-hall vouchers as client credit notes, each with one delivery/return note.
    ''' </summary>
    <Table(Name:="dbo.FactureAvoir")>
    Public Class FactureAvoir
        ''' <summary>
        ''' The set is created by the field initializer, so it exists before any row is loaded. Its
        ''' callbacks set or clear each note's FactureAvoir as notes are added to or removed from
        ''' it.
        ''' </summary>
        Private _LivraisonRetours As New EntitySet(Of LivraisonRetour)(Sub(x) x.FactureAvoir = Me, Sub(x) x.FactureAvoir = Nothing)

        ''' <summary>
        ''' No Storage is given, so LINQ to SQL goes through the property accessors. These plain
        ''' properties raise no notifications, so changes are found by comparing the entity with a
        ''' kept copy of its original values when changes are submitted.
        ''' </summary>
        <Column(AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        ''' <summary>
        ''' TinyInt maps to Byte, so type and etat each hold 0 to 255.
        ''' </summary>
        <Column(DbType:="TinyInt NOT NULL")> Public Property type As Byte
        <Column(DbType:="VarChar(20)")> Public Property numero As String
        <Column(DbType:="DateTime NOT NULL")> Public Property dateFact As Date
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property montant As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property montantHT As Decimal
        ' Item count of the bill; dbo.FactureAvoir keeps none, so it is not mapped.
        Public Property qtt As Integer
        ''' <summary>
        ''' Name gives the column name as it is spelled in the table, apart from the property name.
        ''' </summary>
        <Column(Name:="montanttva1", DbType:="Decimal(19,2) NOT NULL")> Public Property montantTVA1 As Decimal
        <Column(Name:="montanttva2", DbType:="Decimal(19,2) NOT NULL")> Public Property montantTVA2 As Decimal
        <Column(Name:="montanttva3", DbType:="Decimal(19,2) NOT NULL")> Public Property montantTVA3 As Decimal
        <Column(Name:="montanttva4", DbType:="Decimal(19,2) NOT NULL")> Public Property montantTVA4 As Decimal
        <Column(Name:="montanttva5", DbType:="Decimal(19,2) NOT NULL")> Public Property montantTVA5 As Decimal
        ''' <summary>
        ''' Decimal(5,2) holds values up to 999.99 with two decimals; the same goes for escompte,
        ''' taxePara and transportTVA.
        ''' </summary>
        <Column(DbType:="Decimal(5,2) NOT NULL")> Public Property remise As Decimal
        <Column(DbType:="Decimal(5,2) NOT NULL")> Public Property escompte As Decimal
        <Column(DbType:="Decimal(5,2) NOT NULL")> Public Property taxePara As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property transportHT As Decimal
        <Column(DbType:="Decimal(5,2) NOT NULL")> Public Property transportTVA As Decimal
        <Column(DbType:="Bit NOT NULL")> Public Property tvaFixe As Boolean
        <Column(DbType:="TinyInt NOT NULL")> Public Property etat As Byte

        ''' <summary>
        ''' One invoice to many delivery/return notes, matched on LivraisonRetour.idFact.
        ''' </summary>
        <Association(Name:="FactureAvoir_LivraisonRetour", Storage:="_LivraisonRetours", ThisKey:="id", OtherKey:="idFact")>
        Public Property LivraisonRetours As EntitySet(Of LivraisonRetour)
            Get
                Return _LivraisonRetours
            End Get
            Set(value As EntitySet(Of LivraisonRetour))
                ' As with the other sets, Assign copies the contents and keeps the callbacks of
                ' the initializer.
                _LivraisonRetours.Assign(value)
            End Set
        End Property
    End Class

    ''' <summary>A delivery or return note (dbo.LivraisonRetour), here the credit note's one.</summary>
    <Table(Name:="dbo.LivraisonRetour")>
    Public Class LivraisonRetour
        ''' <summary>
        ''' Until the reference is loaded or assigned, HasLoadedOrAssignedValue is False, which the
        ''' setter below relies on.
        ''' </summary>
        Private _FactureAvoir As EntityRef(Of FactureAvoir)
        Private _LigneLivrLibres As New EntitySet(Of LigneLivrLibre)(Sub(x) x.LivraisonRetour = Me, Sub(x) x.LivraisonRetour = Nothing)

        <Column(AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="TinyInt NOT NULL")> Public Property type As Byte
        <Column(DbType:="Int NOT NULL")> Public Property idMag As Integer
        <Column(DbType:="Int")> Public Property idFourn As Integer?
        <Column(DbType:="VarChar(20)")> Public Property numero As String
        ''' <summary>
        ''' Defaults to the local time when the object is created; loading a row overwrites it.
        ''' </summary>
        <Column(DbType:="DateTime NOT NULL")> Public Property dateLivr As Date = Now
        <Column(DbType:="Decimal(5,2)")> Public Property remise As Decimal?
        <Column(DbType:="TinyInt")> Public Property pointe As Byte?
        <Column(DbType:="Decimal(5,2)")> Public Property comRetro As Decimal?
        ''' <summary>
        ''' Nullable: a note that is not billed has no invoice, and its column is NULL.
        ''' </summary>
        <Column(DbType:="Int")> Public Property idFact As Integer?
        <Column(DbType:="VarChar(300)")> Public Property obs As String
        <Column(DbType:="Decimal(19,2)")> Public Property totAtypique As Decimal?

        <Association(Name:="FactureAvoir_LivraisonRetour", Storage:="_FactureAvoir", ThisKey:="idFact", OtherKey:="id", IsForeignKey:=True)>
        Public Property FactureAvoir As FactureAvoir
            Get
                Return _FactureAvoir.Entity
            End Get
            Set(value As FactureAvoir)
                Dim previous = _FactureAvoir.Entity
                ' The test also passes when the reference was never loaded or assigned, so a first
                ' assignment always runs. For example, setting Nothing on a fresh note still
                ' writes idFact = Nothing.
                If Not Object.Equals(previous, value) OrElse Not _FactureAvoir.HasLoadedOrAssignedValue Then
                    If previous IsNot Nothing Then
                        ' The reference is cleared before Remove. The old invoice's remove
                        ' callback then sets this note's FactureAvoir to Nothing, which re-enters
                        ' this setter, finds previous and value both Nothing on an assigned
                        ' reference, and stops. Add below ends the same way, because the reference
                        ' already holds value.
                        _FactureAvoir.Entity = Nothing
                        previous.LivraisonRetours.Remove(Me)
                    End If
                    _FactureAvoir.Entity = value
                    If value IsNot Nothing Then
                        value.LivraisonRetours.Add(Me)
                        ' The key is copied from the invoice. For an invoice not yet inserted it
                        ' is still 0, since its identity is filled only on insert.
                        idFact = value.id
                    Else
                        ' On the nullable idFact, Nothing is saved as NULL.
                        idFact = Nothing
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' One note to many free-text lines, matched on LigneLivrLibre.idLivr.
        ''' </summary>
        <Association(Name:="LivraisonRetour_LigneLivrLibre", Storage:="_LigneLivrLibres", ThisKey:="id", OtherKey:="idLivr")>
        Public Property LigneLivrLibres As EntitySet(Of LigneLivrLibre)
            Get
                Return _LigneLivrLibres
            End Get
            Set(value As EntitySet(Of LigneLivrLibre))
                _LigneLivrLibres.Assign(value)
            End Set
        End Property
    End Class

    ''' <summary>A free-text line of a delivery/return note (dbo.LigneLivrLibre).</summary>
    <Table(Name:="dbo.LigneLivrLibre")>
    Public Class LigneLivrLibre
        ''' <summary>
        ''' Same pattern as LivraisonRetour.FactureAvoir: empty until loaded or assigned.
        ''' </summary>
        Private _LivraisonRetour As EntityRef(Of LivraisonRetour)

        <Column(AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="Int NOT NULL")> Public Property idLivr As Integer
        ''' <summary>
        ''' Starts as an empty string because the column is NOT NULL.
        ''' </summary>
        <Column(DbType:="VarChar(50) NOT NULL")> Public Property libelle As String = ""
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property quantite As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property prix As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property pa As Decimal

        <Association(Name:="LivraisonRetour_LigneLivrLibre", Storage:="_LivraisonRetour", ThisKey:="idLivr", OtherKey:="id", IsForeignKey:=True)>
        Public Property LivraisonRetour As LivraisonRetour
            Get
                Return _LivraisonRetour.Entity
            End Get
            Set(value As LivraisonRetour)
                ' The trace is the same as in LivraisonRetour: the reference is cleared before
                ' Remove and set before Add, so the callbacks re-enter this setter once and stop.
                Dim previous = _LivraisonRetour.Entity
                If Not Object.Equals(previous, value) OrElse Not _LivraisonRetour.HasLoadedOrAssignedValue Then
                    If previous IsNot Nothing Then
                        _LivraisonRetour.Entity = Nothing
                        previous.LigneLivrLibres.Remove(Me)
                    End If
                    _LivraisonRetour.Entity = value
                    If value IsNot Nothing Then
                        value.LigneLivrLibres.Add(Me)
                        idLivr = value.id
                    Else
                        ' idLivr is a non-nullable Integer, so detaching writes 0 rather than
                        ' Nothing.
                        idLivr = 0
                    End If
                End If
            End Set
        End Property
    End Class

    ''' <summary>A sold line of a till ticket (dbo.TicketLigne), read to detail a voucher's use.</summary>
    <Table(Name:="dbo.TicketLigne")>
    Public Class TicketLigne
        ''' <summary>
        ''' Only the columns read here are mapped. The BigInt key is a Long, while idTicket is a
        ''' 32-bit Integer.
        ''' </summary>
        <Column(DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Long
        ''' <summary>
        ''' No association is declared, so a query joins lines to tickets on idTicket itself.
        ''' </summary>
        <Column(DbType:="Int NOT NULL")> Public Property idTicket As Integer
        <Column(DbType:="BigInt NOT NULL")> Public Property idArticle As Long
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property quantite As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property pVente As Decimal
    End Class
End Namespace
