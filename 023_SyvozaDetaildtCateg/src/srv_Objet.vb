' Maps two SQL Server tables, dbo.Client and dbo.TransportTarifs, to LINQ to SQL entity classes
' through Table, Column and Association attributes. Each property setter compares the old and new
' value and does nothing when they match. Otherwise it raises PropertyChanging, stores the value,
' then raises PropertyChanged with the property name, so a DataContext can track the edit.
' TransportTarif also holds an EntityRef to a Transporteur keyed on idTransporteur. Its
' Transporteur setter keeps that reference, the raw key and the carrier's TransportTarifs
' collection consistent.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

#Region "01.Client"
''' <summary>
''' The primary key idFournMag carries no IsDbGenerated flag, so the caller must assign it before an
''' insert. Every other column is nullable.
''' </summary>
<Table(Name:="dbo.Client")> _
Public Class Client
	Implements INotifyPropertyChanging, INotifyPropertyChanged

	''' <summary>
	''' This single shared instance is reused for every PropertyChanging raise of every Client. Its
	''' empty property name means listeners learn that something is about to change, but not which
	''' property.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

#Region "01.Client.Membres"
	Private _idFournMag As Integer
	Private _idPays As System.Nullable(Of Integer)
	Private _idAgent As System.Nullable(Of Integer)
	Private _devise As String
	Private _modeRegl As String
	Private _encours As System.Nullable(Of Decimal)
	Private _livrAdresse As String
	Private _livrAdresse2 As String
	Private _livrCodePostal As String
	Private _livrVille As String
	Private _livrPays As String
	Private _numClient As String
	Private _priorite As System.Nullable(Of Byte)
	Private _idZone As System.Nullable(Of Integer)

#End Region

	Public Sub New()
		MyBase.New()
	End Sub

