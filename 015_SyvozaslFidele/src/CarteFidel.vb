' Maps each row of dbo.CarteFidel to a LINQ to SQL entity and links it to a parent FournMag and to
' three child collections: SMSBatchFidel, CarteFidelDetail and CarteFidelEnfant. Scalar setters
' follow one pattern: skip equal values, raise PropertyChanging, write the field, then raise
' PropertyChanged with the property name. The constructor wires each child EntitySet to attach and
' detach callbacks, so adding or removing a child also sets that child's CarteFidel
' back-reference. The parent link sits in an EntityRef: the FournMag setter keeps _idMag equal to
' the parent's id, and idMag refuses direct edits once that reference is loaded or assigned.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.CarteFidel")>  _
Public Class CarteFidel
	Implements INotifyPropertyChanging, INotifyPropertyChanged
	
	''' <summary>
	''' One shared instance is reused for every PropertyChanging, so raising it allocates nothing;
	''' its empty name does not say which property is changing.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _id As Integer
	
	Private _idMag As Integer
	
	Private _intitule As Int16
	
	Private _nom As String
	
	Private _prenom As String
	
	Private _tel As String
	
	Private _mobile As String
	
	Private _adr As String
	
	Private _adr2 As String
	
	Private _cp As String
	
	Private _ville As String
	
	Private _pays As String
	
	Private _moisNaiss As System.Nullable(Of Int16)
	
	Private _anneeNaiss As System.Nullable(Of Int16)
	
	Private _dateCreation As Date
	
	Private _email As String
	
	Private _observations As String
	
	Private _nbrPassages As Integer
	
	Private _nbrArticles As Decimal
	
	Private _totMontant As Decimal
	
	Private _printOpt As Integer
	
	Private _numInterne As String
	
	Private _txFixe As System.Nullable(Of Decimal)
	
	Private _dateModif As System.Nullable(Of Date)
	
	Private _mailValidationStatus As String
	
	Private _mobileValidationStatus As String
	
	Private _isWrongMobile As Boolean
	
	Private _isOptOut As Boolean
	
	Private _isMailOptOut As Boolean
	
	Private _telNorm As String
	
	Private _mobileNorm As String
	
	Private _dateModifOptOutMail As System.Nullable(Of Date)
	
	Private _dateModifOptOutSMS As System.Nullable(Of Date)
	
	Private _provenance As String
	
	Private _enceinte As Boolean
	
	Private _dateAccouchement As System.Nullable(Of Date)
	
	''' <summary>
	''' Child collections are keyed on this card's id. Each is created once in the constructor and
	''' kept for the object's life, because the public setters copy into it with Assign instead of
	''' replacing it.
	''' </summary>
	Private _SMSBatchFidel As EntitySet(Of SMSBatchFidel)
	
	Private _CarteFidelDetail As EntitySet(Of CarteFidelDetail)
	
	Private _CarteFidelEnfant As EntitySet(Of CarteFidelEnfant)
	
	''' <summary>
	''' Holds the parent FournMag. Its HasLoadedOrAssignedValue flag decides whether idMag may still
	''' be written directly.
	''' </summary>
	Private _FournMag As EntityRef(Of FournMag)
	
	''' <summary>
	''' The callbacks passed here run whenever an entity enters or leaves a set, and that is what
	''' keeps each child's CarteFidel in step with set membership.
	''' </summary>
	Public Sub New()
		MyBase.New
		Me._SMSBatchFidel = New EntitySet(Of SMSBatchFidel)(AddressOf Me.attach_SMSBatchFidel, AddressOf Me.detach_SMSBatchFidel)
		Me._CarteFidelDetail = New EntitySet(Of CarteFidelDetail)(AddressOf Me.attach_CarteFidelDetail, AddressOf Me.detach_CarteFidelDetail)
		Me._CarteFidelEnfant = New EntitySet(Of CarteFidelEnfant)(AddressOf Me.attach_CarteFidelEnfant, AddressOf Me.detach_CarteFidelEnfant)
		Me._FournMag = New EntityRef(Of FournMag)
	End Sub
	
	''' <summary>
	''' Identity primary key generated by the database. AutoSync.OnInsert copies the new value back
	''' into _id after the insert, and the three child associations join on it.
	''' </summary>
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL")>  _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			If ((Me._idMag = value)  _
						= false) Then
				' Once FournMag is loaded or assigned, changing the key alone would leave it
				' disagreeing with the reference, so the setter throws; change the parent through
				' FournMag, which updates _idMag itself. The check sits inside the inequality
				' test, so setting the same id never throws.
				If Me._FournMag.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_intitule", DbType:="SmallInt NOT NULL")>  _
	Public Property intitule() As Int16
		Get
			Return Me._intitule
		End Get
		Set
			If ((Me._intitule = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._intitule = value
				Me.SendPropertyChanged("intitule")
			End If
		End Set
	End Property
	
	''' <summary>
	''' nom is VarChar(20) NOT NULL with CanBeNull false, so it must hold a value of at most 20
	''' characters before submitting. The shared String.Equals copes with Nothing on either side.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(20) NOT NULL", CanBeNull:=false)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_prenom", DbType:="VarChar(20)")>  _
	Public Property prenom() As String
		Get
			Return Me._prenom
		End Get
		Set
			If (String.Equals(Me._prenom, value) = false) Then
				Me.SendPropertyChanging
				Me._prenom = value
				Me.SendPropertyChanged("prenom")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_tel", DbType:="VarChar(15)")>  _
	Public Property tel() As String
		Get
			Return Me._tel
		End Get
		Set
			If (String.Equals(Me._tel, value) = false) Then
				Me.SendPropertyChanging
				Me._tel = value
				Me.SendPropertyChanged("tel")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_mobile", DbType:="VarChar(15)")>  _
	Public Property mobile() As String
		Get
			Return Me._mobile
		End Get
		Set
			If (String.Equals(Me._mobile, value) = false) Then
				Me.SendPropertyChanging
				Me._mobile = value
				Me.SendPropertyChanged("mobile")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Like nom, adr is a required column; unlike most other string columns here, it cannot be left
	''' as Nothing.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_adr", DbType:="VarChar(100) NOT NULL", CanBeNull:=false)>  _
	Public Property adr() As String
		Get
			Return Me._adr
		End Get
		Set
			If (String.Equals(Me._adr, value) = false) Then
				Me.SendPropertyChanging
				Me._adr = value
				Me.SendPropertyChanged("adr")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_adr2", DbType:="VarChar(100)")>  _
	Public Property adr2() As String
		Get
			Return Me._adr2
		End Get
		Set
			If (String.Equals(Me._adr2, value) = false) Then
				Me.SendPropertyChanging
				Me._adr2 = value
				Me.SendPropertyChanged("adr2")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_cp", DbType:="VarChar(10)")>  _
	Public Property cp() As String
		Get
			Return Me._cp
		End Get
		Set
			If (String.Equals(Me._cp, value) = false) Then
				Me.SendPropertyChanging
				Me._cp = value
				Me.SendPropertyChanged("cp")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ville", DbType:="VarChar(32)")>  _
	Public Property ville() As String
		Get
			Return Me._ville
		End Get
		Set
			If (String.Equals(Me._ville, value) = false) Then
				Me.SendPropertyChanging
				Me._ville = value
				Me.SendPropertyChanged("ville")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_pays", DbType:="VarChar(20)")>  _
	Public Property pays() As String
		Get
			Return Me._pays
		End Get
		Set
			If (String.Equals(Me._pays, value) = false) Then
				Me.SendPropertyChanging
				Me._pays = value
				Me.SendPropertyChanged("pays")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_moisNaiss", DbType:="SmallInt")>  _
	Public Property moisNaiss() As System.Nullable(Of Int16)
		Get
			Return Me._moisNaiss
		End Get
		Set
			' Nullable.Equals treats two Nothing values as equal and Nothing against a number as
			' different. Clearing an already empty month raises no events, while clearing a stored
			' 5 raises both.
			If (Me._moisNaiss.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._moisNaiss = value
				Me.SendPropertyChanged("moisNaiss")
			End If
		End Set
	End Property

       <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_anneeNaiss", DbType:="SmallInt")>  _
       Public Property anneeNaiss() As System.Nullable(Of Int16)
           Get
               Return Me._anneeNaiss
           End Get
           Set
               If (Me._anneeNaiss.Equals(value) = false) Then
                   Me.SendPropertyChanging
                   Me._anneeNaiss = value
                   Me.SendPropertyChanged("anneeNaiss")
               End If
           End Set
       End Property

	''' <summary>
	''' SmallDateTime NOT NULL, so a value must be set, and it is stored to the minute only.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateCreation", DbType:="SmallDateTime NOT NULL")>  _
	Public Property dateCreation() As Date
		Get
			Return Me._dateCreation
		End Get
		Set
			If ((Me._dateCreation = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._dateCreation = value
				Me.SendPropertyChanged("dateCreation")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_email", DbType:="VarChar(250)")>  _
	Public Property email() As String
		Get
			Return Me._email
		End Get
		Set
			If (String.Equals(Me._email, value) = false) Then
				Me.SendPropertyChanging
				Me._email = value
				Me.SendPropertyChanged("email")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_observations", DbType:="VarChar(500)")>  _
	Public Property observations() As String
		Get
			Return Me._observations
		End Get
		Set
			If (String.Equals(Me._observations, value) = false) Then
				Me.SendPropertyChanging
				Me._observations = value
				Me.SendPropertyChanged("observations")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbrPassages", DbType:="Int NOT NULL")>  _
	Public Property nbrPassages() As Integer
		Get
			Return Me._nbrPassages
		End Get
		Set
			If ((Me._nbrPassages = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._nbrPassages = value
				Me.SendPropertyChanged("nbrPassages")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Decimal(9,2) keeps two decimals and at most seven digits before the point, so counts like
	''' 2.50 are allowed. totMontant below uses Decimal(19,2), giving seventeen digits before the
	''' point.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbrArticles", DbType:="Decimal(9,2) NOT NULL")>  _
	Public Property nbrArticles() As Decimal
		Get
			Return Me._nbrArticles
		End Get
		Set
			If ((Me._nbrArticles = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._nbrArticles = value
				Me.SendPropertyChanged("nbrArticles")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_totMontant", DbType:="Decimal(19,2) NOT NULL")>  _
	Public Property totMontant() As Decimal
		Get
			Return Me._totMontant
		End Get
		Set
			If ((Me._totMontant = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._totMontant = value
				Me.SendPropertyChanged("totMontant")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_printOpt", DbType:="Int NOT NULL")>  _
	Public Property printOpt() As Integer
		Get
			Return Me._printOpt
		End Get
		Set
			If ((Me._printOpt = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._printOpt = value
				Me.SendPropertyChanged("printOpt")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_numInterne", DbType:="VarChar(50)")>  _
	Public Property numInterne() As String
		Get
			Return Me._numInterne
		End Get
		Set
			If (String.Equals(Me._numInterne, value) = false) Then
				Me.SendPropertyChanging
				Me._numInterne = value
				Me.SendPropertyChanged("numInterne")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Nullable, so Nothing stands for no value in the column. The Decimal(19,2) type keeps two
	''' decimals.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_txFixe", DbType:="Decimal(19,2)")>  _
	Public Property txFixe() As System.Nullable(Of Decimal)
		Get
			Return Me._txFixe
		End Get
		Set
			If (Me._txFixe.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._txFixe = value
				Me.SendPropertyChanged("txFixe")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Optional SmallDateTime: Nothing maps to NULL, and any value set is stored to the minute.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateModif", DbType:="SmallDateTime")>  _
	Public Property dateModif() As System.Nullable(Of Date)
		Get
			Return Me._dateModif
		End Get
		Set
			If (Me._dateModif.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._dateModif = value
				Me.SendPropertyChanged("dateModif")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_mailValidationStatus", DbType:="VarChar(10)")>  _
	Public Property mailValidationStatus() As String
		Get
			Return Me._mailValidationStatus
		End Get
		Set
			If (String.Equals(Me._mailValidationStatus, value) = false) Then
				Me.SendPropertyChanging
				Me._mailValidationStatus = value
				Me.SendPropertyChanged("mailValidationStatus")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_mobileValidationStatus", DbType:="VarChar(10)")>  _
	Public Property mobileValidationStatus() As String
		Get
			Return Me._mobileValidationStatus
		End Get
		Set
			If (String.Equals(Me._mobileValidationStatus, value) = false) Then
				Me.SendPropertyChanging
				Me._mobileValidationStatus = value
				Me.SendPropertyChanged("mobileValidationStatus")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The Bit NOT NULL flags here and below map directly to Boolean, with False as their starting
	''' value on a new card.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isWrongMobile", DbType:="Bit NOT NULL")>  _
	Public Property isWrongMobile() As Boolean
		Get
			Return Me._isWrongMobile
		End Get
		Set
			If ((Me._isWrongMobile = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._isWrongMobile = value
				Me.SendPropertyChanged("isWrongMobile")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isOptOut", DbType:="Bit NOT NULL")>  _
	Public Property isOptOut() As Boolean
		Get
			Return Me._isOptOut
		End Get
		Set
			If ((Me._isOptOut = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._isOptOut = value
				Me.SendPropertyChanged("isOptOut")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isMailOptOut", DbType:="Bit NOT NULL")>  _
	Public Property isMailOptOut() As Boolean
		Get
			Return Me._isMailOptOut
		End Get
		Set
			If ((Me._isMailOptOut = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._isMailOptOut = value
				Me.SendPropertyChanged("isMailOptOut")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_telNorm", DbType:="VarChar(15)")>  _
	Public Property telNorm() As String
		Get
			Return Me._telNorm
		End Get
		Set
			If (String.Equals(Me._telNorm, value) = false) Then
				Me.SendPropertyChanging
				Me._telNorm = value
				Me.SendPropertyChanged("telNorm")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_mobileNorm", DbType:="VarChar(15)")>  _
	Public Property mobileNorm() As String
		Get
			Return Me._mobileNorm
		End Get
		Set
			If (String.Equals(Me._mobileNorm, value) = false) Then
				Me.SendPropertyChanging
				Me._mobileNorm = value
				Me.SendPropertyChanged("mobileNorm")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateModifOptOutMail", DbType:="SmallDateTime")>  _
	Public Property dateModifOptOutMail() As System.Nullable(Of Date)
		Get
			Return Me._dateModifOptOutMail
		End Get
		Set
			If (Me._dateModifOptOutMail.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._dateModifOptOutMail = value
				Me.SendPropertyChanged("dateModifOptOutMail")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateModifOptOutSMS", DbType:="SmallDateTime")>  _
	Public Property dateModifOptOutSMS() As System.Nullable(Of Date)
		Get
			Return Me._dateModifOptOutSMS
		End Get
		Set
			If (Me._dateModifOptOutSMS.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._dateModifOptOutSMS = value
				Me.SendPropertyChanged("dateModifOptOutSMS")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_provenance", DbType:="VarChar(100)")>  _
	Public Property provenance() As String
		Get
			Return Me._provenance
		End Get
		Set
			If (String.Equals(Me._provenance, value) = false) Then
				Me.SendPropertyChanging
				Me._provenance = value
				Me.SendPropertyChanged("provenance")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_enceinte", DbType:="Bit NOT NULL")>  _
	Public Property enceinte() As Boolean
		Get
			Return Me._enceinte
		End Get
		Set
			If ((Me._enceinte = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._enceinte = value
				Me.SendPropertyChanged("enceinte")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The Date column stores the day only, unlike the SmallDateTime columns in this class, so any
	''' time part set here is not kept.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateAccouchement", DbType:="Date")>  _
	Public Property dateAccouchement() As System.Nullable(Of Date)
		Get
			Return Me._dateAccouchement
		End Get
		Set
			If (Me._dateAccouchement.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._dateAccouchement = value
				Me.SendPropertyChanged("dateAccouchement")
			End If
		End Set
	End Property
	
	''' <summary>
	''' One-to-many from this card's id to SMSBatchFidel.IdFidel. The setter copies the given items
	''' into the existing set with Assign, so the set keeps the callbacks it was built with.
	''' </summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="CarteFidel_SMSBatchFidel", Storage:="_SMSBatchFidel", ThisKey:="id", OtherKey:="IdFidel")>  _
	Public Property SMSBatchFidel() As EntitySet(Of SMSBatchFidel)
		Get
			Return Me._SMSBatchFidel
		End Get
		Set
			Me._SMSBatchFidel.Assign(value)
		End Set
	End Property
	
	''' <summary>
	''' Same pattern as SMSBatchFidel, joined on CarteFidelDetail.idCarteFidel.
	''' </summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="CarteFidel_CarteFidelDetail", Storage:="_CarteFidelDetail", ThisKey:="id", OtherKey:="idCarteFidel")>  _
	Public Property CarteFidelDetail() As EntitySet(Of CarteFidelDetail)
		Get
			Return Me._CarteFidelDetail
		End Get
		Set
			Me._CarteFidelDetail.Assign(value)
		End Set
	End Property
	
	''' <summary>
	''' Same pattern again, joined on CarteFidelEnfant.idFidel.
	''' </summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="CarteFidel_CarteFidelEnfant", Storage:="_CarteFidelEnfant", ThisKey:="id", OtherKey:="idFidel")>  _
	Public Property CarteFidelEnfant() As EntitySet(Of CarteFidelEnfant)
		Get
			Return Me._CarteFidelEnfant
		End Get
		Set
			Me._CarteFidelEnfant.Assign(value)
		End Set
	End Property
	
	''' <summary>
	''' Foreign-key side of the link to FournMag: this card's idMag matches FournMag.id. The getter
	''' returns Nothing when no parent is set.
	''' </summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="FournMag_CarteFidel", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true)>  _
	Public Property FournMag() As FournMag
		Get
			Return Me._FournMag.Entity
		End Get
		Set
			Dim previousValue As FournMag = Me._FournMag.Entity
			' Runs when the parent differs, or when the reference has never been loaded or
			' assigned. The first assignment therefore goes through even when it is Nothing, and
			' it leaves the reference marked as assigned.
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If ((previousValue Is Nothing)  _
							= false) Then
					' The reference is emptied before this card is removed from the old parent's
					' collection, so any call back into this setter during Remove finds no
					' previous parent to undo.
					Me._FournMag.Entity = Nothing
					previousValue.CarteFidel.Remove(Me)
				End If
				Me._FournMag.Entity = value
				If ((value Is Nothing)  _
							= false) Then
					' Adding to the new parent's collection keeps that side in step. The key is
					' then copied straight into _idMag, because going through idMag would throw
					' now that the reference holds a value. Example: assigning a FournMag whose id
					' is 7 leaves idMag at 7.
					value.CarteFidel.Add(Me)
					Me._idMag = value.id
				Else
					' With no parent, the key falls back to 0, the Integer default. Only the
					' FournMag name is reported below; no separate idMag change event is raised.
					Me._idMag = CType(Nothing, Integer)
				End If
				Me.SendPropertyChanged("FournMag")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' Raised before any field, reference or collection changes, including from the attach and
	''' detach callbacks, so a tracking DataContext can record the prior state.
	''' </summary>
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
	
	''' <summary>
	''' Called by the SMSBatchFidel set when an item is added. It raises this card's
	''' PropertyChanging, then points the item's CarteFidel at this card so the child's side matches
	''' the collection.
	''' </summary>
	Private Sub attach_SMSBatchFidel(ByVal entity As SMSBatchFidel)
		Me.SendPropertyChanging
		entity.CarteFidel = Me
	End Sub
	
	''' <summary>
	''' Called when an item leaves the set; clearing the item's CarteFidel keeps it from still
	''' referring to this card.
	''' </summary>
	Private Sub detach_SMSBatchFidel(ByVal entity As SMSBatchFidel)
		Me.SendPropertyChanging
		entity.CarteFidel = Nothing
	End Sub
	
	''' <summary>
	''' Same as attach_SMSBatchFidel, for items added to CarteFidelDetail.
	''' </summary>
	Private Sub attach_CarteFidelDetail(ByVal entity As CarteFidelDetail)
		Me.SendPropertyChanging
		entity.CarteFidel = Me
	End Sub
	
	''' <summary>
	''' Same as detach_SMSBatchFidel, for items removed from CarteFidelDetail.
	''' </summary>
	Private Sub detach_CarteFidelDetail(ByVal entity As CarteFidelDetail)
		Me.SendPropertyChanging
		entity.CarteFidel = Nothing
	End Sub
	
	''' <summary>
	''' Same as attach_SMSBatchFidel, for items added to CarteFidelEnfant.
	''' </summary>
	Private Sub attach_CarteFidelEnfant(ByVal entity As CarteFidelEnfant)
		Me.SendPropertyChanging
		entity.CarteFidel = Me
	End Sub
	
	''' <summary>
	''' Same as detach_SMSBatchFidel, for items removed from CarteFidelEnfant.
	''' </summary>
	Private Sub detach_CarteFidelEnfant(ByVal entity As CarteFidelEnfant)
		Me.SendPropertyChanging
		entity.CarteFidel = Nothing
	End Sub
End Class
