Imports System
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

<DatabaseAttribute(Name:="Detail")>  _
Partial Public Class dcClientDataContext
    Inherits DataContext
    
    Private Shared mappingSource As MappingSource = New AttributeMappingSource()
    
#Region "Définitions des méthodes d'extensibilité"
    Partial Private Sub OnCreated()
    End Sub
#End Region
    
    Public Sub New()
        MyBase.New(Global.Syvoza.Detail.dtBons2.My.MySettings.Default.DetailConnectionString, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As String, ByVal mappingSource As MappingSource)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As MappingSource)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public ReadOnly Property Commandes() As Table(Of EClient.Commande)
        Get
            Return Me.GetTable(Of EClient.Commande)
        End Get
    End Property
    
    Public ReadOnly Property Clients() As Table(Of EClient.Client)
        Get
            Return Me.GetTable(Of EClient.Client)
        End Get
    End Property
    
    Public ReadOnly Property LivraisonRetours() As Table(Of EClient.LivraisonRetour)
        Get
            Return Me.GetTable(Of EClient.LivraisonRetour)
        End Get
    End Property
    
    Public ReadOnly Property Articles() As Table(Of EClient.Article)
        Get
            Return Me.GetTable(Of EClient.Article)
        End Get
    End Property
    
    Public ReadOnly Property Models() As Table(Of EClient.Model)
        Get
            Return Me.GetTable(Of EClient.Model)
        End Get
    End Property
    
    Public ReadOnly Property MentionFacture() As Table(Of EClient.MentionFacture)
        Get
            Return Me.GetTable(Of EClient.MentionFacture)
        End Get
    End Property
    
    Public ReadOnly Property Agent() As Table(Of EClient.Agent)
        Get
            Return Me.GetTable(Of EClient.Agent)
        End Get
    End Property
    
    Public ReadOnly Property FournMags() As Table(Of EClient.FournMag)
        Get
            Return Me.GetTable(Of EClient.FournMag)
        End Get
    End Property
    
    Public ReadOnly Property LigneLivrLibres() As Table(Of EClient.LigneLivrLibre)
        Get
            Return Me.GetTable(Of EClient.LigneLivrLibre)
        End Get
    End Property
    
    Public ReadOnly Property LigneLivrs() As Table(Of EClient.LigneLivr)
        Get
            Return Me.GetTable(Of EClient.LigneLivr)
        End Get
    End Property
    
    Public ReadOnly Property ListBLClients() As Table(Of EClient.ListBLClient)
        Get
            Return Me.GetTable(Of EClient.ListBLClient)
        End Get
    End Property
    
    Public ReadOnly Property StatClients() As Table(Of EClient.StatClient)
        Get
            Return Me.GetTable(Of EClient.StatClient)
        End Get
    End Property
    
    Public ReadOnly Property FactureAvoirs() As Table(Of EClient.FactureAvoir)
        Get
            Return Me.GetTable(Of EClient.FactureAvoir)
        End Get
    End Property
    
    <FunctionAttribute(Name:="dbo.UpdateBL")>  _
    Public Function UpdateBL(<Parameter(DbType:="Int")> ByVal idBL As System.Nullable(Of Integer), <Parameter(DbType:="Int")> ByVal idFact As System.Nullable(Of Integer), <Parameter(DbType:="VarChar(20)")> ByVal num As String) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idBL, idFact, num)
        Return CType(result.ReturnValue,Integer)
    End Function
End Class
