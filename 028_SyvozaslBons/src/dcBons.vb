Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' LINQ to SQL context of the document tables (delivery notes, their lines, suppliers/stores).
''' </summary>
<Database(Name:="Detail")>
Partial Public Class dcBonsDataContext
    Inherits DataContext

    ''' <summary>
    ''' One attribute-based mapping is built once from the Table, Column and Function attributes and
    ''' shared by every instance of this context, so creating a context per operation only costs
    ''' opening its connection.
    ''' </summary>
    Private Shared ReadOnly mappingSource As MappingSource = New AttributeMappingSource()

    ''' <summary>
    ''' connection is a connection string, as frmCommande.InitDialog passes gDBConfigMgr.cxString;
    ''' callers open the context in a Using block so it is disposed after its queries.
    ''' </summary>
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' GetTable returns the mapped table without reading it: a query on it runs only when
    ''' enumerated, as with ToList, so that must happen before the context is disposed.
    ''' </summary>
    Public ReadOnly Property LivraisonRetours As Table(Of EBons.LivraisonRetour)
        Get
            Return Me.GetTable(Of EBons.LivraisonRetour)()
        End Get
    End Property

    Public ReadOnly Property LigneLivrs As Table(Of EBons.LigneLivr)
        Get
            Return Me.GetTable(Of EBons.LigneLivr)()
        End Get
    End Property

    ''' <summary>
    ''' The same FournMag table holds stores, suppliers and clients, told apart by its type column
    ''' (DestType), which frmCommande filters on.
    ''' </summary>
    Public ReadOnly Property FournMags As Table(Of EBons.FournMag)
        Get
            Return Me.GetTable(Of EBons.FournMag)()
        End Get
    End Property

    Public ReadOnly Property Commandes As Table(Of EBons.Commande)
        Get
            Return Me.GetTable(Of EBons.Commande)()
        End Get
    End Property

    ''' <summary>
    ''' StockMag rows are keyed by article and store together, so there is at most one row per
    ''' article per store.
    ''' </summary>
    Public ReadOnly Property StockMags As Table(Of EBons.StockMag)
        Get
            Return Me.GetTable(Of EBons.StockMag)()
        End Get
    End Property

End Class

