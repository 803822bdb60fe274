Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

' LINQ to SQL context of client payments (Reglement, Regl_Fact) and the invoices they settle.
<Database(Name:="Detail")>
Partial Public Class dcReglementDataContext
    Inherits DataContext

    ''' <summary>
    ''' Shared, so the mapping read from the attributes is built once and reused by every context
    ''' instance.
    ''' </summary>
    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    ''' <summary>
    ''' Opens its own connection from the connection string. The other constructor reuses a
    ''' connection the caller already holds.
    ''' </summary>
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' The only table property here with a singular name.
    ''' </summary>
    Public ReadOnly Property Reglement() As Table(Of ERegl.Reglement)
        Get
            Return Me.GetTable(Of ERegl.Reglement)
        End Get
    End Property

    Public ReadOnly Property Regl_Facts() As Table(Of ERegl.Regl_Fact)
        Get
            Return Me.GetTable(Of ERegl.Regl_Fact)
        End Get
    End Property

    Public ReadOnly Property ModeReglClients() As Table(Of ERegl.ModeReglClient)
        Get
            Return Me.GetTable(Of ERegl.ModeReglClient)
        End Get
    End Property

    ''' <summary>
    ''' Maps to ERegl.FactureAvoir, a class separate from EClient.FactureAvoir on the same table and
    ''' with fewer columns.
    ''' </summary>
    Public ReadOnly Property FactureAvoirs() As Table(Of ERegl.FactureAvoir)
        Get
            Return Me.GetTable(Of ERegl.FactureAvoir)
        End Get
    End Property

    Public ReadOnly Property FournMags() As Table(Of ERegl.FournMag)
        Get
            Return Me.GetTable(Of ERegl.FournMag)
        End Get
    End Property

    ''' <summary>Records that a reminder was sent for the invoice (procedure dbo.UpdateFactRelance).</summary>
    <[Function](Name:="dbo.UpdateFactRelance")>
    Public Function UpdateFactRelance(<Parameter(DbType:="Int")> ByVal idFact As System.Nullable(Of Integer)) As Integer
        ' Passing the current method lets ExecuteMethodCall read its Function and Parameter
        ' attributes, then call dbo.UpdateFactRelance with idFact. ReturnValue is the procedure's
        ' return value, cast to Integer.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idFact)
        Return CType(result.ReturnValue, Integer)
    End Function
End Class

Namespace ERegl

    <Table(Name:="dbo.Reglement")>
    Partial Public Class Reglement
        ''' <summary>
        ''' Built in New with actions that set or clear each link's Reglement as links are added or
        ''' removed.
        ''' </summary>
        Private _Regl_Fact As EntitySet(Of Regl_Fact)

        Public Sub New()
            ' A link added to the payment points back to it, so that its idRegl is the new id on insert.
            _Regl_Fact = New EntitySet(Of Regl_Fact)(Sub(rf) rf.Reglement = Me, Sub(rf) rf.Reglement = Nothing)
        End Sub

        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="Int NOT NULL")>
        Public Property idClient As Integer
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property montant As Decimal
        <Column(DbType:="Int NOT NULL")>
        Public Property idModeRegl As Integer
        <Column(DbType:="DateTime NOT NULL")>
        Public Property dateSaisie As Date
        <Column(DbType:="DateTime NOT NULL")>
        Public Property dateEncaissement As Date
        <Column(DbType:="Int")>
        Public Property numRemise As Integer?
        ''' <summary>
        ''' Payment id to Regl_Fact.idRegl. It is the other side of Regl_Fact.Reglement.
        ''' </summary>
        <Association(Storage:="_Regl_Fact", ThisKey:="id", OtherKey:="idRegl")>
        Public Property Regl_Fact As EntitySet(Of Regl_Fact)
            Get
                Return _Regl_Fact
            End Get
            Set(value As EntitySet(Of Regl_Fact))
                ' Assign replaces the contents item by item, so the attach and detach actions
                ' given in New run for each link.
                _Regl_Fact.Assign(value)
            End Set
        End Property
    End Class

    <Table(Name:="dbo.Regl_Fact")>
    Partial Public Class Regl_Fact
        ''' <summary>
        ''' Named as Storage in the Column attributes, so LINQ to SQL writes these fields directly
        ''' when loading and skips the property setters.
        ''' </summary>
        Private _idRegl As Integer
        Private _idFact As Integer
        Private _Reglement As EntityRef(Of Reglement)
        Private _FactureAvoir As EntityRef(Of FactureAvoir)
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(Storage:="_idRegl", DbType:="Int NOT NULL")>
        Public Property idRegl As Integer
            Get
                Return _idRegl
            End Get
            Set(value As Integer)
                _idRegl = value
            End Set
        End Property
        <Column(Storage:="_idFact", DbType:="Int NOT NULL")>
        Public Property idFact As Integer
            Get
                Return _idFact
            End Get
            Set(value As Integer)
                _idFact = value
            End Set
        End Property
        <Column(DbType:="Decimal(19,2) NOT NULL")>
        Public Property montant As Decimal
        ''' <summary>
        ''' IsForeignKey marks Regl_Fact as the side holding the key, so LINQ to SQL inserts the
        ''' payment before the link.
        ''' </summary>
        <Association(Storage:="_Reglement", ThisKey:="idRegl", OtherKey:="id", IsForeignKey:=True)>
        Public Property Reglement As Reglement
            Get
                Return _Reglement.Entity
            End Get
            Set(value As Reglement)
                ' Setting the reference also copies the payment's current id. For example, a
                ' payment with id 42 gives idRegl 42. A payment not yet inserted still has id 0 at
                ' this point.
                _Reglement.Entity = value
                ' Setting Nothing clears the reference but leaves idRegl at its old value.
                If value IsNot Nothing Then _idRegl = value.id
            End Set
        End Property
        <Association(Storage:="_FactureAvoir", ThisKey:="idFact", OtherKey:="id", IsForeignKey:=True)>
        Public Property FactureAvoir As FactureAvoir
            Get
                Return _FactureAvoir.Entity
            End Get
            Set(value As FactureAvoir)
                _FactureAvoir.Entity = value
                ' Same as for the payment: the invoice's current id is copied, and Nothing leaves
                ' idFact unchanged.
                If value IsNot Nothing Then _idFact = value.id
            End Set
        End Property
    End Class

    <Table(Name:="dbo.FactureAvoir")>
    Partial Public Class FactureAvoir
        ''' <summary>
        ''' The copy of FactureAvoir in this namespace. It has no montantHT and no delivery-note
        ''' association.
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
        <Column(DbType:="TinyInt NOT NULL")>
        Public Property etat As Byte
    End Class

    <Table(Name:="dbo.ModeReglClient")>
    Partial Public Class ModeReglClient
        <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
        <Column(DbType:="VarChar(25) NOT NULL")>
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
    End Class
End Namespace
