Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace ModArt

''' <summary>
''' A model (dbo.Model) seen from its subcategory: the columns the subcategory link needs.
''' </summary>
<Table(Name:="dbo.Model")> _
Public Class Model
	Implements INotifyPropertyChanging, INotifyPropertyChanged

	''' <summary>
	''' One shared, nameless PropertyChanging argument is reused for every change notice, so no
	''' object is allocated per change and listeners can't tell which property is changing.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer

	Private _nom As String

	Private _idSCat As Integer

	Private _SousCategorie As EntityRef(Of SousCategorie)

	Public Sub New()
		MyBase.New
		' Assigning Nothing leaves the reference with no loaded or assigned subcategory, which is
		' what lets idSCat be set directly until the association is used.
		Me._SousCategorie = Nothing
	End Sub

	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			' Events fire only on a real change, with Changing before the store and Changed after
			' it.
			If (Me._id <> value) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property

	<Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set
			If (String.Equals(Me._nom, value) = False) Then
				Me.SendPropertyChanging
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property

	<Column(Storage:="_idSCat", DbType:="Int NOT NULL")> _
	Public Property idSCat() As Integer
		Get
			Return Me._idSCat
		End Get
		Set
			If (Me._idSCat <> value) Then
				' Once the subcategory reference is loaded or assigned, the key can only change
				' through the SousCategorie property; a direct change throws.
				If Me._SousCategorie.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idSCat = value
				Me.SendPropertyChanged("idSCat")
			End If
		End Set
	End Property

	<Association(Name:="SousCategorie_Model", Storage:="_SousCategorie", ThisKey:="idSCat", OtherKey:="id", IsForeignKey:=True)> _
	Public Property SousCategorie() As SousCategorie
		Get
			Return Me._SousCategorie.Entity
		End Get
		Set
			Dim previousValue As SousCategorie = Me._SousCategorie.Entity
			' The setter also runs when the value is unchanged but the reference was never loaded
			' or assigned, so even a first assignment of Nothing marks it as assigned.
			If ((Object.Equals(previousValue, value) = False) OrElse (Me._SousCategorie.HasLoadedOrAssignedValue = False)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					' The reference is cleared before leaving the old subcategory's Models list,
					' so this side is already detached while that list changes.
					Me._SousCategorie.Entity = Nothing
					previousValue.Models.Remove(Me)
				End If
				Me._SousCategorie.Entity = value
				If (Not (value) Is Nothing) Then
					value.Models.Add(Me)
					' The field is written directly because the idSCat setter would throw here;
					' for example, a subcategory with id 7 sets the key to 7, and Nothing resets
					' it to 0.
					Me._idSCat = value.id
				Else
					Me._idSCat = CType(Nothing, Integer)
				End If
				Me.SendPropertyChanged("SousCategorie")
			End If
		End Set
	End Property

	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Protected Overridable Sub SendPropertyChanging()
		RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
	End Sub
End Class

End Namespace
