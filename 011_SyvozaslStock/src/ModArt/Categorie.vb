' Maps three LINQ to SQL tables, TVA, Categorie and SousCategorie, to change-tracking entity
' classes linked in a chain: one TVA rate to many categories, one category to many subcategories,
' and one subcategory to many models. Each child holds a raw foreign-key field and an EntityRef to
' its parent. Each parent holds an EntitySet of children whose attach and detach callbacks write
' back to the child's reference property. Every setter raises PropertyChanging before it stores a
' value and PropertyChanged after it, so a DataContext can snapshot originals before edits.
' Setting either side of a link keeps the other side and the key field in step.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace ModArt

<Table(Name:="dbo.SousCategorie")> _
Public Class SousCategorie
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

	''' <summary>
	''' One shared instance serves every PropertyChanging event, because the argument carries no
	''' property name and so never differs between calls.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer

	Private _nom As String

	Private _idCat As Integer

	''' <summary>
	''' Holds the models whose idSCat matches this id. The constructor wires its add and remove
	''' callbacks so that membership changes flow into each Model's own reference.
	''' </summary>
	Private _Models As EntitySet(Of Model)

    ''' <summary>
    ''' Link to the parent category. Once a category is assigned, idCat mirrors its id and can no
    ''' longer be set directly.
    ''' </summary>
    Private _Categorie As EntityRef(Of Categorie)

#Region "Le constructeur"
	Public Sub New()
		MyBase.New
		' The callbacks passed here run whenever a Model is added to or removed from the set,
		' including through Assign in the Models setter.
		Me._Models = New EntitySet(Of Model)(AddressOf Me.attach_Models, AddressOf Me.detach_Models)
		Me._Categorie = Nothing
	End Sub
#End Region

	'''<Summary>
	''' le Chanp id 
	'''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			' Writing an equal value raises no events, so the change tracker records nothing. The
			' key is generated by the database, and AutoSync.OnInsert reads it back after an
			' insert.
			If (Me._id <> value) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property

	'''<Summary>
	''' le Chanp nom 
	'''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>  _
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set
			' The shared String.Equals treats two Nothing values as equal and does not fail when
			' the current name is still Nothing, as on a fresh instance.
			If (String.Equals(Me._nom, value) = false) Then
				Me.SendPropertyChanging
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property

	'''<Summary>
	''' le Chanp idCat 
	'''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idCat", DbType:="Int NOT NULL")> _
	Public Property idCat() As Integer
		Get
			Return Me._idCat
		End Get
		Set
			If ((Me._idCat = value)  _
						= false) Then
				' Once the Categorie reference is loaded or assigned, the key must change through
				' that property instead, so a direct write throws rather than let idCat and the
				' reference disagree.
				If Me._Categorie.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idCat = value
				Me.SendPropertyChanged("idCat")
			End If
		End Set
	End Property

	'''<Summary>
	''' Le lien avec les models de se sous categorie
	'''<Summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="SousCategorie_Model", Storage:="_Models", ThisKey:="id", OtherKey:="idSCat")>  _
	Public Property Models() As EntitySet(Of Model)
		Get
			Return Me._Models
		End Get
		Set
			' Assign swaps the set's contents, so each removed model passes through detach_Models
			' and each added one through attach_Models.
			Me._Models.Assign(value)
		End Set
    End Property

	'''<Summary>
	''' Le lien avec la categorie de cette sous categorie
	'''<Summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Categorie_SousCategorie", Storage:="_Categorie", ThisKey:="idCat", OtherKey:="id", IsForeignKey:=true, DeleteOnNull:=true, DeleteRule:="CASCADE")>  _
	Public Property Categorie() As Categorie
		Get
			Return Me._Categorie.Entity
		End Get
		Set
			Dim previousValue As Categorie = Me._Categorie.Entity
			' The second test lets the first assignment through even when it is Nothing over
			' Nothing, so a never-loaded reference still gets marked as assigned.
			If ((Object.Equals(previousValue, value)  _
						= false)  _
						OrElse (Me._Categorie.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					' The reference is cleared before Remove so that, when the old parent's detach
					' callback sets Categorie to Nothing again, the guard above finds nothing to
					' change and the nested call returns without recursing.
					Me._Categorie.Entity = Nothing
					previousValue.SousCategories.Remove(Me)
				End If
				' The reference is stored before Add for the same reason. Add runs
				' attach_SousCategories, which sets Categorie = Me; previousValue now equals value
				' and the reference is assigned, so that nested call stops at the guard.
				Me._Categorie.Entity = value
				If (Not (value) Is Nothing) Then
					value.SousCategories.Add(Me)
					' The key is copied from the parent, so a category with id 7 leaves idCat at
					' 7. Because of DeleteOnNull, clearing the parent instead marks this
					' subcategory for deletion when changes are submitted.
					Me._idCat = value.id
				Else
					' With no parent, the key falls back to 0, the Integer default.
					Me._idCat = CType(Nothing, Integer)
				End If
				Me.SendPropertyChanged("Categorie")
			End If
		End Set
    End Property

#Region "Implémente les deux interfaces notificatrices nécessaires à LinqToSql"
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Protected Overridable Sub SendPropertyChanging()
		' Events are raised only when a handler is attached; PropertyChangingEvent is the backing
		' field VB generates for the event.
		If ((Not (Me.PropertyChangingEvent) Is Nothing)) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Not (Me.PropertyChangedEvent) Is Nothing)) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub

#End Region

	''' <summary>
	''' Runs when a Model enters Models; it flags this subcategory as changing and points the model
	''' back at it through the model's own reference property.
	''' </summary>
	Private Sub attach_Models(ByVal entity As Model)
		Me.SendPropertyChanging
		entity.SousCategorie = Me
	End Sub

	''' <summary>
	''' Runs when a Model leaves Models; it clears the model's reference so the model no longer
	''' points at this subcategory.
	''' </summary>
	Private Sub detach_Models(ByVal entity As Model)
		Me.SendPropertyChanging
		entity.SousCategorie = Nothing
    End Sub
End Class

<Table(Name:="dbo.Categorie")> _
Public Class Categorie
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer

	Private _nom As String

	Private _IdTva As Integer

	Private _compteNat As String

	Private _compteExport As String

	Private _compteCE As String

	Private _compteFRExo As String

	''' <summary>
	''' Holds the subcategories whose idCat equals this id, kept in step with each child's Categorie
	''' property through attach_SousCategories and detach_SousCategories.
	''' </summary>
	Private _SousCategories As EntitySet(Of SousCategorie)

	''' <summary>
	''' Link to the TVA rate; IdTva mirrors its id once a rate is assigned.
	''' </summary>
	Private _TVA As EntityRef(Of TVA)

#Region "Le constructeur"
    Public Sub New()
        MyBase.New()
        Me._SousCategories = New EntitySet(Of SousCategorie)(AddressOf Me.attach_SousCategories, AddressOf Me.detach_SousCategories)
        Me._TVA = Nothing
    End Sub
#End Region

	'''<Summary>
	''' Le Champ Id
	'''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If (Me._id <> value) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
    End Property

    '''<Summary>
    ''' Le Champ nom
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)> _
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

    '''<Summary>
    ''' Le champ IdTva
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IdTva", DbType:="Int NOT NULL")> _
	Public Property IdTva() As Integer
		Get
			Return Me._IdTva
		End Get
		Set
			If ((Me._IdTva = value)  _
						= false) Then
				' As with idCat, a loaded or assigned TVA reference blocks direct edits of the
				' key, so IdTva changes only through the TVA property at that point.
				If Me._TVA.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._IdTva = value
				Me.SendPropertyChanged("IdTva")
			End If
		End Set
    End Property

    '''<Summary>
    ''' Le champ compteNat
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteNat", DbType:="VarChar(13)")> _
	Public Property compteNat() As String
		Get
			Return Me._compteNat
		End Get
		Set
			' The four account fields map to nullable VarChar(13) columns, so Nothing is a valid
			' value here and compares equal to another Nothing.
			If (String.Equals(Me._compteNat, value) = false) Then
				Me.SendPropertyChanging
				Me._compteNat = value
				Me.SendPropertyChanged("compteNat")
			End If
		End Set
    End Property

    '''<Summary>
    ''' Le Champ compteExport
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteExport", DbType:="VarChar(13)")>
    Public Property compteExport() As String
        Get
            Return Me._compteExport
        End Get
        Set(value As String)
            If (String.Equals(Me._compteExport, value) = False) Then
                Me.SendPropertyChanging()
                Me._compteExport = value
                Me.SendPropertyChanged("compteExport")
            End If
        End Set
    End Property

    '''<Summary>
    ''' Le Champ compteCE
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteCE", DbType:="VarChar(13)")>
    Public Property compteCE() As String
        Get
            Return Me._compteCE
        End Get
        Set(value As String)
            If (String.Equals(Me._compteCE, value) = False) Then
                Me.SendPropertyChanging()
                Me._compteCE = value
                Me.SendPropertyChanged("compteCE")
            End If
        End Set
    End Property

    '''<Summary>
    ''' Le champ compteFRExo
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_compteFRExo", DbType:="VarChar(13)")>
    Public Property compteFRExo() As String
        Get
            Return Me._compteFRExo
        End Get
        Set(value As String)
            If (String.Equals(Me._compteFRExo, value) = False) Then
                Me.SendPropertyChanging()
                Me._compteFRExo = value
                Me.SendPropertyChanged("compteFRExo")
            End If
        End Set
    End Property

    '''<Summary>
    ''' Les sous categories de cette categorie
    '''<Summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Categorie_SousCategorie", Storage:="_SousCategories", ThisKey:="id", OtherKey:="idCat")>  _
	Public Property SousCategories() As EntitySet(Of SousCategorie)
		Get
			Return Me._SousCategories
		End Get
		Set
			Me._SousCategories.Assign(value)
		End Set
    End Property

    '''<Summary>
    ''' La Tva de cette categorie
    '''<Summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="TVA_Categorie", Storage:="_TVA", ThisKey:="IdTva", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property TVA() As TVA
		Get
			Return Me._TVA.Entity
		End Get
		Set
			Dim previousValue As TVA = Me._TVA.Entity
			' Same two-sided update as SousCategorie.Categorie: drop this category from the old
			' rate's Categories, store the new reference before adding to its set, then copy the
			' rate's id into IdTva.
			If ((Object.Equals(previousValue, value)  _
						= false)  _
						OrElse (Me._TVA.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._TVA.Entity = Nothing
					previousValue.Categories.Remove(Me)
				End If
				Me._TVA.Entity = value
				If (Not (value) Is Nothing) Then
					value.Categories.Add(Me)
					Me._IdTva = value.id
				Else
					' This link has no DeleteOnNull, so clearing the TVA only resets IdTva to 0
					' rather than marking the category for deletion.
					Me._IdTva = CType(Nothing, Integer)
				End If
				Me.SendPropertyChanged("TVA")
			End If
		End Set
    End Property

#Region "Implémente les deux interfaces notificatrices nécessaires à LinqToSql"
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Protected Overridable Sub SendPropertyChanging()
		If ((Not (Me.PropertyChangingEvent) Is Nothing)) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Not (Me.PropertyChangedEvent) Is Nothing)) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub

#End Region

	''' <summary>
	''' Runs when a subcategory is added to SousCategories; setting its Categorie moves it off any
	''' previous parent and copies this id into its idCat.
	''' </summary>
	Private Sub attach_SousCategories(ByVal entity As SousCategorie)
		Me.SendPropertyChanging
		entity.Categorie = Me
	End Sub

	''' <summary>
	''' Runs on removal; clearing the child's Categorie resets its idCat to 0 and, through
	''' DeleteOnNull, marks the child for deletion on submit.
	''' </summary>
	Private Sub detach_SousCategories(ByVal entity As SousCategorie)
		Me.SendPropertyChanging
		entity.Categorie = Nothing
    End Sub
End Class

<Table(Name:="dbo.TVA")> _
Public Class TVA
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	''' <summary>
	''' This primary key has no IsDbGenerated flag, so callers supply the id themselves before an
	''' insert.
	''' </summary>
	Private _id As Integer

	''' <summary>
	''' Nullable rate stored as Decimal(5,2), which allows values up to 999.99; Nothing leaves the
	''' column empty.
	''' </summary>
	Private _tva As System.Nullable(Of Decimal)

	Private _Categories As EntitySet(Of Categorie)

#Region "Le constructeur"
	Public Sub New()
		MyBase.New
		Me._Categories = New EntitySet(Of Categorie)(AddressOf Me.attach_Categories, AddressOf Me.detach_Categories)
	End Sub
#End Region

    '''<Summary>
    ''' Le Champ Id
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If (Me._id <> value) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
    End Property

    '''<Summary>
    ''' Le Champ TVA
    '''<Summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_tva", DbType:="Decimal(5,2)")>
    Public Property tva() As System.Nullable(Of Decimal)
        Get
            Return Me._tva
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            ' Nullable.Equals counts two empty values as equal, so setting Nothing over Nothing
            ' raises no events.
            If (Me._tva.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._tva = value
                Me.SendPropertyChanged("tva")
            End If
        End Set
    End Property

    '''<Summary>
    ''' Les categories qui utilise ce taux de tva 
    '''<Summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="TVA_Categorie", Storage:="_Categories", ThisKey:="id", OtherKey:="IdTva")>  _
	Public Property Categories() As EntitySet(Of Categorie)
		Get
			Return Me._Categories
		End Get
		Set
			Me._Categories.Assign(value)
		End Set
    End Property

#Region "Implémente les deux interfaces notificatrices nécessaires à LinqToSql"
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Protected Overridable Sub SendPropertyChanging()
		If ((Not (Me.PropertyChangingEvent) Is Nothing)) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub

	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Not (Me.PropertyChangedEvent) Is Nothing)) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub

#End Region

	''' <summary>
	''' Runs when a category is added to Categories; setting its TVA detaches it from any other rate
	''' and copies this id into its IdTva.
	''' </summary>
	Private Sub attach_Categories(ByVal entity As Categorie)
		Me.SendPropertyChanging
		entity.TVA = Me
	End Sub

	''' <summary>
	''' Runs on removal; clearing the category's TVA resets its IdTva to 0 without deleting the
	''' category.
	''' </summary>
	Private Sub detach_Categories(ByVal entity As Categorie)
		Me.SendPropertyChanging
		entity.TVA = Nothing
    End Sub
End Class
End Namespace