''' <summary>
''' Context of the till tables the stock replenishment screens read.
''' </summary>
<Database(Name:="Detail")>
Partial Public Class dcCaisseDataContext
    Inherits DataContext

    ''' <summary>
    ''' This context has its own shared mapping, built from the attributes it declares.
    ''' </summary>
    Private Shared ReadOnly mappingSource As MappingSource = New AttributeMappingSource()

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' Stock of an article: all stores, the depot idDepot, and the stores other than the depot.
    ''' </summary>
    <[Function](Name:="dbo.GetStockArtDepot")>
    Public Function GetStockArt(<Parameter(DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long),
                                <Parameter(DbType:="Int")> ByVal idDepot As System.Nullable(Of Integer),
                                <Parameter(DbType:="Decimal(19,2)")> ByRef qteGlobal As System.Nullable(Of Decimal),
                                <Parameter(DbType:="Decimal(19,2)")> ByRef qteDepot As System.Nullable(Of Decimal),
                                <Parameter(DbType:="Decimal(19,2)")> ByRef qteVitrine As System.Nullable(Of Decimal)) As Integer
        ' ExecuteMethodCall reads this very method's Function and Parameter attributes through
        ' GetCurrentMethod, so renaming it or changing its signature changes the call; the ByRef
        ' parameters are sent as output parameters, in declaration order.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(System.Reflection.MethodInfo.GetCurrentMethod, System.Reflection.MethodInfo), idArt, idDepot, qteGlobal, qteDepot, qteVitrine)
        ' Outputs are read back by position (2 = qteGlobal, 3 = qteDepot, 4 = qteVitrine), so
        ' reordering the parameters requires changing these indexes; each may come back Nothing
        ' when the procedure leaves it null.
        qteGlobal = CType(result.GetParameterValue(2), System.Nullable(Of Decimal))
        qteDepot = CType(result.GetParameterValue(3), System.Nullable(Of Decimal))
        qteVitrine = CType(result.GetParameterValue(4), System.Nullable(Of Decimal))
        ' The Integer result is the procedure's return code; the quantities come only through the
        ' ByRef arguments.
        Return CType(result.ReturnValue, Integer)
    End Function

End Class

Namespace EBons

    ''' <summary>
    ''' Header of a delivery or return note; its lines are the LigneLivr rows whose idLivr is this
    ''' id, which is how frmDetailBaseBL filters them.
    ''' </summary>
    <Table(Name:="dbo.LivraisonRetour")>
    Public Class LivraisonRetour
        ''' <summary>
        ''' IsDbGenerated: the id is not sent on insert and is read back from the identity once the
        ''' row is submitted.
        ''' </summary>
        <Column(IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="Int NOT NULL IDENTITY")> Public Property id As Integer
        <Column(DbType:="TinyInt NOT NULL")> Public Property type As Byte
        <Column(DbType:="Int NOT NULL")> Public Property idMag As Integer
        ''' <summary>
        ''' idFourn can be null; frmDetailBon.LoadBon then leaves idDest at -1 and uses an empty
        ''' cFournMagInfo.
        ''' </summary>
        <Column(DbType:="Int")> Public Property idFourn As Integer?
        <Column(DbType:="VarChar(20)")> Public Property numero As String
        <Column(DbType:="DateTime NOT NULL")> Public Property dateLivr As Date
        ''' <summary>
        ''' The discount is stored in percent: frmCommande multiplies its screen value by 100 before
        ''' saving, and the detail screens divide by 100 again (10 gives a coefficient of 0.9).
        ''' </summary>
        <Column(DbType:="Decimal(5,2)")> Public Property remise As Decimal?
        <Column(DbType:="Decimal(5,2)")> Public Property comRetro As Decimal?
        <Column(DbType:="Int")> Public Property idFact As Integer?
        <Column(DbType:="Int")> Public Property idCom As Integer?
        <Column(DbType:="VarChar(300)")> Public Property obs As String
        <Column(DbType:="Int")> Public Property idZoneTransport As Integer?
    End Class

    ''' <summary>
    ''' One row per article of a note; the line's purchase total is quantite × prixAchat, the
    ''' header's discount being applied by the screens that read it.
    ''' </summary>
    <Table(Name:="dbo.LigneLivr")>
    Public Class LigneLivr
        <Column(IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="BigInt NOT NULL IDENTITY")> Public Property id As Long
        <Column(DbType:="Int NOT NULL")> Public Property idLivr As Integer
        <Column(DbType:="BigInt NOT NULL")> Public Property idArt As Long
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property quantite As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property prixAchat As Decimal
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property prixVente As Decimal
        <Column(DbType:="VarChar(30)")> Public Property lot As String
    End Class

    <Table(Name:="dbo.FournMag")>
    Public Class FournMag
        <Column(IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="Int NOT NULL IDENTITY")> Public Property id As Integer
        <Column(DbType:="TinyInt NOT NULL")> Public Property type As Byte
        <Column(DbType:="VarChar(32) NOT NULL")> Public Property raison_sociale As String
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property remise As Decimal
        <Column(DbType:="Int NOT NULL")> Public Property typeTVA As Integer?
    End Class

    <Table(Name:="dbo.Commande")>
    Public Class Commande
        <Column(IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="Int NOT NULL IDENTITY")> Public Property id As Integer
        <Column(DbType:="Int NOT NULL")> Public Property idMag As Integer
        <Column(DbType:="Int NOT NULL")> Public Property idFourn As Integer
        <Column(DbType:="VarChar(10)")> Public Property numero As String
        <Column(DbType:="DateTime NOT NULL")> Public Property dateCom As Date
        <Column(DbType:="TinyInt")> Public Property etat As Byte?
    End Class

    <Table(Name:="dbo.StockMag")>
    Public Class StockMag
        ''' <summary>
        ''' Both columns are key columns, so a row is found by the pair (idArt, idMag), never by the
        ''' article alone.
        ''' </summary>
        <Column(IsPrimaryKey:=True, DbType:="BigInt NOT NULL")> Public Property idArt As Long
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idMag As Integer
        <Column(DbType:="Decimal(19,2) NOT NULL")> Public Property prixAchatMoy As Decimal
    End Class

End Namespace
