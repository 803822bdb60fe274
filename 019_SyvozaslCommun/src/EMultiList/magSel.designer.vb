Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EMultiList
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.magSel")>  _
Public Class magSel
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer

	Private _nom As String

	Private _magSel_Mags As EntitySet(Of magSel_Mag)

	Public Sub New()
		MyBase.New
		Me._magSel_Mags = New EntitySet(Of magSel_Mag)(AddressOf Me.attach_magSel_Mags, AddressOf Me.detach_magSel_Mags)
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

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(25) NOT NULL", CanBeNull:=false)>  _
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

	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="magSel_magSel_Mag", Storage:="_magSel_Mags", ThisKey:="id", OtherKey:="idSel")>  _
	Public Property magSel_Mags() As EntitySet(Of magSel_Mag)
		Get
			Return Me._magSel_Mags
		End Get
		Set
			Me._magSel_Mags.Assign(value)
		End Set
	End Property

	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub

	Private Sub attach_magSel_Mags(ByVal entity As magSel_Mag)
		Me.SendPropertyChanging
		entity.magSel = Me
	End Sub

	Private Sub detach_magSel_Mags(ByVal entity As magSel_Mag)
		Me.SendPropertyChanging
		entity.magSel = Nothing
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.magSel_Mag")>  _
Public Class magSel_Mag
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _idMag As Integer

	Private _idSel As Integer

	Private _magSel As EntityRef(Of magSel)

	Private _FournMag As EntityRef(Of FournMag)

	Public Sub New()
		MyBase.New
		Me._magSel = New EntityRef(Of magSel)()
		Me._FournMag = New EntityRef(Of FournMag)()
	End Sub

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			If ((Me._idMag = value)  _
						= false) Then
				If Me._FournMag.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idSel", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property idSel() As Integer
		Get
			Return Me._idSel
		End Get
		Set
			If ((Me._idSel = value)  _
						= false) Then
				If Me._magSel.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idSel = value
				Me.SendPropertyChanged("idSel")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="magSel_magSel_Mag", Storage:="_magSel", ThisKey:="idSel", OtherKey:="id", IsForeignKey:=true, DeleteOnNull:=true, DeleteRule:="CASCADE")>  _
	Public Property magSel() As magSel
		Get
			Return Me._magSel.Entity
		End Get
		Set
			Dim previousValue As magSel = Me._magSel.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._magSel.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._magSel.Entity = Nothing
					previousValue.magSel_Mags.Remove(Me)
				End If
				Me._magSel.Entity = value
				If (Not (value) Is Nothing) Then
					value.magSel_Mags.Add(Me)
					Me._idSel = value.id
				Else
					Me._idSel = CType(Nothing,Integer)
				End If
				Me.SendPropertyChanged("magSel")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_magSel_Mag", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true, DeleteOnNull:=true, DeleteRule:="CASCADE")>  _
	Public Property FournMag() As FournMag
		Get
			Return Me._FournMag.Entity
		End Get
		Set
			Dim previousValue As FournMag = Me._FournMag.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._FournMag.Entity = Nothing
					previousValue.magSel_Mags.Remove(Me)
				End If
				Me._FournMag.Entity = value
				If (Not (value) Is Nothing) Then
					value.magSel_Mags.Add(Me)
					Me._idMag = value.id
				Else
					Me._idMag = CType(Nothing,Integer)
				End If
				Me.SendPropertyChanged("FournMag")
			End If
		End Set
	End Property

	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
End Namespace
