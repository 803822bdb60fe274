Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions



<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.BornesHoraires")>  _
Public Class BornesHoraire
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private _id As Integer
	
	Private _valeurMin As Integer
	
	Private _valeurMax As Integer
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_valeurMin", DbType:="Int NOT NULL")>  _
	Public Property valeurMin() As Integer
		Get
			Return Me._valeurMin
		End Get
		Set
			If ((Me._valeurMin = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._valeurMin = value
				Me.SendPropertyChanged("valeurMin")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_valeurMax", DbType:="Int NOT NULL")>  _
	Public Property valeurMax() As Integer
		Get
			Return Me._valeurMax
		End Get
		Set
			If ((Me._valeurMax = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._valeurMax = value
				Me.SendPropertyChanged("valeurMax")
			End If
		End Set
	End Property
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.BornesRemises")>  _
Public Class BornesRemise
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private _id As Integer
	
	Private _valeurMin As System.Nullable(Of Integer)
	
	Private _valeurMax As System.Nullable(Of Integer)
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_valeurMin", DbType:="Int")>  _
	Public Property valeurMin() As System.Nullable(Of Integer)
		Get
			Return Me._valeurMin
		End Get
		Set
			If (Me._valeurMin.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._valeurMin = value
				Me.SendPropertyChanged("valeurMin")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_valeurMax", DbType:="Int")>  _
	Public Property valeurMax() As System.Nullable(Of Integer)
		Get
			Return Me._valeurMax
		End Get
		Set
			If (Me._valeurMax.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._valeurMax = value
				Me.SendPropertyChanged("valeurMax")
			End If
		End Set
	End Property
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Critere")>  _
Public Class Critere
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private _id As Integer
	
	Private _nom As String
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(30) NOT NULL", CanBeNull:=false)>  _
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set
			If (String.Equals(Me._nom, value) = false) Then
				Me.SendPropertyChanging
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.FilterCrit")>  _
Public Class FilterCrit
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private _id As Integer
	
	Private _uId As Integer
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_uId", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property uId() As Integer
		Get
			Return Me._uId
		End Get
		Set
			If ((Me._uId = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._uId = value
				Me.SendPropertyChanged("uId")
			End If
		End Set
	End Property
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
