' Maps three SQL Server tables to LINQ to SQL entity classes: VenteDiff with its VenteDiffDetail
' rows, and LivraisonRetour with its LigneLivr rows, each linked to FournMag parents and, for
' detail rows, to Article. Every column setter compares the new value, raises PropertyChanging,
' stores it and raises PropertyChanged, which lets a DataContext track edits. Parent-child links
' are kept consistent in both directions. A child's reference setter moves it between parent
' collections and copies the parent's id into its foreign key. Each parent's EntitySet attach and
' detach callbacks set the child's reference. Raw key setters refuse changes once the matching
' reference is loaded or assigned.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' VenteDiff maps dbo.VenteDiff. Its id is generated by the database, and idMag is the key behind
''' the FournMag reference, so once that reference exists the two change together through the
''' FournMag property.
''' </summary>
<Table(Name:="dbo.VenteDiff")>
Public Class VenteDiff
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging raise,
    ''' so no arguments are allocated per change and listeners learn only that this entity is about
    ''' to change, not which member.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs =
        New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    Private _idMag As Integer

    Private _dateVente As Date

    Private _nomVendeur As String

    Private _nomClient As String

    Private _idVendeur As Integer

    ''' <summary>
    ''' Holds the child detail rows. It is built in the constructor with callbacks, so adding or
    ''' removing a row also updates that row's own VenteDiff reference.
    ''' </summary>
    Private _VenteDiffDetails As EntitySet(Of VenteDiffDetail)

    ''' <summary>
    ''' Wraps the parent FournMag; its HasLoadedOrAssignedValue decides whether idMag may still be
    ''' set directly.
    ''' </summary>
    Private _FournMag As EntityRef(Of FournMag)

#Region "Constructeur"
    Public Sub New()
        MyBase.New

        ' The attach and detach delegates run as a VenteDiffDetail enters or leaves this set,
        ' including through Assign, and keep the row's idVteDiff in step with this object.
        Me._VenteDiffDetails = New EntitySet(Of VenteDiffDetail)(AddressOf Me.attach_VenteDiffDetails, AddressOf Me.detach_VenteDiffDetails)
        ' Starts unassigned, so HasLoadedOrAssignedValue is False until FournMag is set or loaded.
        Me._FournMag = New EntityRef(Of FournMag)()
    End Sub
#End Region

    ''' <summary>
    ''' IsDbGenerated keeps this value out of the insert; AutoSync.OnInsert reads the generated
    ''' identity back into _id after the row is inserted.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>
    Public Property id As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' Writing the current value again does nothing and raises no events. Otherwise
            ' PropertyChanging fires before the store, so a change tracker can capture the old
            ' state, and PropertyChanged names the member afterward.
            If ((Me._id = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idMag", DbType:="Int NOT NULL")>
    Public Property idMag As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            If ((Me._idMag = value) _
                        = false) Then
                ' Once FournMag is loaded or assigned, a raw key change would leave idMag and
                ' FournMag disagreeing, so it throws; set FournMag instead, which writes _idMag
                ' itself. Writing the same value fails the equality test first and does not throw.
                If Me._FournMag.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    <Column(Storage:="_dateVente", DbType:="DateTime NOT NULL")>
    Public Property dateVente As Date
        Get
            Return Me._dateVente
        End Get
        Set(ByVal value As Date)
            If ((Me._dateVente = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._dateVente = value
                Me.SendPropertyChanged("dateVente")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter stores Nothing without complaint; the NOT NULL rule comes only from the column
    ''' mapping.
    ''' </summary>
    <Column(Storage:="_nomVendeur", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>
    Public Property nomVendeur As String
        Get
            Return Me._nomVendeur
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side, where an instance call on a
            ' Nothing field would throw.
            If (String.Equals(Me._nomVendeur, value) = false) Then
                Me.SendPropertyChanging
                Me._nomVendeur = value
                Me.SendPropertyChanged("nomVendeur")
            End If
        End Set
    End Property

    <Column(Storage:="_nomClient", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>
    Public Property nomClient As String
        Get
            Return Me._nomClient
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._nomClient, value) = false) Then
                Me.SendPropertyChanging
                Me._nomClient = value
                Me.SendPropertyChanged("nomClient")
            End If
        End Set
    End Property

    <Column(Storage:="_idVendeur", DbType:="Int NOT NULL")>
    Public Property idVendeur As Integer
        Get
            Return Me._idVendeur
        End Get
        Set(ByVal value As Integer)
            If ((Me._idVendeur = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._idVendeur = value
                Me.SendPropertyChanged("idVendeur")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One-to-many link to the dbo.VenteDiffDetail rows whose idVteDiff equals this id.
    ''' IsForeignKey is absent because the key lives on the child.
    ''' </summary>
    <Association(Name:="VenteDiff_VenteDiffDetail", Storage:="_VenteDiffDetails", ThisKey:="id", OtherKey:="idVteDiff")>
    Public Property VenteDiffDetails As EntitySet(Of VenteDiffDetail)
        Get
            Return Me._VenteDiffDetails
        End Get
        Set(ByVal value As EntitySet(Of VenteDiffDetail))
            ' Assign replaces the contents of the existing set rather than the set object, so the
            ' attach and detach callbacks stay wired for each row added or removed.
            Me._VenteDiffDetails.Assign(value)
        End Set
    End Property

    <Association(Name:="FournMag_VenteDiff", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true)>
    Public Property FournMag As FournMag
        Get
            Return Me._FournMag.Entity
        End Get
        Set(ByVal value As FournMag)
            Dim previousValue As FournMag = Me._FournMag.Entity
            ' The body also runs when the reference has never been loaded or assigned, so
            ' assigning Nothing to a fresh object still marks it assigned and from then on blocks
            ' direct idMag edits.
            If ((Object.Equals(previousValue, value) = false) _
                        OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    ' Clearing the reference before removing from the old parent's collection
                    ' means a reentrant call that sets this property to Nothing finds an equal,
                    ' already-assigned value and stops. VenteDiffDetail.VenteDiff uses the same
                    ' order against detach_VenteDiffDetails.
                    Me._FournMag.Entity = Nothing
                    previousValue.VenteDiffs.Remove(Me)
                End If
                Me._FournMag.Entity = value
                If (Not (value) Is Nothing) Then
                    ' The add comes after the reference is stored, so a callback that assigns this
                    ' same FournMag back finds it equal and returns without looping.
                    value.VenteDiffs.Add(Me)
                    ' Writes the backing field directly, bypassing the idMag setter that would now
                    ' throw. For example, moving from a FournMag whose id is 3 to one whose id is
                    ' 7 leaves _idMag at 7.
                    Me._idMag = value.id
                Else
                    ' Nothing assigned to an Integer stores 0, so clearing the reference leaves
                    ' idMag at 0 rather than null.
                    Me._idMag = Nothing
                End If
                Me.SendPropertyChanged("FournMag")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the hidden field behind the event and stays Nothing while no
        ' handler is attached.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' Skips creating event arguments when nobody listens.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    ''' <summary>
    ''' The EntitySet calls this when a row is added. The parent raises PropertyChanging first, then
    ''' the row's VenteDiff setter links the row here and copies this id into its idVteDiff.
    ''' </summary>
    Private Sub attach_VenteDiffDetails(ByVal entity As VenteDiffDetail)
        Me.SendPropertyChanging
        entity.VenteDiff = Me
    End Sub

    ''' <summary>
    ''' Called as a row leaves the set. Setting the row's reference to Nothing runs its setter,
    ''' which detaches it and stores 0 in its idVteDiff.
    ''' </summary>
    Private Sub detach_VenteDiffDetails(ByVal entity As VenteDiffDetail)
        Me.SendPropertyChanging
        entity.VenteDiff = Nothing
    End Sub
End Class

''' <summary>
''' VenteDiffDetail maps dbo.VenteDiffDetail, a row tied to one VenteDiff through idVteDiff and to
''' one Article through idArt. Each key has a guarded raw setter and a reference property that keeps
''' the key in step.
''' </summary>
<Table(Name:="dbo.VenteDiffDetail")>
Public Class VenteDiffDetail
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs =
        New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    Private _idVteDiff As Integer

    Private _idArt As Long

    Private _qte As Decimal

    Private _pv As Decimal

    Private _VenteDiff As EntityRef(Of VenteDiff)

    Private _Article As EntityRef(Of Article)

#Region "Constructeur"
    Public Sub New()
        MyBase.New()

        Me._VenteDiff = New EntityRef(Of VenteDiff)()
        Me._Article = New EntityRef(Of Article)()
    End Sub
#End Region

    ''' <summary>
    ''' Same database-generated identity pattern as VenteDiff.id, read back after insert.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>
    Public Property id As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            If ((Me._id = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idVteDiff", DbType:="Int NOT NULL")>
    Public Property idVteDiff As Integer
        Get
            Return Me._idVteDiff
        End Get
        Set(ByVal value As Integer)
            If ((Me._idVteDiff = value) _
                        = false) Then
                ' Once VenteDiff is loaded or assigned, the parent must be changed through that
                ' property; a direct key change throws here.
                If Me._VenteDiff.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idVteDiff = value
                Me.SendPropertyChanged("idVteDiff")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The BigInt column maps to Long. The key is guarded by the Article reference in the same way
    ''' as idVteDiff.
    ''' </summary>
    <Column(Storage:="_idArt", DbType:="BigInt NOT NULL")>
    Public Property idArt As Long
        Get
            Return Me._idArt
        End Get
        Set(ByVal value As Long)
            If ((Me._idArt = value) _
                        = false) Then
                ' Throws once Article is loaded or assigned; assign Article instead, which writes
                ' _idArt directly.
                If Me._Article.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idArt = value
                Me.SendPropertyChanged("idArt")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal(9,2) keeps two decimal places and at most seven integer digits, so the database
    ''' stores less precision than a .NET Decimal can hold.
    ''' </summary>
    <Column(Storage:="_qte", DbType:="Decimal(9,2)  NOT NULL")>
    Public Property qte As Decimal
        Get
            Return Me._qte
        End Get
        Set(ByVal value As Decimal)
            If ((Me._qte = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._qte = value
                Me.SendPropertyChanged("qte")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal(19,2) allows up to seventeen integer digits with two decimals.
    ''' </summary>
    <Column(Storage:="_pv", DbType:="Decimal(19,2) NOT NULL")>
    Public Property pv As Decimal
        Get
            Return Me._pv
        End Get
        Set(ByVal value As Decimal)
            If ((Me._pv = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._pv = value
                Me.SendPropertyChanged("pv")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Child side of VenteDiff_VenteDiffDetail; IsForeignKey marks idVteDiff on this class as the
    ''' key column.
    ''' </summary>
    <Association(Name:="VenteDiff_VenteDiffDetail", Storage:="_VenteDiff", ThisKey:="idVteDiff", OtherKey:="id", IsForeignKey:=true)>
    Public Property VenteDiff As VenteDiff
        Get
            Return Me._VenteDiff.Entity
        End Get
        Set(ByVal value As VenteDiff)
            Dim previousValue As VenteDiff = Me._VenteDiff.Entity
            If ((Object.Equals(previousValue, value) = false) _
                        OrElse (Me._VenteDiff.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                ' Trace of moving a row from VenteDiff A to B: the reference is cleared, and
                ' A.VenteDiffDetails.Remove triggers A's detach, which sets this property to
                ' Nothing. Previous is now Nothing and the reference is assigned, so that inner
                ' call does nothing. The reference is then set to B, and B's Add triggers attach,
                ' which assigns B again. That value is equal, so the setter returns.
                If (Not (previousValue) Is Nothing) Then
                    Me._VenteDiff.Entity = Nothing
                    previousValue.VenteDiffDetails.Remove(Me)
                End If
                Me._VenteDiff.Entity = value
                If (Not (value) Is Nothing) Then
                    value.VenteDiffDetails.Add(Me)
                    ' Copies whatever id the parent holds at this moment, bypassing the guarded
                    ' idVteDiff setter.
                    Me._idVteDiff = value.id
                Else
                    Me._idVteDiff = Nothing
                End If
                Me.SendPropertyChanged("VenteDiff")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Article side of the row; previousValue.VenteDiffDetails is that Article's collection of
    ''' these rows.
    ''' </summary>
    <Association(Name:="Article_VenteDiffDetail", Storage:="_Article", ThisKey:="idArt", OtherKey:="id", IsForeignKey:=true)>
    Public Property Article As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            Dim previousValue As Article = Me._Article.Entity
            If ((Object.Equals(previousValue, value) = false) _
                        OrElse (Me._Article.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                ' Same clear-then-remove order as the VenteDiff reference, so a reentrant clear
                ' coming back from the Article side stops early.
                If (Not (previousValue) Is Nothing) Then
                    Me._Article.Entity = Nothing
                    previousValue.VenteDiffDetails.Remove(Me)
                End If
                Me._Article.Entity = value
                If (Not (value) Is Nothing) Then
                    value.VenteDiffDetails.Add(Me)
                    Me._idArt = value.id
                Else
                    ' Clearing the reference stores 0 in the Long key.
                    Me._idArt = Nothing
                End If
                Me.SendPropertyChanged("Article")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Same guarded event helpers as in VenteDiff, with the shared empty-name arguments for
    ''' PropertyChanging.
    ''' </summary>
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
End Class

''' <summary>
''' LivraisonRetour maps dbo.LivraisonRetour and has two separate links to FournMag: FournMag
''' through the required idMag, and FournMag1 through the nullable idFourn. Each link has its own
''' collection on the FournMag side, LivraisonRetours and LivraisonRetours1.
''' </summary>
<Table(Name:="dbo.LivraisonRetour")>
Public Class LivraisonRetour
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs =
        New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    ''' <summary>
    ''' TinyInt maps to Byte, so type holds 0 to 255.
    ''' </summary>
    Private _type As Byte

    Private _idMag As Integer

    ''' <summary>
    ''' Nullable because the idFourn column accepts NULL; no value here means no FournMag1.
    ''' </summary>
    Private _idFourn As Nullable(Of Integer)

    Private _numero As String

    Private _dateLivr As Date

    Private _remise As Nullable(Of Decimal)

    Private _pointe As Nullable(Of Byte)

    Private _comRetro As Nullable(Of Decimal)

    Private _idFact As Nullable(Of Integer)

    Private _idCom As Nullable(Of Integer)

    Private _obs As String

    Private _totAtypique As Nullable(Of Decimal)

    Private _tempo As Boolean

    Private _etatChange As Nullable(Of Byte)

    ''' <summary>
    ''' Child LigneLivr rows, wired with attach and detach callbacks in the constructor.
    ''' </summary>
    Private _LigneLivrs As EntitySet(Of LigneLivr)

    Private _FournMag As EntityRef(Of FournMag)

    ''' <summary>
    ''' Second reference to FournMag, backing FournMag1 and idFourn.
    ''' </summary>
    Private _FournMag1 As EntityRef(Of FournMag)

#Region "Constructeur"
    Public Sub New()
        MyBase.New()

        Me._LigneLivrs = New EntitySet(Of LigneLivr)(AddressOf Me.attach_LigneLivrs, AddressOf Me.detach_LigneLivrs)
        Me._FournMag = New EntityRef(Of FournMag)()
        ' Two distinct EntityRefs track load and assign state independently, so assigning FournMag
        ' never blocks idFourn, and assigning FournMag1 never blocks idMag.
        Me._FournMag1 = New EntityRef(Of FournMag)()
    End Sub
#End Region

    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>
    Public Property id As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            If ((Me._id = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_type", DbType:="TinyInt NOT NULL")>
    Public Property type As Byte
        Get
            Return Me._type
        End Get
        Set(ByVal value As Byte)
            If ((Me._type = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._type = value
                Me.SendPropertyChanged("type")
            End If
        End Set
    End Property

    <Column(Storage:="_idMag", DbType:="Int NOT NULL")>
    Public Property idMag As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            If ((Me._idMag = value) _
                        = false) Then
                If Me._FournMag.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    <Column(Storage:="_idFourn", DbType:="Int")>
    Public Property idFourn As Nullable(Of Integer)
        Get
            Return Me._idFourn
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Nullable.Equals treats two empty values as equal and otherwise compares the wrapped
            ' integers, so going from no value to no value raises no events.
            If (Me._idFourn.Equals(value) = false) Then
                ' Guarded by FournMag1, not FournMag, because idFourn belongs to the second
                ' association.
                If Me._FournMag1.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._idFourn = value
                Me.SendPropertyChanged("idFourn")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Without CanBeNull:=False, numero may be Nothing and maps to NULL; VarChar(10) limits the
    ''' stored text to ten characters.
    ''' </summary>
    <Column(Storage:="_numero", DbType:="VarChar(10)")>
    Public Property numero As String
        Get
            Return Me._numero
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._numero, value) = false) Then
                Me.SendPropertyChanging
                Me._numero = value
                Me.SendPropertyChanged("numero")
            End If
        End Set
    End Property

    <Column(Storage:="_dateLivr", DbType:="DateTime NOT NULL")>
    Public Property dateLivr As Date
        Get
            Return Me._dateLivr
        End Get
        Set(ByVal value As Date)
            If ((Me._dateLivr = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._dateLivr = value
                Me.SendPropertyChanged("dateLivr")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal(5,2) allows at most three integer digits and two decimals.
    ''' </summary>
    <Column(Storage:="_remise", DbType:="Decimal(5,2)")>
    Public Property remise As Nullable(Of Decimal)
        Get
            Return Me._remise
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Nullable.Equals here, as for idFourn, so a change between no value and a value is
            ' detected in both directions.
            If (Me._remise.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._remise = value
                Me.SendPropertyChanged("remise")
            End If
        End Set
    End Property

    <Column(Storage:="_pointe", DbType:="TinyInt")>
    Public Property pointe As Nullable(Of Byte)
        Get
            Return Me._pointe
        End Get
        Set(ByVal value As Nullable(Of Byte))
            If (Me._pointe.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._pointe = value
                Me.SendPropertyChanged("pointe")
            End If
        End Set
    End Property

    <Column(Storage:="_comRetro", DbType:="Decimal(5,2)")>
    Public Property comRetro As Nullable(Of Decimal)
        Get
            Return Me._comRetro
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            If (Me._comRetro.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._comRetro = value
                Me.SendPropertyChanged("comRetro")
            End If
        End Set
    End Property

    <Column(Storage:="_idFact", DbType:="Int")>
    Public Property idFact As Nullable(Of Integer)
        Get
            Return Me._idFact
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If (Me._idFact.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._idFact = value
                Me.SendPropertyChanged("idFact")
            End If
        End Set
    End Property

    <Column(Storage:="_idCom", DbType:="Int")>
    Public Property idCom As Nullable(Of Integer)
        Get
            Return Me._idCom
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If (Me._idCom.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._idCom = value
                Me.SendPropertyChanged("idCom")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable VarChar(300); String.Equals again tolerates Nothing on either side.
    ''' </summary>
    <Column(Storage:="_obs", DbType:="VarChar(300)")>
    Public Property obs As String
        Get
            Return Me._obs
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._obs, value) = false) Then
                Me.SendPropertyChanging
                Me._obs = value
                Me.SendPropertyChanged("obs")
            End If
        End Set
    End Property

    <Column(Storage:="_totAtypique", DbType:="Decimal(19,2)")>
    Public Property totAtypique As Nullable(Of Decimal)
        Get
            Return Me._totAtypique
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            If (Me._totAtypique.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._totAtypique = value
                Me.SendPropertyChanged("totAtypique")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bit NOT NULL maps to a plain Boolean, with no null state.
    ''' </summary>
    <Column(Storage:="_tempo", DbType:="Bit NOT NULL")>
    Public Property tempo As Boolean
        Get
            Return Me._tempo
        End Get
        Set(ByVal value As Boolean)
            If ((Me._tempo = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._tempo = value
                Me.SendPropertyChanged("tempo")
            End If
        End Set
    End Property

    <Column(Storage:="_etatChange", DbType:="TinyInt")>
    Public Property etatChange As Nullable(Of Byte)
        Get
            Return Me._etatChange
        End Get
        Set(ByVal value As Nullable(Of Byte))
            If (Me._etatChange.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._etatChange = value
                Me.SendPropertyChanged("etatChange")
            End If
        End Set
    End Property

    <Association(Name:="LivraisonRetour_LigneLivr", Storage:="_LigneLivrs", ThisKey:="id", OtherKey:="idLivr")>
    Public Property LigneLivrs As EntitySet(Of LigneLivr)
        Get
            Return Me._LigneLivrs
        End Get
        Set(ByVal value As EntitySet(Of LigneLivr))
            Me._LigneLivrs.Assign(value)
        End Set
    End Property

    ''' <summary>
    ''' First FournMag link, keyed by idMag and listed in the parent's LivraisonRetours.
    ''' </summary>
    <Association(Name:="FournMag_LivraisonRetour", Storage:="_FournMag", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=true)>
    Public Property FournMag As FournMag
        Get
            Return Me._FournMag.Entity
        End Get
        Set(ByVal value As FournMag)
            Dim previousValue As FournMag = Me._FournMag.Entity
            ' Runs for a different target or an unassigned reference, so the first assignment,
            ' even of Nothing, locks the idMag setter.
            If ((Object.Equals(previousValue, value) = false) _
                        OrElse (Me._FournMag.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._FournMag.Entity = Nothing
                    previousValue.LivraisonRetours.Remove(Me)
                End If
                Me._FournMag.Entity = value
                If (Not (value) Is Nothing) Then
                    value.LivraisonRetours.Add(Me)
                    Me._idMag = value.id
                Else
                    ' idMag is a non-nullable Integer, so clearing FournMag stores 0.
                    Me._idMag = Nothing
                End If
                Me.SendPropertyChanged("FournMag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The separate association name FournMag_LivraisonRetour1 keeps this link apart from the first
    ''' one on the same parent type. It is keyed by idFourn and listed in LivraisonRetours1.
    ''' </summary>
    <Association(Name:="FournMag_LivraisonRetour1", Storage:="_FournMag1", ThisKey:="idFourn", OtherKey:="id", IsForeignKey:=true)>
    Public Property FournMag1 As FournMag
        Get
            Return Me._FournMag1.Entity
        End Get
        Set(ByVal value As FournMag)
            Dim previousValue As FournMag = Me._FournMag1.Entity
            If ((Object.Equals(previousValue, value) = false) _
                        OrElse (Me._FournMag1.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                ' Same clear-then-remove order as the other reference setters, against the
                ' parent's LivraisonRetours1 collection.
                If (Not (previousValue) Is Nothing) Then
                    Me._FournMag1.Entity = Nothing
                    previousValue.LivraisonRetours1.Remove(Me)
                End If
                Me._FournMag1.Entity = value
                If (Not (value) Is Nothing) Then
                    value.LivraisonRetours1.Add(Me)
                    ' Wraps the parent's id in a Nullable; a FournMag1 whose id is 12 leaves
                    ' idFourn with HasValue True and Value 12.
                    Me._idFourn = New Nullable(Of Integer)(value.id)
                Else
                    ' Clearing leaves idFourn with no value, which maps to NULL, unlike idMag,
                    ' which falls to 0.
                    Me._idFourn = New Nullable(Of Integer)()
                End If
                Me.SendPropertyChanged("FournMag1")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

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
    ''' The EntitySet calls this when a LigneLivr is added. This object raises PropertyChanging,
    ''' then the row's LivraisonRetour property is pointed here.
    ''' </summary>
    Private Sub attach_LigneLivrs(ByVal entity As LigneLivr)
        Me.SendPropertyChanging()
        entity.LivraisonRetour = Me
    End Sub

    ''' <summary>
    ''' Called as a LigneLivr leaves the set; its LivraisonRetour property is set to Nothing.
    ''' </summary>
    Private Sub detach_LigneLivrs(ByVal entity As LigneLivr)
        Me.SendPropertyChanging()
        entity.LivraisonRetour = Nothing
    End Sub
End Class
