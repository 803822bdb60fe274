Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions
Imports System.Reflection


<System.Data.Linq.Mapping.DatabaseAttribute(Name:="GestionClient")>  _
Partial Public Class dcGestCliDataContext
    Inherits System.Data.Linq.DataContext
    
    Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()
    
    #Region "Extensibility Method Definitions"
    Partial Private Sub OnCreated()
    End Sub
    #End Region
    
    Public Sub New()
        MyBase.New(My.MySettings.Default.GestionClientConnectionString, mappingSource)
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
    
    Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public ReadOnly Property ConnexionLogs() As System.Data.Linq.Table(Of ConnexionLog)
        Get
            Return Me.GetTable(Of ConnexionLog)
        End Get
    End Property
    
    Public ReadOnly Property MobileAccesses() As System.Data.Linq.Table(Of MobileAccess)
        Get
            Return Me.GetTable(Of MobileAccess)
        End Get
    End Property
    
    Public ReadOnly Property Serveur() As System.Data.Linq.Table(Of Serveur)
        Get
            Return Me.GetTable(Of Serveur)
        End Get
    End Property
    
    <System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.IsUnderMaintenance")>  _
    Public Function IsUnderMaintenance(<System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(50)")> ByVal codeCompany As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="Bit")> ByRef maint As System.Nullable(Of Boolean)) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), codeCompany, maint)
        maint = CType(result.GetParameterValue(1),System.Nullable(Of Boolean))
        Return CType(result.ReturnValue,Integer)
    End Function
    
    <System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.GetValue")>  _
    Public Function GetValue(<System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(50)")> ByVal variable As String, <System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(MAX)")> ByRef value As String) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), variable, value)
        value = CType(result.GetParameterValue(1),String)
        Return CType(result.ReturnValue,Integer)
    End Function
End Class
