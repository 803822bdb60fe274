' Entity classes map three database tables for LINQ to SQL. SMSBatchFidel is a link row with a
' composite key made of the SMSBatch id and the CarteFidel id. CarteFidelDetail rows each belong
' to one CarteFidel, and Article stands alone. Every setter compares the new value with the stored
' field and does nothing when they are equal. Otherwise it raises PropertyChanging before the
' write and PropertyChanged with the property name after it, which is how a DataContext tracks
' changes. Association setters keep both sides and the foreign-key field in step, and key setters
' refuse changes once the related reference is loaded or assigned.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports Syvoza.slCommun
''' <summary>
''' Class mapping to table SMSBatchFidel
''' </summary>
<Table(Name:="dbo.SMSBatchFidel")> _
Public Class SMSBatchFidel
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	#Region "Variables"
	''' <summary>
	''' First half of the composite primary key. It must match the id of the referenced SMSBatch
	''' whenever that reference is set.
	''' </summary>
	Private _IdBatch As Integer
	''' <summary>
	''' Second half of the composite primary key. It must match the id of the referenced CarteFidel
	''' whenever that reference is set.
	''' </summary>
	Private _IdFidel As Integer
	''' <summary>
	''' Holds the related SMSBatch, loaded or assigned. Its HasLoadedOrAssignedValue flag decides
	''' whether IdBatch may still be changed directly.
	''' </summary>
	Private _SMSBatch As EntityRef(Of SMSBatch)
	''' <summary>
	''' Holds the related CarteFidel. Its HasLoadedOrAssignedValue flag decides whether IdFidel may
	''' still be changed directly.
	''' </summary>
	Private _CarteFidel As EntityRef(Of CarteFidel)
	#End Region
	
	#Region "Builder"
	''' <summary>
	''' Both EntityRefs are created here, so the setters can query them without null checks.
	''' </summary>
	Public Sub New()
		_SMSBatch = New EntityRef(Of SMSBatch)
		_CarteFidel = New EntityRef(Of CarteFidel)
	End Sub
	#End Region
	
	#Region "properties"
	'ID_BATCH INT  NOT NULL, --FK SMSBatch
	<Column(Storage:="_IdBatch", DbType:="Int NOT NULL", IsPrimaryKey:=true)> _
	Public Property IdBatch() As Integer
		Get
			Return Me._IdBatch
		End Get
		Set(ByVal value As Integer)
			' Assigning the value already held raises no events, so the entity is not marked as
			' changed.
			If ((Me._IdBatch = value)  _
						= false) Then
				' Once the SMSBatch reference is loaded or assigned, the key may only change
				' through the SMSBatch property. Changing it here would let the key and the
				' reference disagree, so an exception is thrown instead.
				If Me._SMSBatch.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				' The changing notification must come before the write, so listeners see the state
				' as it was before the change.
				Me.SendPropertyChanging
				Me._IdBatch = value
				Me.SendPropertyChanged("IdBatch")
			End If
		End Set
	End Property
	
	'ID_FIDEL INT  NOT NULL, --FK CarteFidel
	<Column(Storage:="_IdFidel", DbType:="Int NOT NULL", IsPrimaryKey:=true)> _
	Public Property IdFidel() As Integer
		Get
			Return Me._IdFidel
		End Get
		Set(ByVal value As Integer)
			If ((Me._IdFidel = value)  _
						= false) Then
				' Same guard as for IdBatch: once CarteFidel is loaded or assigned, the key can
				' only follow that reference.
				If Me._CarteFidel.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._IdFidel = value
				Me.SendPropertyChanged("IdFidel")
			End If
		End Set
	End Property
	
	#End Region
	#Region "Foreign keys"
	'Foreign keys
	<Association(Name:="SMSBatch_SMSBatchFidel", Storage:="_SMSBatch", ThisKey:="IdBatch", OtherKey:="id", IsForeignKey:=true)> _
	Public Property SMSBatch() As SMSBatch
		Get
			Return Me._SMSBatch.Entity
		End Get
		Set(ByVal value As SMSBatch)
			' The old parent is kept here because it must be detached from its collection below.
			Dim previousValue As SMSBatch = Me._SMSBatch.Entity
			' The body runs when the value differs, or when the reference has not yet been loaded
			' or assigned. The first assignment therefore always goes through, even if it passes
			' Nothing on a row whose reference is still unset.
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._SMSBatch.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					' The reference is cleared before this row is removed from the old parent's
					' SMSBatchFidel collection. That way the old parent no longer appears as this
					' row's parent while that collection changes.
					Me._SMSBatch.Entity = Nothing
					previousValue.SMSBatchFidel.Remove(Me)
				End If
				Me._SMSBatch.Entity = value
				If (Not (value) Is Nothing) Then
					' This row is added to the new parent's collection so navigation works from
					' both sides.
					value.SMSBatchFidel.Add(Me)
					' The key is copied from the parent, so a batch with id 7 sets _IdBatch to 7.
					' The field is written directly because the IdBatch setter would now throw,
					' since the reference is assigned.
					Me._IdBatch = value.id
				Else
					' Nothing assigned to an Integer gives 0, so clearing the reference leaves the
					' key at 0.
					Me._IdBatch = Nothing
				End If
				Me.SendPropertyChanged("SMSBatch")
			End If
		End Set
	End Property
	
	<Association(Name:="CarteFidel_SMSBatchFidel", Storage:="_CarteFidel", ThisKey:="IdFidel", OtherKey:="id", IsForeignKey:=true)> _
	Public Property CarteFidel() As CarteFidel
		Get
			Return Me._CarteFidel.Entity
		End Get
		Set(ByVal value As CarteFidel)
			Dim previousValue As CarteFidel = Me._CarteFidel.Entity
			' Same entry rule as for SMSBatch: the value differs, or the reference has not been
			' loaded or assigned yet.
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._CarteFidel.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					' The reference is cleared before this row leaves the old card's SMSBatchFidel
					' collection, for the same reason as in the SMSBatch setter.
					Me._CarteFidel.Entity = Nothing
					previousValue.SMSBatchFidel.Remove(Me)
				End If
				Me._CarteFidel.Entity = value
				If (Not (value) Is Nothing) Then
					value.SMSBatchFidel.Add(Me)
					' The key follows the new card's id and is written straight to the field,
					' bypassing the guarded IdFidel setter.
					Me._IdFidel = value.id
				Else
					' Clearing the card resets the key to 0, the Integer value of Nothing.
					Me._IdFidel = Nothing
				End If
				Me.SendPropertyChanged("CarteFidel")
			End If
		End Set
	End Property
	
	#End Region
	#Region "Change Management"
	'Variables
	Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	''' <summary>
	''' One shared argument object with an empty property name serves every changing notification,
	''' so no object is created per set, but listeners are not told which property is about to
	''' change.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	'events triggered
	Protected Overridable Sub SendPropertyChanging()
		' Nothing is raised when no handler is attached to PropertyChanging.
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, SMSBatchFidel.emptyChangingEventArgs)
		End If
	End Sub
	
	''' <summary>
	''' Unlike the changing event, this one reports the property name, so a new argument object is
	''' built for each call.
	''' </summary>
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	#End Region
End Class

