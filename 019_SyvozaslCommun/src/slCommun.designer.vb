Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Table(Name:="dbo.Poste")>  _
Partial Public Class Poste
	Implements INotifyPropertyChanging, INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _description As String
	
	Private _assigned As Boolean
	
	Private _distant As Boolean
	
	Private _options As Integer
	
	Private _idMag As System.Nullable(Of Integer)
	
	Private _version As String
	
	Private _reqVersion As String
	
	Private _modeMAJ As System.Nullable(Of Integer)
	
	Private _lastExecution As System.Nullable(Of Date)
	
	Private _isClosed As Boolean
	
	Private _Messages As EntitySet(Of Message)
	
	Private _FournMag As EntityRef(Of FournMag)
	
#Region "Extensibility Method Definitions"
	Partial Private Sub OnLoaded()
	End Sub
	Partial Private Sub OnValidate(action As System.Data.Linq.ChangeAction)
	End Sub
	Partial Private Sub OnCreated()
	End Sub
	Partial Private Sub OnidChanging(value As Integer)
	End Sub
	Partial Private Sub OnidChanged()
	End Sub
	Partial Private Sub OndescriptionChanging(value As String)
	End Sub
	Partial Private Sub OndescriptionChanged()
	End Sub
	Partial Private Sub OnassignedChanging(value As Boolean)
	End Sub
	Partial Private Sub OnassignedChanged()
	End Sub
	Partial Private Sub OndistantChanging(value As Boolean)
	End Sub
	Partial Private Sub OndistantChanged()
	End Sub
	Partial Private Sub OnoptionsChanging(value As Integer)
	End Sub
	Partial Private Sub OnoptionsChanged()
	End Sub
	Partial Private Sub OnidMagChanging(value As System.Nullable(Of Integer))
	End Sub
	Partial Private Sub OnidMagChanged()
	End Sub
	Partial Private Sub OnversionChanging(value As String)
	End Sub
	Partial Private Sub OnversionChanged()
	End Sub
	Partial Private Sub OnreqVersionChanging(value As String)
	End Sub
	Partial Private Sub OnreqVersionChanged()
	End Sub
	Partial Private Sub OnmodeMAJChanging(value As System.Nullable(Of Integer))
	End Sub
	Partial Private Sub OnmodeMAJChanged()
	End Sub
	Partial Private Sub OnlastExecutionChanging(value As System.Nullable(Of Date))
	End Sub
	Partial Private Sub OnlastExecutionChanged()
	End Sub
	Partial Private Sub OnisClosedChanging(value As Boolean)
	End Sub
	Partial Private Sub OnisClosedChanged()
	End Sub
