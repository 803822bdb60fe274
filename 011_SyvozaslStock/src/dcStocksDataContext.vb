Imports Syvoza.slCommun
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

''' <summary>
''' LINQ to SQL context of the article search over the database named Detail: articles, shop
''' stocks, shops, models, and the procedures that hide or show a model or one of its colours.
''' </summary>
<Database(Name:="Detail")> _
Public Class dcStocksDataContext
    Inherits DataContext

    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Articles() As Table(Of Article)
        Get
            Return Me.GetTable(Of Article)()
        End Get
    End Property

    Public ReadOnly Property StockMags() As Table(Of StockMag)
        Get
            Return Me.GetTable(Of StockMag)()
        End Get
    End Property

    Public ReadOnly Property FournMags() As Table(Of FournMag)
        Get
            Return Me.GetTable(Of FournMag)()
        End Get
    End Property

    Public ReadOnly Property Models() As Table(Of Model)
        Get
            Return Me.GetTable(Of Model)()
        End Get
    End Property

    ''' <summary>Shows (visible 1) or hides (0) every article of a model.</summary>
    <FunctionAttribute(Name:="dbo.ChangeModelVisibility")> _
    Public Function ChangeModelVisibility(<Parameter(DbType:="Int")> ByVal idMod As System.Nullable(Of Integer), <Parameter(DbType:="Int")> ByVal visible As System.Nullable(Of Integer)) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idMod, visible)
        Return CType(result.ReturnValue, Integer)
    End Function

    ''' <summary>Shows (visible 1) or hides (0) the articles of one colour of a model.</summary>
    <FunctionAttribute(Name:="dbo.ChangeCouleurVisibility")> _
    Public Function ChangeCouleurVisibility(<Parameter(DbType:="Int")> ByVal idMod As System.Nullable(Of Integer), <Parameter(DbType:="Int")> ByVal idCoul As System.Nullable(Of Integer), <Parameter(DbType:="Int")> ByVal visible As System.Nullable(Of Integer)) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idMod, idCoul, visible)
        Return CType(result.ReturnValue, Integer)
    End Function
End Class

''' <summary>
''' LINQ to SQL context of the model stock search: the articles of a model.
''' </summary>
<Database(Name:="Detail")> _
Public Class dcModArtDataContext
    Inherits DataContext

    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Articles() As Table(Of Article)
        Get
            Return Me.GetTable(Of Article)()
        End Get
    End Property
End Class

''' <summary>
''' Stock of one article in one shop (dbo.StockMag).
''' </summary>
<Table(Name:="dbo.StockMag")> _
Public Class StockMag
    Private _idArt As Long
    Private _idMag As Integer
    Private _quantite As Decimal

    <Column(Storage:="_idArt", DbType:="BigInt NOT NULL", IsPrimaryKey:=True)> _
    Public Property idArt() As Long
        Get
            Return Me._idArt
        End Get
        Set(value As Long)
            Me._idArt = value
        End Set
    End Property

    <Column(Storage:="_idMag", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(value As Integer)
            Me._idMag = value
        End Set
    End Property

    <Column(Storage:="_quantite", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property quantite() As Decimal
        Get
            Return Me._quantite
        End Get
        Set(value As Decimal)
            Me._quantite = value
        End Set
    End Property
End Class