''' <summary>
''' Class mapping to table CarteFidelDetail
''' </summary>
<Table(Name:="dbo.CarteFidelDetail")> _
Public Class CarteFidelDetail
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	#Region "Variables"
	''' <summary>
	''' Database identity key. AutoSync.OnInsert makes LINQ to SQL read it back after an insert, so
	''' a new row holds 0 until it is submitted.
	''' </summary>
	Private _id As Long
	''' <summary>
	''' Foreign key to CarteFidel.id. It is kept in step with _CarteFidel by the CarteFidel setter.
	''' </summary>
	Private _idCarteFidel As Integer
	Private _dateAchat As Date
	''' <summary>
	''' Nullable fields map columns that allow NULL; Nothing here is stored as NULL.
	''' </summary>
	Private _idArt As Nullable(Of Long)
	Private _description As String
	Private _quantite As Decimal
	Private _idMag As Nullable(Of Integer)
	Private _pVente As Nullable(Of Decimal)
	Private _pVendu As Nullable(Of Decimal)
	Private _utilise As Boolean
	Private _depasse As Boolean
	Private _idVendeur As Nullable(Of Integer)
	Private _isRemiseBon As Boolean
	Private _complement As String
	Private _skipCritere As Boolean
	''' <summary>
	''' Holds the owning CarteFidel. Once it is loaded or assigned, idCarteFidel can no longer be
	''' set directly.
	''' </summary>
	Private _CarteFidel As EntityRef(Of CarteFidel)
	#End Region
	
	#Region "Builder"
	''' <summary>
	''' The EntityRef is created at construction, so the association and key setters can query it at
	''' once.
	''' </summary>
	Public Sub New()
		'Foreign keys
		_CarteFidel = New EntityRef(Of CarteFidel)
	End Sub
	#End Region
	
	#Region "Properties"
	'ID BIGINT IDENTITY(1,1) NOT NULL,
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)> _
	Public Property id() As Long
		Get
			Return Me._id
		End Get
		Set(ByVal value As Long)
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	'ID_CARTEFIDEL INT NOT NULL,
	<Column(Storage:="_idCarteFidel", DbType:="Int NOT NULL")> _
	Public Property idCarteFidel() As Integer
		Get
			Return Me._idCarteFidel
		End Get
		Set(ByVal value As Integer)
			If ((Me._idCarteFidel = value)  _
						= false) Then
				' The key is locked once the CarteFidel reference exists, so the key can never
				' point to a different card than the reference.
				If Me._CarteFidel.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idCarteFidel = value
				Me.SendPropertyChanged("idCarteFidel")
			End If
		End Set
	End Property
	
	'DATEACHAT SMALLDATETIME NOT NULL,
	<Column(Storage:="_dateAchat", DbType:="SmallDateTime NOT NULL")> _
	Public Property dateAchat() As Date
		Get
			Return Me._dateAchat
		End Get
		Set(ByVal value As Date)
			If ((Me._dateAchat = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._dateAchat = value
				Me.SendPropertyChanged("dateAchat")
			End If
		End Set
	End Property
	
	'ID_ART BIGINT NULL,
	<Column(Storage:="_idArt", DbType:="BigInt")> _
	Public Property idArt() As Nullable(Of Long)
		Get
			Return Me._idArt
		End Get
		Set(ByVal value As Nullable(Of Long))
			' Nullable Equals treats two empty values as equal. Setting Nothing over Nothing
			' raises nothing, while setting 5 over Nothing raises both events.
			If ((Me._idArt.Equals(value) = false))  _
						Then
				Me.SendPropertyChanging
				Me._idArt = value
				Me.SendPropertyChanged("idArt")
			End If
		End Set
	End Property
	
	'DESCRIPTION VARCHAR(100) NULL,
	<Column(Storage:="_description", DbType:="VarChar(100)")> _
	Public Property description() As String
		Get
			Return Me._description
		End Get
		Set(ByVal value As String)
			' The shared String.Equals accepts Nothing on either side and compares
			' case-sensitively. Replacing "abc" with "ABC" counts as a change; replacing Nothing
			' with Nothing does not.
			If (String.Equals(Me._description, value) = false) Then
				Me.SendPropertyChanging
				Me._description = value
				Me.SendPropertyChanged("description")
			End If
		End Set
	End Property
	
	'QUANTITE DECIMAL(9,2) NOT NULL,
	<Column(Storage:="_quantite", DbType:="Decimal(9,2) NOT NULL")> _
	Public Property quantite() As Decimal
		Get
			Return Me._quantite
		End Get
		Set(ByVal value As Decimal)
			' Decimal equality compares values, so 2.0 and 2.00 are equal and raise no events.
			If ((Me._quantite = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._quantite = value
				Me.SendPropertyChanged("quantite")
			End If
		End Set
	End Property
	
	'ID_MAG INT NULL, --FK
	<Column(Storage:="_idMag", DbType:="Int")> _
	Public Property idMag() As Nullable(Of Integer)
		Get
			Return Me._idMag
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' Same Nullable comparison as idArt: only a real change between empty and filled, or
			' between two different values, raises events.
			If ((Me._idMag.Equals(value) = false))  _
						Then
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property
	
	'PVENTE SMALLMONEY NULL,
	<Column(Storage:="_pVente", DbType:="SmallMoney")> _
	Public Property pVente() As Nullable(Of Decimal)
		Get
			Return Me._pVente
		End Get
		Set(ByVal value As Nullable(Of Decimal))
			' Nullable Decimal comparison: Nothing and 0 differ, so setting 0 over Nothing counts
			' as a change.
			If ((Me._pVente.Equals(value) = false))  _
						Then
				Me.SendPropertyChanging
				Me._pVente = value
				Me.SendPropertyChanged("pVente")
			End If
		End Set
	End Property
	
	'PVENDU SMALLMONEY NULL,
	<Column(Storage:="_pVendu", DbType:="SmallMoney")> _
	Public Property pVendu() As Nullable(Of Decimal)
		Get
			Return Me._pVendu
		End Get
		Set(ByVal value As Nullable(Of Decimal))
			If ((Me._pVendu.Equals(value) = false))  _
						Then
				Me.SendPropertyChanging
				Me._pVendu = value
				Me.SendPropertyChanged("pVendu")
			End If
		End Set
	End Property
	
	'UTILISE BIT NOT NULL,
	<Column(Storage:="_utilise", DbType:="Bit NOT NULL")> _
	Public Property utilise() As Boolean
		Get
			Return Me._utilise
		End Get
		Set(ByVal value As Boolean)
			' Boolean setters raise events only when the flag actually flips.
			If ((Me._utilise = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._utilise = value
				Me.SendPropertyChanged("utilise")
			End If
		End Set
	End Property
	
	'DEPASSE BIT NOT NULL,
	<Column(Storage:="_depasse", DbType:="Bit NOT NULL")> _
	Public Property depasse() As Boolean
		Get
			Return Me._depasse
		End Get
		Set(ByVal value As Boolean)
			If ((Me._depasse = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._depasse = value
				Me.SendPropertyChanged("depasse")
			End If
		End Set
	End Property
	
	'ID_VENDEUR INT NULL, --FK
	<Column(Storage:="_idVendeur", DbType:="Int")> _
	Public Property idVendeur() As Nullable(Of Integer)
		Get
			Return Me._idVendeur
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If ((Me._idVendeur.Equals(value) = false))  _
						Then
				Me.SendPropertyChanging
				Me._idVendeur = value
				Me.SendPropertyChanged("idVendeur")
			End If
		End Set
	End Property
	
	'ISREMISEBON BIT NOT NULL, --- pour les tickets de remise (détail) 31/01/2011
	<Column(Storage:="_isRemiseBon", DbType:="Bit NOT NULL")> _
	Public Property isRemiseBon() As Boolean
		Get
			Return Me._isRemiseBon
		End Get
		Set(ByVal value As Boolean)
			If ((Me._isRemiseBon = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._isRemiseBon = value
				Me.SendPropertyChanged("isRemiseBon")
			End If
		End Set
	End Property
	
	'COMPLEMENT VARCHAR(MAX)  NULL,--- 28/11/2011: pour une memorisation d'infos complémentaires sur une ligne de bon
	<Column(Storage:="_complement", DbType:="VarChar(MAX)")> _
	Public Property complement() As String
		Get
			Return Me._complement
		End Get
		Set(ByVal value As String)
			' Same null-tolerant, case-sensitive comparison as description.
			If (String.Equals(Me._complement, value) = false) Then
				Me.SendPropertyChanging
				Me._complement = value
				Me.SendPropertyChanged("complement")
			End If
		End Set
	End Property
	
	'SKIPCRITERE BIT NOT NULL,
	<Column(Storage:="_skipCritere", DbType:="Bit NOT NULL")> _
	Public Property skipCritere() As Boolean
		Get
			Return Me._skipCritere
		End Get
		Set(ByVal value As Boolean)
			If ((Me._skipCritere = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._skipCritere = value
				Me.SendPropertyChanged("skipCritere")
			End If
		End Set
	End Property
	
	#End Region
	#Region "Foreign keys"
	'Foreign keys
	<Association(Name:="CarteFidel_CarteFidelDetail", Storage:="_CarteFidel", ThisKey:="idCarteFidel", OtherKey:="id", IsForeignKey:=true)> _
	Public Property CarteFidel() As CarteFidel
		Get
			Return Me._CarteFidel.Entity
		End Get
		Set(ByVal value As CarteFidel)
			Dim previousValue As CarteFidel = Me._CarteFidel.Entity
			' Same entry rule as the other association setters: the value differs, or the
			' reference has not yet been loaded or assigned.
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._CarteFidel.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					' The reference is cleared before this row leaves the old card's
					' CarteFidelDetail collection, so that collection update no longer sees the
					' old card as this row's parent.
					Me._CarteFidel.Entity = Nothing
					previousValue.CarteFidelDetail.Remove(Me)
				End If
				Me._CarteFidel.Entity = value
				If (Not (value) Is Nothing) Then
					' Adding to the new card's CarteFidelDetail collection keeps the parent's list
					' in step with this reference.
					value.CarteFidelDetail.Add(Me)
					' Written to the field directly, because the idCarteFidel setter rejects
					' changes once the reference is assigned.
					Me._idCarteFidel = value.id
				Else
					' Removing the card leaves idCarteFidel at 0, the Integer value of Nothing.
					Me._idCarteFidel = Nothing
				End If
				Me.SendPropertyChanged("CarteFidel")
			End If
		End Set
	End Property
	
	#End Region
	#Region "Change Management"
	'Variables
	Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	''' <summary>
	''' One shared, nameless argument object is reused for every changing notification of this
	''' class.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	'events triggered
	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			' Raised only when PropertyChanging has at least one handler.
			RaiseEvent PropertyChanging(Me, CarteFidelDetail.emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	#End Region
End Class

''' <summary>
''' Class mapping to table Article
''' </summary>
<Table(Name:="dbo.Article")> _
Public Class Article
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	#Region "Variables"
	''' <summary>
	''' Database identity key, read back on insert through AutoSync.OnInsert. It stays 0 on an
	''' unsaved Article.
	''' </summary>
	Private _id As Long
	Private _idMod As Integer
	Private _idCoul As Integer
	Private _idTail As Integer
	Private _idLong As Nullable(Of Integer)
	Private _dernierPA As Decimal
	Private _codeB_EAN As String
	Private _visible As Nullable(Of Boolean)
	Private _designation As String
	#End Region
	
	#Region "Builder"
	''' <summary>
	''' No EntityRef is set up because Article maps no associations.
	''' </summary>
	Public Sub New()
	End Sub
	#End Region
	
	#Region "properties"
	'ID BIGINT  IDENTITY(1,1) NOT NULL,
	<Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)> _
	Public Property id() As Long
		Get
			Return Me._id
		End Get
		Set(ByVal value As Long)
			If ((Me._id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._id = value
				Me.SendPropertyChanged("id")
			End If
		End Set
	End Property
	
	'ID_MOD INT  NOT NULL, --FK Modele
	<Column(Storage:="_idMod", DbType:="Int NOT NULL")> _
	Public Property idMod() As Integer
		Get
			Return Me._idMod
		End Get
		Set(ByVal value As Integer)
			' No association is mapped for idMod, so unlike the key setters of the other classes
			' this one has no guard and accepts any value.
			If ((Me._idMod = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idMod = value
				Me.SendPropertyChanged("idMod")
			End If
		End Set
	End Property
	
	'ID_COUL INT  NOT NULL, --FK couleur
	<Column(Storage:="_idCoul", DbType:="Int NOT NULL")> _
	Public Property idCoul() As Integer
		Get
			Return Me._idCoul
		End Get
		Set(ByVal value As Integer)
			If ((Me._idCoul = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idCoul = value
				Me.SendPropertyChanged("idCoul")
			End If
		End Set
	End Property
	
	'ID_TAIL INT  NOT NULL, --FK taille
	<Column(Storage:="_idTail", DbType:="Int NOT NULL")> _
	Public Property idTail() As Integer
		Get
			Return Me._idTail
		End Get
		Set(ByVal value As Integer)
			If ((Me._idTail = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idTail = value
				Me.SendPropertyChanged("idTail")
			End If
		End Set
	End Property
	
	'ID_LONG INT  NULL, --FK longueur
	<Column(Storage:="_idLong", DbType:="Int")> _
	Public Property idLong() As Nullable(Of Integer)
		Get
			Return Me._idLong
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' An empty idLong is stored as NULL. Setting Nothing over Nothing raises no events.
			If ((Me._idLong.Equals(value) = false))  _
						Then
				Me.SendPropertyChanging
				Me._idLong = value
				Me.SendPropertyChanged("idLong")
			End If
		End Set
	End Property
	
	'DERNIERPA DECIMAL(19,2) NOT NULL,
	<Column(Storage:="_dernierPA", DbType:="Decimal(19,2) NOT NULL")> _
	Public Property dernierPA() As Decimal
		Get
			Return Me._dernierPA
		End Get
		Set(ByVal value As Decimal)
			' dernierPA is a plain Decimal and is compared by value, so assigning an equal amount
			' leaves the entity unchanged.
			If ((Me._dernierPA = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._dernierPA = value
				Me.SendPropertyChanged("dernierPA")
			End If
		End Set
	End Property
	
	'CODEB_EAN VARCHAR(15) NULL,
	<Column(Storage:="_codeB_EAN", DbType:="VarChar(15)")> _
	Public Property codeB_EAN() As String
		Get
			Return Me._codeB_EAN
		End Get
		Set(ByVal value As String)
			' Null-tolerant, case-sensitive comparison: Nothing and an empty string count as
			' different values.
			If (String.Equals(Me._codeB_EAN, value) = false) Then
				Me.SendPropertyChanging
				Me._codeB_EAN = value
				Me.SendPropertyChanged("codeB_EAN")
			End If
		End Set
	End Property
	
	'AJOUTE 02/05/2013
	'VISIBLE BIT NULL,
	<Column(Storage:="_visible", DbType:="Bit")> _
	Public Property visible() As Nullable(Of Boolean)
		Get
			Return Me._visible
		End Get
		Set(ByVal value As Nullable(Of Boolean))
			' Three states are possible, True, False and Nothing, and a move between any two of
			' them counts as a change.
			If ((Me._visible.Equals(value) = false))  _
						Then
				Me.SendPropertyChanging
				Me._visible = value
				Me.SendPropertyChanged("visible")
			End If
		End Set
	End Property
	
	'DESIGNATION VARCHAR(255) NULL,
	<Column(Storage:="_designation", DbType:="VarChar(255)")> _
	Public Property designation() As String
		Get
			Return Me._designation
		End Get
		Set(ByVal value As String)
			' Same string comparison rule as codeB_EAN.
			If (String.Equals(Me._designation, value) = false) Then
				Me.SendPropertyChanging
				Me._designation = value
				Me.SendPropertyChanged("designation")
			End If
		End Set
	End Property
	
	#End Region
	#Region "Change Management"
	'Variables
	Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	''' <summary>
	''' Shared, nameless argument object reused for every changing notification of Article.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	'events triggered
	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			' Skipped when no handler is attached to PropertyChanging.
			RaiseEvent PropertyChanging(Me, Article.emptyChangingEventArgs)
		End If
	End Sub
	
	''' <summary>
	''' Reports which property changed, so a new argument object is built on each call.
	''' </summary>
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	#End Region
End Class