#End Region
	
	Public Sub New()
		MyBase.New
		Me._Messages = New EntitySet(Of Message)(AddressOf Me.attach_Messages, AddressOf Me.detach_Messages)
		Me._FournMag = New EntityRef(Of FournMag)()
		OnCreated
	End Sub
	
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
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
	
	<Column(Storage:="_description", DbType:="VarChar(36) NOT NULL", CanBeNull:=false)>  _
	Public Property description() As String
		Get
			Return Me._description
		End Get
		Set
			If (String.Equals(Me._description, value) = false) Then
				Me.OndescriptionChanging(value)
				Me.SendPropertyChanging
				Me._description = value
				Me.SendPropertyChanged("description")
				Me.OndescriptionChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_assigned", DbType:="Bit NOT NULL")>  _
	Public Property assigned() As Boolean
		Get
			Return Me._assigned
		End Get
		Set
			If ((Me._assigned = value)  _
						= false) Then
				Me.OnassignedChanging(value)
				Me.SendPropertyChanging
				Me._assigned = value
				Me.SendPropertyChanged("assigned")
				Me.OnassignedChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_distant", DbType:="Bit NOT NULL")>  _
	Public Property distant() As Boolean
		Get
			Return Me._distant
		End Get
		Set
			If ((Me._distant = value)  _
						= false) Then
				Me.OndistantChanging(value)
				Me.SendPropertyChanging
				Me._distant = value
				Me.SendPropertyChanged("distant")
				Me.OndistantChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_options", DbType:="Int NOT NULL")>  _
	Public Property options() As Integer
		Get
			Return Me._options
		End Get
		Set
			If ((Me._options = value)  _
						= false) Then
				Me.OnoptionsChanging(value)
				Me.SendPropertyChanging
				Me._options = value
				Me.SendPropertyChanged("options")
				Me.OnoptionsChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_idMag", DbType:="Int")>  _
	Public Property idMag() As System.Nullable(Of Integer)
		Get
			Return Me._idMag
		End Get
		Set
			If (Me._idMag.Equals(value) = false) Then
				If Me._FournMag.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
				End If
				Me.OnidMagChanging(value)
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
				Me.OnidMagChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_version", DbType:="VarChar(10)")>  _
	Public Property version() As String
		Get
			Return Me._version
		End Get
		Set
			If (String.Equals(Me._version, value) = false) Then
				Me.OnversionChanging(value)
				Me.SendPropertyChanging
				Me._version = value
				Me.SendPropertyChanged("version")
				Me.OnversionChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_reqVersion", DbType:="VarChar(10)")>  _
	Public Property reqVersion() As String
		Get
			Return Me._reqVersion
		End Get
		Set
			If (String.Equals(Me._reqVersion, value) = false) Then
				Me.OnreqVersionChanging(value)
				Me.SendPropertyChanging
				Me._reqVersion = value
				Me.SendPropertyChanged("reqVersion")
				Me.OnreqVersionChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_modeMAJ", DbType:="Int")>  _
	Public Property modeMAJ() As System.Nullable(Of Integer)
		Get
			Return Me._modeMAJ
		End Get
		Set
			If (Me._modeMAJ.Equals(value) = false) Then
				Me.OnmodeMAJChanging(value)
				Me.SendPropertyChanging
				Me._modeMAJ = value
				Me.SendPropertyChanged("modeMAJ")
				Me.OnmodeMAJChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_lastExecution", DbType:="SmallDateTime")>  _
	Public Property lastExecution() As System.Nullable(Of Date)
		Get
			Return Me._lastExecution
		End Get
		Set
			If (Me._lastExecution.Equals(value) = false) Then
				Me.OnlastExecutionChanging(value)
				Me.SendPropertyChanging
				Me._lastExecution = value
				Me.SendPropertyChanged("lastExecution")
				Me.OnlastExecutionChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_isClosed", DbType:="Bit NOT NULL")>  _
	Public Property isClosed() As Boolean
		Get
			Return Me._isClosed
		End Get
		Set
			If ((Me._isClosed = value)  _
						= false) Then
				Me.OnisClosedChanging(value)
				Me.SendPropertyChanging
				Me._isClosed = value
				Me.SendPropertyChanged("isClosed")
				Me.OnisClosedChanged
			End If
		End Set
	End Property
	
	<Association(Name:="Poste_Message", Storage:="_Messages", ThisKey:="id", OtherKey:="idPosteDest")>  _
	Public Property Messages() As EntitySet(Of Message)
		Get
			Return Me._Messages
		End Get
		Set
			Me._Messages.Assign(value)
		End Set
	End Property
	
	<Association(Name:="FournMag_Poste", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property FournMag() As FournMag
		Get
			Return Me._FournMag.Entity
		End Get
		Set
			Dim previousValue As FournMag = Me._FournMag.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If ((previousValue Is Nothing)  _
							= false) Then
					Me._FournMag.Entity = Nothing
					previousValue.Poste.Remove(Me)
				End If
				Me._FournMag.Entity = value
				If ((value Is Nothing)  _
							= false) Then
					value.Poste.Add(Me)
					Me._idMag = value.id
				Else
					Me._idMag = CType(Nothing,Integer?)
				End If
				Me.SendPropertyChanged("FournMag")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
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
	
	Private Sub attach_Messages(ByVal entity As Message)
		Me.SendPropertyChanging
		entity.Poste = Me
	End Sub
	
	Private Sub detach_Messages(ByVal entity As Message)
		Me.SendPropertyChanging
		entity.Poste = Nothing
	End Sub
End Class

<Table(Name:="dbo.CategMonoArt")>  _
Partial Public Class CategMonoArt
	
	Private _id As Integer
	
	Private _nom As String
	
#Region "Extensibility Method Definitions"
	Partial Private Sub OnLoaded()
	End Sub
	Partial Private Sub OnValidate(action As System.Data.Linq.ChangeAction)
	End Sub
	Partial Private Sub OnCreated()
	End Sub
	Partial Private Sub OnidChanging(value As Integer)
	End Sub
	Partial Private Sub OnidChanged()
	End Sub
	Partial Private Sub OnnomChanging(value As String)
	End Sub
	Partial Private Sub OnnomChanged()
	End Sub
#End Region
	
	Public Sub New()
		MyBase.New
		OnCreated
	End Sub
	
	<Column(Storage:="_id", DbType:="Int NOT NULL")>  _
	Public Property id() As Integer
		Get
			Return Me._id
		End Get
		Set
			If ((Me._id = value)  _
						= false) Then
				Me.OnidChanging(value)
				Me._id = value
				Me.OnidChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>  _
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set
			If (String.Equals(Me._nom, value) = false) Then
				Me.OnnomChanging(value)
				Me._nom = value
				Me.OnnomChanged
			End If
		End Set
	End Property
End Class

<Table(Name:="dbo.Colis")>  _
Partial Public Class Coli
	Implements INotifyPropertyChanging, INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _id As Long
	
	Private _codeB_EAN As String
	
	Private _nom As String
	
	Private _pv As Decimal
	
	Private _qtt As Integer
	
	Private _grille As String
	
	Private _colisage As String
	
#Region "Extensibility Method Definitions"
	Partial Private Sub OnLoaded()
	End Sub
	Partial Private Sub OnValidate(action As System.Data.Linq.ChangeAction)
	End Sub
	Partial Private Sub OnCreated()
	End Sub
	Partial Private Sub OnidChanging(value As Long)
	End Sub
	Partial Private Sub OnidChanged()
	End Sub
	Partial Private Sub OncodeB_EANChanging(value As String)
	End Sub
	Partial Private Sub OncodeB_EANChanged()
	End Sub
	Partial Private Sub OnnomChanging(value As String)
	End Sub
	Partial Private Sub OnnomChanged()
	End Sub
	Partial Private Sub OnpvChanging(value As Decimal)
	End Sub
	Partial Private Sub OnpvChanged()
	End Sub
	Partial Private Sub OnqttChanging(value As Integer)
	End Sub
	Partial Private Sub OnqttChanged()
	End Sub
	Partial Private Sub OngrilleChanging(value As String)
	End Sub
	Partial Private Sub OngrilleChanged()
	End Sub
	Partial Private Sub OncolisageChanging(value As String)
	End Sub
	Partial Private Sub OncolisageChanged()
	End Sub
#End Region
	
	Public Sub New()
		MyBase.New
		OnCreated
	End Sub
	
	<Column(Storage:="_id", DbType:="BigInt NOT NULL", IsPrimaryKey:=true)>  _
	Public Property id() As Long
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
	
	<Column(Storage:="_codeB_EAN", DbType:="VarChar(15)")>  _
	Public Property codeB_EAN() As String
		Get
			Return Me._codeB_EAN
		End Get
		Set
			If (String.Equals(Me._codeB_EAN, value) = false) Then
				Me.OncodeB_EANChanging(value)
				Me.SendPropertyChanging
				Me._codeB_EAN = value
				Me.SendPropertyChanged("codeB_EAN")
				Me.OncodeB_EANChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_nom", DbType:="VarChar(30)")>  _
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set
			If (String.Equals(Me._nom, value) = false) Then
				Me.OnnomChanging(value)
				Me.SendPropertyChanging
				Me._nom = value
				Me.SendPropertyChanged("nom")
				Me.OnnomChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_pv", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property pv() As Decimal
		Get
			Return Me._pv
		End Get
		Set
			If ((Me._pv = value)  _
						= false) Then
				Me.OnpvChanging(value)
				Me.SendPropertyChanging
				Me._pv = value
				Me.SendPropertyChanged("pv")
				Me.OnpvChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_qtt", DbType:="Int NOT NULL")>  _
	Public Property qtt() As Integer
		Get
			Return Me._qtt
		End Get
		Set
			If ((Me._qtt = value)  _
						= false) Then
				Me.OnqttChanging(value)
				Me.SendPropertyChanging
				Me._qtt = value
				Me.SendPropertyChanged("qtt")
				Me.OnqttChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_grille", DbType:="VarChar(500)")>  _
	Public Property grille() As String
		Get
			Return Me._grille
		End Get
		Set
			If (String.Equals(Me._grille, value) = false) Then
				Me.OngrilleChanging(value)
				Me.SendPropertyChanging
				Me._grille = value
				Me.SendPropertyChanged("grille")
				Me.OngrilleChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_colisage", DbType:="VarChar(500)")>  _
	Public Property colisage() As String
		Get
			Return Me._colisage
		End Get
		Set
			If (String.Equals(Me._colisage, value) = false) Then
				Me.OncolisageChanging(value)
				Me.SendPropertyChanging
				Me._colisage = value
				Me.SendPropertyChanged("colisage")
				Me.OncolisageChanged
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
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

<Table(Name:="dbo.Version")>  _
Partial Public Class Version
	Implements INotifyPropertyChanging, INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _nom As String
	
	Private _version As String
	
#Region "Extensibility Method Definitions"
	Partial Private Sub OnLoaded()
	End Sub
	Partial Private Sub OnValidate(action As System.Data.Linq.ChangeAction)
	End Sub
	Partial Private Sub OnCreated()
	End Sub
	Partial Private Sub OnnomChanging(value As String)
	End Sub
	Partial Private Sub OnnomChanged()
	End Sub
	Partial Private Sub OnversionChanging(value As String)
	End Sub
	Partial Private Sub OnversionChanged()
	End Sub
#End Region
	
	Public Sub New()
		MyBase.New
		OnCreated
	End Sub
	
	<Column(Storage:="_nom", DbType:="VarChar(40) NOT NULL", CanBeNull:=false, IsPrimaryKey:=true)>  _
	Public Property nom() As String
		Get
			Return Me._nom
		End Get
		Set
			If (String.Equals(Me._nom, value) = false) Then
				Me.OnnomChanging(value)
				Me.SendPropertyChanging
				Me._nom = value
				Me.SendPropertyChanged("nom")
				Me.OnnomChanged
			End If
		End Set
	End Property
	
	<Column(Storage:="_version", DbType:="VarChar(MAX) NOT NULL", CanBeNull:=false)>  _
	Public Property version() As String
		Get
			Return Me._version
		End Get
		Set
			If (String.Equals(Me._version, value) = false) Then
				Me.OnversionChanging(value)
				Me.SendPropertyChanging
				Me._version = value
				Me.SendPropertyChanged("version")
				Me.OnversionChanged
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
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
