Option Strict On
Option Explicit On

Imports System.Reflection

<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Public Class dcFidelDataContext
    Inherits Global.System.Data.Linq.DataContext
    
    Private Shared mappingSource As Global.System.Data.Linq.Mapping.MappingSource = New Global.System.Data.Linq.Mapping.AttributeMappingSource()
    
    Public Sub New()
        MyBase.New(My.MySettings.Default.DetailConnectionString1, mappingSource)
    End Sub
    
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub
    
    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub
    
    Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub
    
    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub
    
    Public ReadOnly Property FournMags() As System.Data.Linq.Table(Of FournMag)
        Get
            Return Me.GetTable(Of FournMag)
        End Get
    End Property
    
    Public ReadOnly Property FidElite_CarteFidels() As System.Data.Linq.Table(Of FidElite_CarteFidel)
        Get
            Return Me.GetTable(Of FidElite_CarteFidel)
        End Get
    End Property
    
    Public ReadOnly Property Vendeurs() As System.Data.Linq.Table(Of Vendeur)
        Get
            Return Me.GetTable(Of Vendeur)
        End Get
    End Property
    
    Public ReadOnly Property SMSModele() As System.Data.Linq.Table(Of SMSModele)
        Get
            Return Me.GetTable(Of SMSModele)
        End Get
    End Property
    
    Public ReadOnly Property SMSBatch() As System.Data.Linq.Table(Of SMSBatch)
        Get
            Return Me.GetTable(Of SMSBatch)
        End Get
    End Property
    
    Public ReadOnly Property SMSBatchFidel() As System.Data.Linq.Table(Of SMSBatchFidel)
        Get
            Return Me.GetTable(Of SMSBatchFidel)
        End Get
    End Property
    
    Public ReadOnly Property CarteFidelDetails() As System.Data.Linq.Table(Of CarteFidelDetail)
        Get
            Return Me.GetTable(Of CarteFidelDetail)
        End Get
    End Property
    
    Public ReadOnly Property Article() As System.Data.Linq.Table(Of Article)
        Get
            Return Me.GetTable(Of Article)
        End Get
    End Property
    
    Public ReadOnly Property BonAchatAutomatique() As System.Data.Linq.Table(Of BonAchatAutomatique)
        Get
            Return Me.GetTable(Of BonAchatAutomatique)
        End Get
    End Property
    
    Public ReadOnly Property CarteFidel() As System.Data.Linq.Table(Of CarteFidel)
        Get
            Return Me.GetTable(Of CarteFidel)
        End Get
    End Property
    
    Public ReadOnly Property CarteFidelEnfant() As System.Data.Linq.Table(Of CarteFidelEnfant)
        Get
            Return Me.GetTable(Of CarteFidelEnfant)
        End Get
    End Property
    
    Public ReadOnly Property BonAchat() As System.Data.Linq.Table(Of BonAchat)
        Get
            Return Me.GetTable(Of BonAchat)
        End Get
    End Property
    
    <Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.DeleteFidel")>  _
    Public Function DeleteFidel(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal id As System.Nullable(Of Integer)) As Integer
        Dim result As System.Data.Linq.IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), id)
        Return CType(result.ReturnValue,Integer)
    End Function
End Class
