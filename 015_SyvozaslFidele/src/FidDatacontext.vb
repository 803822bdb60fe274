' LINQ to SQL entity classes that map the dbo.Vendeur, dbo.SMSModele and dbo.SMSBatch tables and
' report every change through INotifyPropertyChanging and INotifyPropertyChanged. Each setter
' compares the old and new value, raises PropertyChanging before writing the field and
' PropertyChanged after, so a change-tracking DataContext can snapshot the row before it is
' altered. SMSModele and SMSBatch form a one-to-many pair: the modele's EntitySet of batches calls
' attach/detach callbacks that set each batch's SMSModele reference, and that setter in turn keeps
' the opposite collection and the idModele key in step. SMSBatch likewise owns a set of
' SMSBatchFidel rows whose callbacks set their SMSBatch reference.
Imports Syvoza.slConnect
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
''' <summary>
''' Vendeur has no associations, so its properties are plain column mappings with no cross-object
''' bookkeeping.
''' </summary>
<Table(Name:="dbo.Vendeur")>
Public Class Vendeur
Implements System.ComponentModel.INotifyPropertyChanging, INotifyPropertyChanged

	 Public Event PropertyChanging As PropertyChangingEventHandler  Implements INotifyPropertyChanging.PropertyChanging
     Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' One shared instance serves every PropertyChanging raise for this class, so no arguments
    ''' object is allocated per change; it carries no property name.
    ''' </summary>
    Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer
	
	Private _nom As String
	
	Private _prenom As String
	
	Private _adresse As String
	
	Private _adresse2 As String
	
	Private _cp As String
	
	Private _ville As String
	
	Private _tel1 As String
	
	Private _tel2 As String
	
	Private _actif As Boolean
	
	Private _idMag As Integer
	
	Private _password As String

    Private _salaireJ As System.Nullable(Of Decimal)

    ''' <summary>
    ''' Nothing to initialise: Vendeur holds no EntitySet or EntityRef that would need callbacks.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Decimal(19,2) keeps two digits after the point; the field is nullable because the column
    ''' allows NULL.
    ''' </summary>
    <Column(Storage:="_salaireJ", DbType:="Decimal(19,2)")>
    Public Property salaireJ() As System.Nullable(Of Decimal)
        Get
            Return Me._salaireJ
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            ' Nullable.Equals treats Nothing and Nothing as equal, so assigning Nothing twice
            ' raises nothing, while Nothing versus 12.50 counts as a change.
            If (Me._salaireJ.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._salaireJ = value
                Me.SendPropertyChanged("salaireJ")
            End If
        End Set
    End Property

    <Column(Storage:="_password", DbType:="VarChar(50)")>
	Public Property password() As String
		Get
			Return Me._password
		End Get
		Set(ByVal value As String)
			' The shared String.Equals accepts Nothing on either side without throwing and
			' compares ordinally, so changing only the case ("abc" to "ABC") still fires both
			' events.
			If (String.Equals(Me._password, value) = false) Then
				Me.SendPropertyChanging()
				Me._password = value
				Me.SendPropertyChanged("password")
			End If
		End Set
	End Property
	
	''' <summary>
	''' idMag is a plain integer column here; no association object is mapped for it, so nothing
	''' checks that the value exists elsewhere.
	''' </summary>
	<Column(Storage:="_idMag", DbType:="Int NOT NULL")>
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set(ByVal value As Integer)
			If ((Me._idMag = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property
	
	<Column(Storage:="_actif", DbType:="Bit NOT NULL")>
	Public Property actif() As Boolean
		Get
			Return Me._actif
		End Get
		Set(ByVal value As Boolean)
			If ((Me._actif = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._actif = value
				Me.SendPropertyChanged("actif")
			End If
		End Set
	End Property
	
	<Column(Storage:="_tel2", DbType:="VarChar(20)")>
	Public Property tel2() As String
		Get
			Return Me._tel2
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._tel2, value) = false) Then
				Me.SendPropertyChanging()
				Me._tel2 = value
				Me.SendPropertyChanged("tel2")
			End If
		End Set
	End Property
	
	<Column(Storage:="_tel1", DbType:="VarChar(20)")>
	Public Property tel1() As String
		Get
			Return Me._tel1
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._tel1, value) = false) Then
				Me.SendPropertyChanging()
				Me._tel1 = value
				Me.SendPropertyChanged("tel1")
			End If
		End Set
	End Property
	
	<Column(Storage:="_ville", DbType:="VarChar(20)")>
	Public Property ville() As String
		Get
			Return Me._ville
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._ville, value) = false) Then
				Me.SendPropertyChanging()
				Me._ville = value
				Me.SendPropertyChanged("ville")
			End If
		End Set
	End Property
	
	<Column(Storage:="_cp", DbType:="VarChar(10)")>
	Public Property cp() As String
		Get
			Return Me._cp
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._cp, value) = false) Then
				Me.SendPropertyChanging()
				Me._cp = value
				Me.SendPropertyChanged("cp")
			End If
		End Set
	End Property
	
	<Column(Storage:="_adresse2", DbType:="VarChar(50)")>
	Public Property adresse2() As String
		Get
			Return Me._adresse2
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._adresse2, value) = false) Then
				Me.SendPropertyChanging()
				Me._adresse2 = value
				Me.SendPropertyChanged("adresse2")
			End If
		End Set
	End Property
	
	<Column(Storage:="_adresse", DbType:="VarChar(50)")>
	Public Property adresse() As String
		Get
			Return Me._adresse
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._adresse, value) = false) Then
				Me.SendPropertyChanging()
				Me._adresse = value
				Me.SendPropertyChanged("adresse")
			End If
		End Set
	End Property
	
	<Column(Storage:="_prenom", DbType:="VarChar(20)")>
	Public Property prenom() As String
		Get
			Return Me._prenom
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._prenom, value) = false) Then
				Me.SendPropertyChanging()
				Me._prenom = value
				Me.SendPropertyChanged("prenom")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The column is NOT NULL and CanBeNull is false, so nom must be given a value before a new
	''' Vendeur is submitted.
	''' </summary>
	<Column(Storage:="_nom", DbType:="VarChar(20) NOT NULL", CanBeNull:=false)>
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._nom, value) = false) Then
				Me.SendPropertyChanging()
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The database generates this identity; AutoSync.OnInsert reads the new value back into _id
	''' after the insert, so new rows leave id at 0 rather than setting it.
	''' </summary>
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set(ByVal value As Integer)
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	
	
	
	''' <summary>
	''' PropertyChangingEvent is the delegate VB generates behind the event; checking it skips the
	''' raise when no one listens.
	''' </summary>
	Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	''' <summary>
	''' Unlike the changing case, a new arguments object is built per call because it must carry the
	''' property name.
	''' </summary>
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	
End Class