#Region "01.Client.Propriétés"
	''' <summary>
	''' Because the getter and setter go through the storage field named here, LINQ to SQL reads and
	''' writes _idFournMag directly when it materializes rows, without firing these events.
	''' </summary>
	<Column(storage:="_idFournMag", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
	Public Property idFournMag() As Integer
		Get
			Return Me._idFournMag
		End Get
		Set(ByVal Value As Integer)
			If ((Me._idFournMag = Value) = False) Then
				Me.SendPropertyChanging()
				Me._idFournMag = Value
				Me.SendPropertyChanged("idFournMag")
			End If
		End Set
	End Property

	<Column(storage:="_idPays", DbType:="Int")> _
	Public Property idPays() As System.Nullable(Of Integer)
		Get
			Return Me._idPays
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			' Nullable.Equals treats two empty values as equal, so assigning Nothing to an already
			' null idPays raises nothing. Going from 5 to Nothing counts as a change.
			If (Me._idPays.Equals(Value) = False) Then
				Me.SendPropertyChanging()
				Me._idPays = Value
				Me.SendPropertyChanged("idPays")
			End If
		End Set
	End Property

	<Column(storage:="_idAgent", DbType:="Int")> _
	Public Property idAgent() As System.Nullable(Of Integer)
		Get
			Return Me._idAgent
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			If (Me._idAgent.Equals(Value) = False) Then
				Me.SendPropertyChanging()
				Me._idAgent = Value
				Me.SendPropertyChanged("idAgent")
			End If
		End Set
	End Property

	<Column(storage:="_devise", DbType:="VarChar(25)")> _
	Public Property devise() As String
		Get
			Return Me._devise
		End Get
		Set(ByVal Value As String)
			' The shared String.Equals accepts Nothing on either side and compares ordinally and
			' case-sensitively. So "EUR" to "eur" is a change, and Nothing to "" is a change as
			' well.
			If (String.Equals(Me._devise, Value) = False) Then
				Me.SendPropertyChanging()
				Me._devise = Value
				Me.SendPropertyChanged("devise")
			End If
		End Set
	End Property

	<Column(storage:="_modeRegl", DbType:="VarChar(25)")> _
	Public Property modeRegl() As String
		Get
			Return Me._modeRegl
		End Get
		Set(ByVal Value As String)
			If (String.Equals(Me._modeRegl, Value) = False) Then
				Me.SendPropertyChanging()
				Me._modeRegl = Value
				Me.SendPropertyChanged("modeRegl")
			End If
		End Set
	End Property

	''' <summary>
	''' The column keeps two decimal places. The setter does no rounding of its own; it only
	''' compares the full Decimal values.
	''' </summary>
	<Column(storage:="_encours", DbType:="Decimal(19,2)")> _
	Public Property encours() As System.Nullable(Of Decimal)
		Get
			Return Me._encours
		End Get
		Set(ByVal Value As System.Nullable(Of Decimal))
			If (Me._encours.Equals(Value) = False) Then
				Me.SendPropertyChanging()
				Me._encours = Value
				Me.SendPropertyChanged("encours")
			End If
		End Set
	End Property

	<Column(storage:="_livrAdresse", DbType:="VarChar(50)")> _
	Public Property livrAdresse() As String
		Get
			Return Me._livrAdresse
		End Get
		Set(ByVal Value As String)
			If (String.Equals(Me._livrAdresse, Value) = False) Then
				Me.SendPropertyChanging()
				Me._livrAdresse = Value
				Me.SendPropertyChanged("livrAdresse")
			End If
		End Set
	End Property

	<Column(storage:="_livrAdresse2", DbType:="VarChar(50)")> _
	Public Property livrAdresse2() As String
		Get
			Return Me._livrAdresse2
		End Get
		Set(ByVal Value As String)
			If (String.Equals(Me._livrAdresse2, Value) = False) Then
				Me.SendPropertyChanging()
				Me._livrAdresse2 = Value
				Me.SendPropertyChanged("livrAdresse2")
			End If
		End Set
	End Property

	''' <summary>
	''' None of the VarChar lengths in this class are checked by the setters. For example, a
	''' 12-character postal code is accepted here, and only the database sees it exceeds
	''' VarChar(10).
	''' </summary>
	<Column(storage:="_livrCodePostal", DbType:="VarChar(10)")> _
	Public Property livrCodePostal() As String
		Get
			Return Me._livrCodePostal
		End Get
		Set(ByVal Value As String)
			If (String.Equals(Me._livrCodePostal, Value) = False) Then
				Me.SendPropertyChanging()
				Me._livrCodePostal = Value
				Me.SendPropertyChanged("livrCodePostal")
			End If
		End Set
	End Property

	<Column(storage:="_livrVille", DbType:="VarChar(32)")> _
	Public Property livrVille() As String
		Get
			Return Me._livrVille
		End Get
		Set(ByVal Value As String)
			If (String.Equals(Me._livrVille, Value) = False) Then
				Me.SendPropertyChanging()
				Me._livrVille = Value
				Me.SendPropertyChanged("livrVille")
			End If
		End Set
	End Property

	<Column(storage:="_livrPays", DbType:="VarChar(20)")> _
	Public Property livrPays() As String
		Get
			Return Me._livrPays
		End Get
		Set(ByVal Value As String)
			If (String.Equals(Me._livrPays, Value) = False) Then
				Me.SendPropertyChanging()
				Me._livrPays = Value
				Me.SendPropertyChanged("livrPays")
			End If
		End Set
	End Property

	<Column(storage:="_numClient", DbType:="VarChar(15)")> _
	Public Property numClient() As String
		Get
			Return Me._numClient
		End Get
		Set(ByVal Value As String)
			If (String.Equals(Me._numClient, Value) = False) Then
				Me.SendPropertyChanging()
				Me._numClient = Value
				Me.SendPropertyChanged("numClient")
			End If
		End Set
	End Property

	''' <summary>
	''' TinyInt maps to Byte, so priorite can only hold 0 to 255, or Nothing.
	''' </summary>
	<Column(storage:="_priorite", DbType:="TinyInt")> _
	Public Property priorite() As System.Nullable(Of Byte)
		Get
			Return Me._priorite
		End Get
		Set(ByVal Value As System.Nullable(Of Byte))
			If (Me._priorite.Equals(Value) = False) Then
				Me.SendPropertyChanging()
				Me._priorite = Value
				Me.SendPropertyChanged("priorite")
			End If
		End Set
	End Property

	<Column(storage:="_idZone", DbType:="Int")> _
	Public Property idZone() As System.Nullable(Of Integer)
		Get
			Return Me._idZone
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			If (Me._idZone.Equals(Value) = False) Then
				Me.SendPropertyChanging()
				Me._idZone = Value
				Me.SendPropertyChanged("idZone")
			End If
		End Set
	End Property
#End Region

#Region "01.Client.INotifyPropertyChanged"
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Only builds the event arguments when at least one handler is attached. It is Overridable so
	''' that a derived class can add behavior around the notification.
	''' </summary>
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (PropertyChangedEvent Is Nothing) = False Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
#End Region

#Region "01.Client.INotifyPropertyChanging"
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

	''' <summary>
	''' Raised before the field is overwritten, which lets a change tracker capture the original
	''' values first.
	''' </summary>
	Protected Overridable Sub SendPropertyChanging()
		If (PropertyChangingEvent Is Nothing) = False Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
#End Region
End Class
#End Region


#Region "TRANSPORT"

''' <summary>
''' A named tariff for one carrier. The zones, bornes and prix columns are stored as plain strings,
''' and nothing in this class parses them.
''' </summary>
<Table(Name:="dbo.TransportTarifs")> _
Public Class TransportTarif
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

	''' <summary>
	''' Shared across all TransportTarif instances, with an empty property name, just like the
	''' Client one.
	''' </summary>
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

#Region "TransportTarif.Membres"
	Private _id As Integer
	Private _nom As String
	Private _idTransporteur As Integer
	Private _zones As String
	Private _bornes As String
	Private _prix As String
	''' <summary>
	''' Created in the constructor, so it is never Nothing. Reading its Entity is what yields the
	''' associated Transporteur.
	''' </summary>
	Private _Transporteur As System.Data.Linq.EntityRef(Of Transporteur)

#End Region

	Public Sub New()
		Me._Transporteur = New System.Data.Linq.EntityRef(Of Transporteur)()
	End Sub

#Region "TransportTarif.Propriétés"
	''' <summary>
	''' An IDENTITY column marked IsDbGenerated with AutoSync.OnInsert. The database assigns the
	''' value, and it is copied back into _id after an insert; until then it holds the Integer
	''' default of 0.
	''' </summary>
	<Column(Storage:="_id", IsPrimaryKey:=True, DbType:="Int NOT NULL IDENTITY", IsDbGenerated:=True, AutoSync:=AutoSync.OnInsert)> _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set(ByVal value As Integer)
			If ((Me._id = value) = False) Then
				Me.SendPropertyChanging()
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
		Set(ByVal value As String)
			If (String.Equals(Me._nom, value) = False) Then
				Me.SendPropertyChanging()
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property

	<Column(Storage:="_idTransporteur", DbType:="Int NOT NULL")> _
	Public Property idTransporteur() As Integer
		Get
			Return Me._idTransporteur
		End Get
		Set(ByVal value As Integer)
			If ((Me._idTransporteur = value) = False) Then
				' Once the Transporteur reference has been loaded or assigned, changing only the
				' raw key would let the two disagree, so the setter throws instead. To change the
				' carrier in that case, assign the Transporteur property.
				If Me._Transporteur.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
				End If
				Me.SendPropertyChanging()
				Me._idTransporteur = value
				Me.SendPropertyChanged("idTransporteur")
			End If
		End Set
	End Property

	<Column(Storage:="_zones", DbType:="VarChar(MAX) NOT NULL", CanBeNull:=False)> _
	Public Property zones() As String
		Get
			Return Me._zones
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._zones, value) = False) Then
				Me.SendPropertyChanging()
				Me._zones = value
				Me.SendPropertyChanged("zones")
			End If
		End Set
	End Property

	<Column(Storage:="_bornes", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
	Public Property bornes() As String
		Get
			Return Me._bornes
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._bornes, value) = False) Then
				Me.SendPropertyChanging()
				Me._bornes = value
				Me.SendPropertyChanged("bornes")
			End If
		End Set
	End Property

	<Column(Storage:="_prix", DbType:="VarChar(MAX) NOT NULL", CanBeNull:=False)> _
	Public Property prix() As String
		Get
			Return Me._prix
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._prix, value) = False) Then
				Me.SendPropertyChanging()
				Me._prix = value
				Me.SendPropertyChanged("prix")
			End If
		End Set
	End Property

	''' <summary>
	''' The association links ThisKey idTransporteur to the carrier's id. IsForeignKey marks this
	''' side as the one that holds the key.
	''' </summary>
	<Association(Name:="Transporteur_TransportTarif", Storage:="_Transporteur", ThisKey:="idTransporteur", OtherKey:="id", IsForeignKey:=True)> _
	Public Property Transporteur() As Transporteur
		Get
			Return Me._Transporteur.Entity
		End Get
		Set(ByVal value As Transporteur)
			Dim previousValue As Transporteur = Me._Transporteur.Entity
			' Proceeds when the new carrier differs from the current one. It also proceeds when
			' the reference was never loaded or assigned, even if both are Nothing, so the first
			' assignment always marks the reference as assigned.
			If ((Object.Equals(previousValue, value) = False) OrElse (Me._Transporteur.HasLoadedOrAssignedValue = False)) Then
				Me.SendPropertyChanging()
				If (previousValue IsNot Nothing) Then
					' The reference is cleared before calling Remove. Any re-entry into this
					' setter during the removal then finds no previous carrier and does not remove
					' again.
					Me._Transporteur.Entity = Nothing
					previousValue.TransportTarifs.Remove(Me)
				End If
				Me._Transporteur.Entity = value
				If (value IsNot Nothing) Then
					value.TransportTarifs.Add(Me)
					' Copying the carrier's id keeps idTransporteur matching the referenced
					' entity. For example, assigning a carrier whose id is 7 sets the key to 7
					' without going through the guarded idTransporteur setter.
					Me._idTransporteur = value.id
				Else
					' Assigning Nothing to an Integer stores 0, so detaching the carrier leaves
					' idTransporteur at 0.
					Me._idTransporteur = Nothing
				End If
				Me.SendPropertyChanged("Transporteur")
			End If
		End Set
	End Property
#End Region

#Region "TransportTarif.INotifyPropertyChanged"
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Same pattern as in Client: the arguments are only allocated when a handler is attached, and
	''' they carry the specific property name.
	''' </summary>
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (PropertyChangedEvent Is Nothing) = False Then
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End If
	End Sub
#End Region

#Region "TransportTarif.INotifyPropertyChanging"
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

	''' <summary>
	''' Fired with the shared empty-name arguments before any field of this tariff, including the
	''' association, is overwritten.
	''' </summary>
	Protected Overridable Sub SendPropertyChanging()
		If (PropertyChangingEvent Is Nothing) = False Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
#End Region

End Class
#End Region
