' Provides a LINQ to SQL data context for the "Detail" database, exposing seven tables of the
' EMultiList entity types. Each table property returns GetTable for its entity type, so queries
' and changes on it are tracked by this context. The parameterless constructor reads
' DetailConnectionString from the application settings.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Partial Public Class dcMultiListDataContext
	Inherits System.Data.Linq.DataContext
	
	''' <summary>
	''' A single shared attribute-based mapping source is reused by every constructor that takes no
	''' mapping source, so table mappings come from the attributes on the EMultiList classes.
	''' </summary>
	Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New System.Data.Linq.Mapping.AttributeMappingSource
	
	Public Sub New()
		MyBase.New(Global.Syvoza.slCommun.My.MySettings.Default.DetailConnectionString, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As String)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As System.Data.IDbConnection)
		MyBase.New(connection, mappingSource)
	End Sub
	
	''' <summary>
	''' The two constructors that take a mapping source use the caller's mapping instead of the
	''' shared one.
	''' </summary>
	Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public ReadOnly Property magSels() As System.Data.Linq.Table(Of EMultiList.magSel)
		Get
			Return Me.GetTable(Of EMultiList.magSel)
		End Get
	End Property
	
	Public ReadOnly Property magSel_Mags() As System.Data.Linq.Table(Of EMultiList.magSel_Mag)
		Get
			Return Me.GetTable(Of EMultiList.magSel_Mag)
		End Get
	End Property
	
	Public ReadOnly Property FournMags() As System.Data.Linq.Table(Of EMultiList.FournMag)
		Get
			Return Me.GetTable(Of EMultiList.FournMag)
		End Get
	End Property
	
	Public ReadOnly Property magViews() As System.Data.Linq.Table(Of EMultiList.magView)
		Get
			Return Me.GetTable(Of EMultiList.magView)
		End Get
	End Property

	Public ReadOnly Property FilterClis() As System.Data.Linq.Table(Of EMultiList.FilterCli)
		Get
			Return Me.GetTable(Of EMultiList.FilterCli)
		End Get
	End Property

	Public ReadOnly Property FilterCliMags() As System.Data.Linq.Table(Of EMultiList.FilterCliMag)
		Get
			Return Me.GetTable(Of EMultiList.FilterCliMag)
		End Get
	End Property

	Public ReadOnly Property FilterMags() As System.Data.Linq.Table(Of EMultiList.FilterMag)
		Get
			Return Me.GetTable(Of EMultiList.FilterMag)
		End Get
	End Property

End Class