''' <summary>
''' Parent side of the SMSModele_SMSBatch association; batches point back to it through idModele.
''' </summary>
<Table(Name:="dbo.SMSModele")>
Public Class SMSModele
Implements System.ComponentModel.INotifyPropertyChanging, INotifyPropertyChanged
			Sub New()
		' Passing the attach and detach callbacks means every Add or Remove on this set also
		' rewrites the batch's SMSModele reference, keeping both sides consistent.
		Me._SMSBatch = New EntitySet(Of SMSBatch)(AddressOf Me.attach_SMSBatch, AddressOf Me.detach_SMSBatch)
		
	End Sub			
	
	 Public Event PropertyChanging As PropertyChangingEventHandler  Implements INotifyPropertyChanging.PropertyChanging
     Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer
	
	Private _nom As String
	
	Private _contenu As String
	
	Private _inactif As Boolean
	
	Private _SMSBatch As EntitySet(Of SMSBatch)
	
	
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set(ByVal value As Integer)
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._nom, value) = false) Then
				Me.SendPropertyChanging()
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property
	
	<Column(Storage:="_contenu", DbType:="NVarChar(MAX) NOT NULL", CanBeNull:=false)>
	Public Property contenu() As String
		Get
			Return Me._contenu
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._contenu, value) = false) Then
				Me.SendPropertyChanging()
				Me._contenu = value
				Me.SendPropertyChanged("contenu")
			End If
		End Set
	End Property
	
	<Column(Storage:="_inactif", DbType:="Bit NOT NULL")>
	Public Property inactif() As Boolean
		Get
			Return Me._inactif
		End Get
		Set(ByVal value As Boolean)
			If ((Me._inactif = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._inactif = value
				Me.SendPropertyChanged("inactif")
			End If
		End Set
	End Property
	
	''' <summary>
	''' One-to-many: this row's id is matched against idModele on each SMSBatch.
	''' </summary>
	<Association(Name:="SMSModele_SMSBatch", Storage:="_SMSBatch", ThisKey:="id", OtherKey:="idModele")>
	Public Property SMSBatch() As EntitySet(Of SMSBatch)
		Get
			Return Me._SMSBatch
		End Get
		Set(ByVal value As EntitySet(Of SMSBatch))
			' Assign replaces the contents of the existing set rather than swapping the instance,
			' so the callbacks wired in the constructor stay in force for the new items.
			Me._SMSBatch.Assign(value)
		End Set
	End Property
	
	
	Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	''' <summary>
	''' Raises PropertyChanging on the modele first so the tracker records it, then sets the batch's
	''' reference; the batch setter copies this modele's id into its idModele.
	''' </summary>
	Private Sub attach_SMSBatch(ByVal entity As SMSBatch)
		Me.SendPropertyChanging
		entity.SMSModele = Me
	End Sub
	
	''' <summary>
	''' Clearing the reference makes the batch setter reset idModele to 0.
	''' </summary>
	Private Sub detach_SMSBatch(ByVal entity As SMSBatch)
		Me.SendPropertyChanging
		entity.SMSModele = Nothing
	End Sub
	
End Class

''' <summary>
''' Child side of SMSModele_SMSBatch and parent side of SMSBatch_SMSBatchFidel.
''' </summary>
<Table(Name:="dbo.SMSBatch")>
Public Class SMSBatch
Implements System.ComponentModel.INotifyPropertyChanging, INotifyPropertyChanged
			Sub New()
		Me._SMSBatchFidel = New EntitySet(Of SMSBatchFidel)(AddressOf Me.attach_SMSBatchFidel, AddressOf Me.detach_SMSBatchFidel)
		' A fresh EntityRef reports HasLoadedOrAssignedValue as False until a modele is loaded or
		' assigned, which the idModele setter relies on.
		Me._SMSModele = New EntityRef(Of SMSModele)
	End Sub			
	
	 Public Event PropertyChanging As PropertyChangingEventHandler  Implements INotifyPropertyChanging.PropertyChanging
     Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

	Private _id As Integer
	
	Private _idModele As Integer

	Private _nom As String
	
	Private _dateCreation As Date
	
	Private _dateEnvoi As Date
	
	Private _nombreSMS As Integer
	
	Private _idBatch As String
	
	Private _nombreClients As Integer
	
	Private _SMSBatchFidel As EntitySet(Of SMSBatchFidel)
	
	Private _SMSModele As EntityRef(Of SMSModele)
	
	
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set(ByVal value As Integer)
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	<Column(Storage:="_idModele", DbType:="Int NOT NULL")>
	Public Property idModele() As Integer
		Get
			Return Me._idModele
		End Get
		Set(ByVal value As Integer)
			' Only a real change is checked, so re-assigning the same key never throws.
			If ((Me._idModele = value) = false) Then
				' Once a modele object is loaded or assigned, changing the raw key would leave key
				' and reference disagreeing, so the key must be changed through SMSModele instead;
				' for example, setting idModele to 5 after reading SMSModele throws.
				If Me._SMSModele.HasLoadedOrAssignedValue Then
					Throw New  ForeignKeyReferenceAlreadyHasValueException()
				End If
				Me.SendPropertyChanging()
				Me._idModele = value
				Me.SendPropertyChanged("idModele")
			End If
		End Set
	End Property
	
	<Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._nom, value) = false) Then
				Me.SendPropertyChanging()
				Me._nom = value
				Me.SendPropertyChanged("nom")
			End If
		End Set
	End Property
	
	''' <summary>
	''' SmallDateTime rounds to the minute and only covers 1900 to 2079, so the Date default of year
	''' 1 cannot be stored; set both dates before inserting.
	''' </summary>
	<Column(Storage:="_dateCreation", DbType:="SmallDateTime NOT NULL")>
	Public Property dateCreation() As Date
		Get
			Return Me._dateCreation
		End Get
		Set(ByVal value As Date)
			If ((Me._dateCreation = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._dateCreation = value
				Me.SendPropertyChanged("dateCreation")
			End If
		End Set
	End Property
	
	<Column(Storage:="_dateEnvoi", DbType:="SmallDateTime NOT NULL")>
	Public Property dateEnvoi() As Date
		Get
			Return Me._dateEnvoi
		End Get
		Set(ByVal value As Date)
			If ((Me._dateEnvoi = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._dateEnvoi = value
				Me.SendPropertyChanged("dateEnvoi")
			End If
		End Set
	End Property
	
	<Column(Storage:="_nombreSMS", DbType:="Int NOT NULL")>
	Public Property nombreSMS() As Integer
		Get
			Return Me._nombreSMS
		End Get
		Set(ByVal value As Integer)
			If ((Me._nombreSMS = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._nombreSMS = value
				Me.SendPropertyChanged("nombreSMS")
			End If
		End Set
	End Property
	
	<Column(Storage:="_idBatch", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>
	Public Property idBatch() As String
		Get
			Return Me._idBatch
		End Get
		Set(ByVal value As String)
			If (String.Equals(Me._idBatch, value) = false) Then
				Me.SendPropertyChanging()
				Me._idBatch = value
				Me.SendPropertyChanged("idBatch")
			End If
		End Set
	End Property
	
	<Column(Storage:="_nombreClients", DbType:="Int NOT NULL")>
	Public Property nombreClients() As Integer
		Get
			Return Me._nombreClients
		End Get
		Set(ByVal value As Integer)
			If ((Me._nombreClients = value)  _
						= false) Then
				Me.SendPropertyChanging()
				Me._nombreClients = value
				Me.SendPropertyChanged("nombreClients")
			End If
		End Set
	End Property
	
	''' <summary>
	''' OtherKey names the child's IdBatch, matched against this row's integer id, not against the
	''' idBatch string column of this class.
	''' </summary>
	<Association(Name:="SMSBatch_SMSBatchFidel", Storage:="_SMSBatchFidel", ThisKey:="id", OtherKey:="IdBatch")>
	Public Property SMSBatchFidel() As EntitySet(Of SMSBatchFidel)
		Get
			Return Me._SMSBatchFidel
		End Get
		Set(ByVal value As EntitySet(Of SMSBatchFidel))
			Me._SMSBatchFidel.Assign(value)
		End Set
	End Property
	
	<Association(Name:="SMSModele_SMSBatch", Storage:="_SMSModele", ThisKey:="idModele", OtherKey:="id", IsForeignKey:=true)>
	Public Property SMSModele() As SMSModele
		Get
			Return Me._SMSModele.Entity
		End Get
		Set(ByVal value As SMSModele)
			Dim previousValue As SMSModele = Me._SMSModele.Entity
			' The second condition lets the first assignment run even when the value equals the
			' current empty reference, so assigning Nothing still marks the reference as assigned.
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._SMSModele.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				' Entity is cleared before Remove because Remove calls detach_SMSBatch, which sets
				' this property to Nothing again; with Entity already Nothing and the reference
				' assigned, that nested call finds no change and returns at once.
				If (Not (previousValue) Is Nothing) Then
					Me._SMSModele.Entity = Nothing
					previousValue.SMSBatch.Remove(Me)
				End If
				' The new reference is stored before Add so that attach_SMSBatch, setting
				' SMSModele back to the same value, sees no change and does not recurse.
				Me._SMSModele.Entity = value
				If (Not (value) Is Nothing) Then
					value.SMSBatch.Add(Me)
					' The key is copied at assignment time; a modele not yet inserted still has id
					' 0 at this point.
					Me._idModele = value.id
				Else
					' New Integer is 0, the key value used when the batch has no modele.
					Me._idModele = New Integer
				End If
				Me.SendPropertyChanged("SMSModele")
			End If
		End Set
	End Property
	
	
	Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	''' <summary>
	''' Same pattern as the modele side: PropertyChanging on this batch first, then the child's
	''' back-reference is set.
	''' </summary>
	Private Sub attach_SMSBatchFidel(ByVal entity As SMSBatchFidel)
		Me.SendPropertyChanging
		entity.SMSBatch = Me
	End Sub
	
	''' <summary>
	''' Called when a row leaves the set; it clears that row's SMSBatch reference.
	''' </summary>
	Private Sub detach_SMSBatchFidel(ByVal entity As SMSBatchFidel)
		Me.SendPropertyChanging
		entity.SMSBatch = Nothing
	End Sub
	
End Class
