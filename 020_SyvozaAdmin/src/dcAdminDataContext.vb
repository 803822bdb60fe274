Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

''' <summary>
''' Admin's LINQ to SQL context over the main database: the entities of dataClasses.dbml.vb, the
''' stations, stores and views of slCommun, and the documents whose numbers frmNumerotationBon
''' checks; SetNumBon is the procedure of the same name.
''' </summary>
<Database(Name:="Detail")>
Partial Public Class dcAdminDataContext
    Inherits DataContext

    ''' <summary>
    ''' Shared, so every context instance uses one AttributeMappingSource, which builds the mapping
    ''' from the Table, Column and Function attributes of these classes.
    ''' </summary>
    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    ''' <summary>
    ''' connection is a connection string; no connection is opened until a query runs or changes are
    ''' submitted.
    ''' </summary>
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' Each table property returns a queryable table; nothing is read until a query over it is
    ''' enumerated, and the rows read are tracked by this context.
    ''' </summary>
    Public ReadOnly Property CodePostals() As Table(Of CodePostal)
        Get
            Return Me.GetTable(Of CodePostal)()
        End Get
    End Property

    Public ReadOnly Property Versions() As Table(Of Version)
        Get
            Return Me.GetTable(Of Version)()
        End Get
    End Property

    Public ReadOnly Property Criteres() As Table(Of Critere)
        Get
            Return Me.GetTable(Of Critere)()
        End Get
    End Property

    Public ReadOnly Property NumBons() As Table(Of NumBons)
        Get
            Return Me.GetTable(Of NumBons)()
        End Get
    End Property

    Public ReadOnly Property Commandes() As Table(Of Commande)
        Get
            Return Me.GetTable(Of Commande)()
        End Get
    End Property

    ''' <summary>
    ''' Qualified from the root namespace so that these resolve to the entity classes of slCommun
    ''' whatever the imports of this file.
    ''' </summary>
    Public ReadOnly Property Postes() As Table(Of Global.Syvoza.slCommun.Poste)
        Get
            Return Me.GetTable(Of Global.Syvoza.slCommun.Poste)()
        End Get
    End Property

    Public ReadOnly Property FournMags() As Table(Of Global.Syvoza.slCommun.FournMag)
        Get
            Return Me.GetTable(Of Global.Syvoza.slCommun.FournMag)()
        End Get
    End Property

    Public ReadOnly Property magViews() As Table(Of Global.Syvoza.slCommun.EMultiList.magView)
        Get
            Return Me.GetTable(Of Global.Syvoza.slCommun.EMultiList.magView)()
        End Get
    End Property

    Public ReadOnly Property LivraisonRetours() As Table(Of LivraisonRetour)
        Get
            Return Me.GetTable(Of LivraisonRetour)()
        End Get
    End Property

    Public ReadOnly Property FactureAvoirs() As Table(Of FactureAvoir)
        Get
            Return Me.GetTable(Of FactureAvoir)()
        End Get
    End Property

    ''' <summary>
    ''' The Function attribute ties this method to the stored procedure; its parameters are sent
    ''' under their own names (type, idSrc, idDest, numero), so renaming one changes what the
    ''' procedure receives.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.SetNumBon")>
    Public Function SetNumBon(<Parameter(DbType:="TinyInt")> ByVal type As System.Nullable(Of Byte),
                              <Parameter(DbType:="Int")> ByVal idSrc As System.Nullable(Of Integer),
                              <Parameter(DbType:="Int")> ByVal idDest As System.Nullable(Of Integer),
                              <Parameter(DbType:="Int")> ByVal numero As System.Nullable(Of Integer)) As Integer
        ' ExecuteMethodCall finds the attributes through the current MethodInfo; a Nothing
        ' argument reaches the procedure as NULL.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), type, idSrc, idDest, numero)
        ' ReturnValue holds the procedure's return value; CType turns a Nothing into 0.
        Return CType(result.ReturnValue, Integer)
    End Function
End Class

''' <summary>Delivery notes and returns (dbo.LivraisonRetour): the columns the numbering reads.</summary>
<Table(Name:="dbo.LivraisonRetour")>
Public Class LivraisonRetour
    ''' <summary>
    ''' No column name is given, so each property maps to the column of the same name; IsDbGenerated
    ''' lets the server fill id on insert and the context read it back.
    ''' </summary>
    <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property id As Integer
    <Column(DbType:="TinyInt NOT NULL")>
    Public Property type As Byte
    <Column(DbType:="Int NOT NULL")>
    Public Property idMag As Integer
    ''' <summary>
    ''' numero is text up to 10 characters and may be NULL, read as Nothing.
    ''' </summary>
    <Column(DbType:="VarChar(10)")>
    Public Property numero As String
    ''' <summary>
    ''' idFact may be NULL, which the Nullable type carries as Nothing.
    ''' </summary>
    <Column(DbType:="Int")>
    Public Property idFact As System.Nullable(Of Integer)
End Class

''' <summary>Invoices and credit notes (dbo.FactureAvoir): the columns the numbering reads.</summary>
<Table(Name:="dbo.FactureAvoir")>
Public Class FactureAvoir
    ''' <summary>
    ''' Same key mapping as LivraisonRetour; these rows carry no store column.
    ''' </summary>
    <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property id As Integer
    <Column(DbType:="TinyInt NOT NULL")>
    Public Property type As Byte
    <Column(DbType:="VarChar(10)")>
    Public Property numero As String
End Class
