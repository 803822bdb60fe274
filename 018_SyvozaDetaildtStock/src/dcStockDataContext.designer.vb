Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions
Imports System.Reflection

Partial Public Class dcStockDataContext
	Inherits System.Data.Linq.DataContext
	
	Private Shared mappingSource As MappingSource = New AttributeMappingSource()
	
   #Region "Définitions de méthode d'extensibilité"
   Partial Private Sub OnCreated()
   End Sub
   #End Region
	
	Public Sub New(ByVal connection As String)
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
	
	Public Sub New(ByVal connection As System.Data.IDbConnection)
		MyBase.New(connection, mappingSource)
		OnCreated
	End Sub
	
	<Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.UpdateQttComArtBC")>  _
	Public Function UpdateQttComArtBC(<Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="idBon", DbType:="Int")> ByVal idBon As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="idArt", DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long), <Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="qte", DbType:="Decimal(18,3)")> ByVal qte As System.Nullable(Of Decimal)) As Integer
		Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idBon, idArt, qte)
		Return CType(result.ReturnValue,Integer)
	End Function
	
	<Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.UpdatePAModeleBC")>  _
	Public Function UpdatePAModeleBC(<Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="idMod", DbType:="Int")> ByVal idMod As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="idBon", DbType:="Int")> ByVal idBon As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="PA", DbType:="Decimal(18,3)")> ByVal pA As System.Nullable(Of Decimal)) As Integer
		Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idMod, idBon, pA)
		Return CType(result.ReturnValue,Integer)
	End Function
	
	<Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.UpdatePVModeleBC")>  _
	Public Function UpdatePVModeleBC(<Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="idMod", DbType:="Int")> ByVal idMod As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="idBon", DbType:="Int")> ByVal idBon As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(Name:="PV", DbType:="Decimal(18,3)")> ByVal pV As System.Nullable(Of Decimal)) As Integer
		Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idMod, idBon, pV)
		Return CType(result.ReturnValue,Integer)
	End Function
End Class
