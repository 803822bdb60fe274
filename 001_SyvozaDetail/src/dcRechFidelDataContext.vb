Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

''' <summary>
''' LINQ to SQL view of the loyalty cards for frmFidelRecherche: emptying the mobile numbers of
''' the chosen cards, and adding a bonus line to a card (procedure AddFidelDetail).
''' </summary>
<Database(Name:="Detail")>
Partial Public Class dcRechFidelDataContext
    Inherits DataContext

    ''' <summary>
    ''' Built once from the attributes below and shared by every context of this class.
    ''' </summary>
    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property CarteFidels() As Table(Of CarteFidel)
        Get
            Return Me.GetTable(Of CarteFidel)
        End Get
    End Property

    ''' <summary>
    ''' All parameters are ByVal, so only the procedure's RETURN value comes back.
    ''' </summary>
    <[Function](Name:="dbo.AddFidelDetail")>
    Public Function AddFidelDetail(<Parameter(DbType:="Int")> ByVal idCarteFidel As System.Nullable(Of Integer), <Parameter(DbType:="SmallDateTime")> ByVal dateAchat As Date, <Parameter(DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long), <Parameter(DbType:="VarChar(100)")> ByVal description As String, <Parameter(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer), <Parameter(DbType:="Decimal(9,2)")> ByVal quantite As System.Nullable(Of Decimal), <Parameter(DbType:="SmallMoney")> ByVal pVente As System.Nullable(Of Decimal), <Parameter(DbType:="SmallMoney")> ByVal pVendu As System.Nullable(Of Decimal), <Parameter(DbType:="Bit")> ByVal utilise As System.Nullable(Of Boolean), <Parameter(DbType:="Int")> ByVal idVendeur As System.Nullable(Of Integer), <Parameter(DbType:="Bit")> ByVal isRemiseBon As System.Nullable(Of Boolean)) As Integer
        ' Arguments go in signature order, and a nullable argument left as Nothing is sent as
        ' NULL. dateAchat maps to SmallDateTime, which keeps minutes but no seconds.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idCarteFidel, dateAchat, idArt, description, idMag, quantite, pVente, pVendu, utilise, idVendeur, isRemiseBon)
        Return CType(result.ReturnValue, Integer)
    End Function
End Class

''' <summary>A loyalty card (dbo.CarteFidel): only the columns the search changes.</summary>
<Table(Name:="dbo.CarteFidel")>
Partial Public Class CarteFidel
    Private _id As Integer
    Private _mobile As String

    ''' <summary>
    ''' The setters raise no notifications, so LINQ to SQL keeps a copy of each loaded card and
    ''' finds a changed mobile by comparison on SubmitChanges.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            Me._id = value
        End Set
    End Property

    ''' <summary>
    ''' Up to 15 characters; setting Nothing writes NULL, which is how numbers are emptied.
    ''' </summary>
    <Column(Storage:="_mobile", DbType:="VarChar(15)")>
    Public Property mobile() As String
        Get
            Return Me._mobile
        End Get
        Set(ByVal value As String)
            Me._mobile = value
        End Set
    End Property
End Class
