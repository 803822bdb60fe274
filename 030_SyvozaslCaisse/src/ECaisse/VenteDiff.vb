Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace ECaisse

    ''' <summary>A deferred sale (put aside for a client, sold later at the till).</summary>
    <Table(Name:="dbo.VenteDiff")>
    Public Class VenteDiff
        ''' <summary>
        ''' Filled by the database on insert and read back after SubmitChanges.
        ''' </summary>
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="Int NOT NULL")>
        Public Property idMag As Integer
        <Column(DbType:="DateTime NOT NULL")>
        Public Property dateVente As Date
        ''' <summary>
        ''' With the "" default and CanBeNull False, a new header sends empty names rather than NULL
        ''' to the NOT NULL columns when the names are never set.
        ''' </summary>
        <Column(DbType:="VarChar(50) NOT NULL", CanBeNull:=False)>
        Public Property nomVendeur As String = ""
        <Column(DbType:="VarChar(50) NOT NULL", CanBeNull:=False)>
        Public Property nomClient As String = ""
        <Column(DbType:="Int NOT NULL")>
        Public Property idVendeur As Integer
    End Class

    ''' <summary>
    ''' A line of a deferred sale; it is tied to its header only by idVteDiff = VenteDiff.id, since
    ''' no association is mapped, so lines are found by querying on that value.
    ''' </summary>
    <Table(Name:="dbo.VenteDiffDetail")>
    Public Class VenteDiffDetail
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="Int NOT NULL")>
        Public Property idVteDiff As Integer
        <Column(DbType:="BigInt NOT NULL")>
        Public Property idArt As Long
        ''' <summary>
        ''' Decimal(9,2) allows fractional quantities, such as 1.5.
        ''' </summary>
        <Column(DbType:="Decimal(9,2) NOT NULL")>
        Public Property qte As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property pv As Decimal
    End Class

End Namespace

Partial Public Class dcCaisseDataContext

    ''' <summary>
    ''' This part of dcCaisseDataContext exposes the two tables; GetTable relies on the Table and
    ''' Column attributes above for the mapping.
    ''' </summary>
    Public ReadOnly Property VenteDiffs() As Table(Of VenteDiff)
        Get
            Return Me.GetTable(Of VenteDiff)()
        End Get
    End Property

    Public ReadOnly Property VenteDiffDetails() As Table(Of VenteDiffDetail)
        Get
            Return Me.GetTable(Of VenteDiffDetail)()
        End Get
    End Property

End Class
