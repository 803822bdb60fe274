' Maps rows of the dbo.ListBLClient table to objects for LINQ to SQL, one property per column.
' Each property wraps a private field that the Column attribute names as its storage, so rows
' loaded from the database fill the fields directly, while code that sets a property goes through
' its setter. Nullable columns use Nullable types so a database NULL comes back as Nothing.
Imports System.Data.Linq.Mapping
Namespace EClient
<Table([Name]:="dbo.ListBLClient")> _
Public Class ListBLClient
#Region "DEFINITION DES COLONNES DE ListBLClient DANS LINQ"
    ''' <summary>
    ''' LINQ to SQL needs a parameterless constructor to create an instance for each row it reads.
    ''' </summary>
    Public Sub New()
    End Sub
    Private _idLivr As Integer
    ''' <summary>
    ''' Because storage points at _idLivr, loading a row writes the field without running the
    ''' setter; NOT NULL matches the non-nullable Integer.
    ''' </summary>
    <Column(storage:="_idLivr", DbType:="Int NOT NULL")> _
    Public Property idLivr() As Integer
        Get
            Return _idLivr
        End Get
        Set(ByVal value As Integer)
            ' The guard only skips assigning an equal value; no change notification is raised
            ' either way.
            If _idLivr <> value Then _idLivr = value
        End Set
    End Property
    Private _idClient As System.Nullable(Of Integer)
    <Column(storage:="_idClient", DbType:="Int")> _
    Public Property idClient() As System.Nullable(Of System.Int32)
        Get
            Return _idClient
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' Nullable Equals treats Nothing and Nothing as equal and compares values otherwise,
            ' so no exception occurs when either side has no value.
            If Not _idClient.Equals(value) Then _idClient = value
        End Set
    End Property
    Private _type As Byte
    <Column(storage:="_type", DbType:="TinyInt NOT NULL")> _
    Public Property type() As Byte
        Get
            Return _type
        End Get
        Set(ByVal value As Byte)
            If _type <> value Then _type = value
        End Set
    End Property
    Private _txTVA As Decimal
    ''' <summary>
    ''' Decimal(5,2) keeps two decimal places and at most three integer digits, so the stored rate
    ''' stays within ±999.99.
    ''' </summary>
    <Column(storage:="_txTVA", DbType:="Decimal(5,2) NOT NULL")> _
    Public Property txTVA() As Decimal
        Get
            Return _txTVA
        End Get
        Set(ByVal value As Decimal)
            If _txTVA <> value Then _txTVA = value
        End Set
    End Property
    Private _obs As String
    <Column(storage:="_obs", DbType:="VarChar(300)")> _
    Public Property obs() As String
        Get
            Return _obs
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side, so the setter still works
            ' while _obs is Nothing.
            If Not String.Equals(_obs, value) Then _obs = value
        End Set
    End Property
    Private _totAtypique As System.Nullable(Of Decimal)
    <Column(storage:="_totAtypique", DbType:="Decimal(19,2)")> _
    Public Property totAtypique() As System.Nullable(Of System.Decimal)
        Get
            Return _totAtypique
        End Get
        Set(ByVal value As System.Nullable(Of System.Decimal))
            If Not _totAtypique.Equals(value) Then _totAtypique = value
        End Set
    End Property
    Private _montantHT As System.Nullable(Of Decimal)
    ''' <summary>
    ''' Decimal(38,6) keeps six decimal places, more than the two kept by totAtypique and quantite.
    ''' </summary>
    <Column(storage:="_montantHT", DbType:="Decimal(38,6)")> _
    Public Property montantHT() As System.Nullable(Of System.Decimal)
        Get
            Return _montantHT
        End Get
        Set(ByVal value As System.Nullable(Of System.Decimal))
            If Not _montantHT.Equals(value) Then _montantHT = value
        End Set
    End Property
    Private _montantTVA As System.Nullable(Of Decimal)
    <Column(storage:="_montantTVA", DbType:="Decimal(38,6)")> _
    Public Property montantTVA() As System.Nullable(Of System.Decimal)
        Get
            Return _montantTVA
        End Get
        Set(ByVal value As System.Nullable(Of System.Decimal))
            If Not _montantTVA.Equals(value) Then _montantTVA = value
        End Set
    End Property
    Private _montantHTAvecRemise As System.Nullable(Of Decimal)
    <Column(storage:="_montantHTAvecRemise", DbType:="Decimal(38,6)")> _
    Public Property montantHTAvecRemise() As System.Nullable(Of System.Decimal)
        Get
            Return _montantHTAvecRemise
        End Get
        Set(ByVal value As System.Nullable(Of System.Decimal))
            If Not _montantHTAvecRemise.Equals(value) Then _montantHTAvecRemise = value
        End Set
    End Property
    Private _quantite As System.Nullable(Of Decimal)
    <Column(storage:="_quantite", DbType:="Decimal(38,2)")> _
    Public Property quantite() As System.Nullable(Of System.Decimal)
        Get
            Return _quantite
        End Get
        Set(ByVal value As System.Nullable(Of System.Decimal))
            If Not _quantite.Equals(value) Then _quantite = value
        End Set
    End Property

#End Region
End Class
End Namespace
