Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Partial Public Class dcCaisseDataContext
	Inherits System.Data.Linq.DataContext
	
	Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New System.Data.Linq.Mapping.AttributeMappingSource()
	
  #Region "Extensibility Method Definitions"
  Partial Private Sub OnCreated()
  End Sub
  #End Region
	
	Public Sub New()
		MyBase.New(Settings.Default.DetailConnectionString, mappingSource)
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
	
	Public ReadOnly Property Caisses() As System.Data.Linq.Table(Of Caisse)
		Get
			Return Me.GetTable(Of Caisse)
		End Get
	End Property
	
	Public ReadOnly Property Tickets() As System.Data.Linq.Table(Of Ticket)
		Get
			Return Me.GetTable(Of Ticket)
		End Get
	End Property
	
	Public ReadOnly Property FournMags() As System.Data.Linq.Table(Of FournMag)
		Get
			Return Me.GetTable(Of FournMag)
		End Get
	End Property
	
	Public ReadOnly Property Clients() As System.Data.Linq.Table(Of Client)
		Get
			Return Me.GetTable(Of Client)
		End Get
	End Property
	
	Public ReadOnly Property BonMairies() As System.Data.Linq.Table(Of BonMairie)
		Get
			Return Me.GetTable(Of BonMairie)
		End Get
	End Property
	
	Public ReadOnly Property AvAcs() As System.Data.Linq.Table(Of AvAc)
		Get
			Return Me.GetTable(Of AvAc)
		End Get
	End Property
	
	Public ReadOnly Property Devis() As System.Data.Linq.Table(Of Devi)
		Get
			Return Me.GetTable(Of Devi)
		End Get
	End Property
	
	Public ReadOnly Property DevisDetails() As System.Data.Linq.Table(Of DevisDetail)
		Get
			Return Me.GetTable(Of DevisDetail)
		End Get
	End Property
End Class

Namespace ECaisse
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Caisse")>  _
Partial Public Class Caisse
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _idMag As Integer
	
	Private _date As Date
	
	Private _closed As Boolean
	
	Private _closedTime As System.Nullable(Of Date)
	
	Private _commentaire As String
	
	Private _fondCaisse As Decimal
	
	Private _empreinte As String
	
	Private _Tickets As EntitySet(Of Ticket)
	
  #Region "Extensibility Method Definitions"
  Partial Private Sub OnLoaded()
  End Sub
  Partial Private Sub OnValidate(ByVal action As System.Data.Linq.ChangeAction)
    End Sub
  Partial Private Sub OnCreated()
  End Sub
  Partial Private Sub OnidChanging(value As Integer)
    End Sub
  Partial Private Sub OnidChanged()
    End Sub
  Partial Private Sub OnidMagChanging(value As Integer)
    End Sub
  Partial Private Sub OnidMagChanged()
    End Sub
  Partial Private Sub OndateChanging(value As Date)
    End Sub
  Partial Private Sub OndateChanged()
    End Sub
  Partial Private Sub OnclosedChanging(value As Boolean)
    End Sub
  Partial Private Sub OnclosedChanged()
    End Sub
  Partial Private Sub OnclosedTimeChanging(value As System.Nullable(Of Date))
    End Sub
  Partial Private Sub OnclosedTimeChanged()
    End Sub
  Partial Private Sub OncommentaireChanging(value As String)
    End Sub
  Partial Private Sub OncommentaireChanged()
    End Sub
  Partial Private Sub OnfondCaisseChanging(value As Decimal)
    End Sub
  Partial Private Sub OnfondCaisseChanged()
    End Sub
  Partial Private Sub OnempreinteChanging(value As String)
    End Sub
  Partial Private Sub OnempreinteChanged()
    End Sub
  #End Region
	
	Public Sub New()
		MyBase.New
		Me._Tickets = New EntitySet(Of Ticket)(AddressOf Me.attach_Tickets, AddressOf Me.detach_Tickets)
		OnCreated
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.OnidChanging(value)
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
				Me.OnidChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL")>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			If ((Me._idMag = value)  _
						= false) Then
				Me.OnidMagChanging(value)
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
				Me.OnidMagChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="date", Storage:="_date", DbType:="DateTime NOT NULL")>  _
	Public Property [date]() As Date
		Get
			Return Me._date
		End Get
		Set
			If ((Me._date = value)  _
						= false) Then
				Me.OndateChanging(value)
				Me.SendPropertyChanging
				Me._date = value
				Me.SendPropertyChanged("date")
				Me.OndateChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_closed", DbType:="Bit NOT NULL")>  _
	Public Property closed() As Boolean
		Get
			Return Me._closed
		End Get
		Set
			If ((Me._closed = value)  _
						= false) Then
				Me.OnclosedChanging(value)
				Me.SendPropertyChanging
				Me._closed = value
				Me.SendPropertyChanged("closed")
				Me.OnclosedChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_closedTime", DbType:="DateTime")>  _
	Public Property closedTime() As System.Nullable(Of Date)
		Get
			Return Me._closedTime
		End Get
		Set
			If (Me._closedTime.Equals(value) = false) Then
				Me.OnclosedTimeChanging(value)
				Me.SendPropertyChanging
				Me._closedTime = value
				Me.SendPropertyChanged("closedTime")
				Me.OnclosedTimeChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_commentaire", DbType:="VarChar(250)")>  _
	Public Property commentaire() As String
		Get
			Return Me._commentaire
		End Get
		Set
			If (String.Equals(Me._commentaire, value) = false) Then
				Me.OncommentaireChanging(value)
				Me.SendPropertyChanging
				Me._commentaire = value
				Me.SendPropertyChanged("commentaire")
				Me.OncommentaireChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fondCaisse", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property fondCaisse() As Decimal
		Get
			Return Me._fondCaisse
		End Get
		Set
			If ((Me._fondCaisse = value)  _
						= false) Then
				Me.OnfondCaisseChanging(value)
				Me.SendPropertyChanging
				Me._fondCaisse = value
				Me.SendPropertyChanged("fondCaisse")
				Me.OnfondCaisseChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_empreinte", DbType:="NVarChar(256) NOT NULL", CanBeNull:=false)>  _
	Public Property empreinte() As String
		Get
			Return Me._empreinte
		End Get
		Set
			If (String.Equals(Me._empreinte, value) = false) Then
				Me.OnempreinteChanging(value)
				Me.SendPropertyChanging
				Me._empreinte = value
				Me.SendPropertyChanged("empreinte")
				Me.OnempreinteChanged
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Caisse_Ticket", Storage:="_Tickets", ThisKey:="id", OtherKey:="idCaisse")>  _
	Public Property Tickets() As EntitySet(Of Ticket)
		Get
			Return Me._Tickets
		End Get
		Set
			Me._Tickets.Assign(value)
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	Private Sub attach_Tickets(ByVal entity As Ticket)
		Me.SendPropertyChanging
		entity.Caisse = Me
	End Sub
	
	Private Sub detach_Tickets(ByVal entity As Ticket)
		Me.SendPropertyChanging
		entity.Caisse = Nothing
	End Sub
End Class
End Namespace
