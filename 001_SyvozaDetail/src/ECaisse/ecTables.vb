' Defines LINQ to SQL entity classes for three tables: clock events (Pointeuse), till closings
' (CaisseCloture) and workstations (Poste). Every mapped property follows one pattern: the setter
' compares the new value with the stored one, raises PropertyChanging, writes the field, then
' raises PropertyChanged with the property name, so a DataContext tracking these objects only sees
' real edits. Pointeuse also holds a foreign-key link to Vendeur through an EntityRef, and its
' setters keep idVendeur, the reference and the Vendeur's Pointeuses collection consistent. Once
' that reference is loaded or assigned, change the link through Vendeur, not idVendeur.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

Namespace ECaisse
''' <summary>
''' Maps dbo.Pointeuse rows; each row points to one Vendeur through idVendeur, which is also
''' reachable as an object through the Vendeur property.
''' </summary>
<Table(Name:="dbo.Pointeuse")>
Public Class Pointeuse
    Implements INotifyPropertyChanged, INotifyPropertyChanging

    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging raise,
    ''' so no arguments object is allocated per change, but listeners cannot tell from it which
    ''' property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    Private _id As Integer
    Private _idVendeur As Integer
    Private _evtType As Integer
    Private _evtDate As Date
    Private _evt As String
    Private _evtMag As Integer
    ''' <summary>
    ''' Holds the associated Vendeur once the context loads it or the Vendeur setter assigns it;
    ''' HasLoadedOrAssignedValue on this field drives both the idVendeur guard and the Vendeur
    ''' setter's entry test.
    ''' </summary>
    Private _Vendeur As EntityRef(Of Vendeur)

    Public Sub New()
        ' Resets to the empty default EntityRef, so HasLoadedOrAssignedValue starts False and
        ' idVendeur can be set freely until a Vendeur is attached.
        Me._Vendeur = CType(Nothing, EntityRef(Of Vendeur))
    End Sub

    ''' <summary>
    ''' Identity column: AutoSync.OnInsert makes LINQ to SQL read the generated value back after the
    ''' insert is submitted, so a new Pointeuse shows 0 here until then.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' Skipping equal values keeps the entity from being reported as changed when the same
            ' id is assigned again.
            If (Me._id <> value) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idVendeur", DbType:="Int NOT NULL")> _
    Public Property idVendeur() As Integer
        Get
            Return Me._idVendeur
        End Get
        Set(ByVal value As Integer)
            If (Me._idVendeur <> value) Then
                ' After the Vendeur reference is loaded or assigned, changing the raw key would
                ' leave it out of step with that object, so this throws instead; assign the
                ' Vendeur property to move the row to another seller.
                If Me._Vendeur.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If


                Me.SendPropertyChanging()
                Me._idVendeur = value
                Me.SendPropertyChanged("idVendeur")
            End If
        End Set
    End Property

    <Column(Storage:="_evtType", DbType:="Int NOT NULL")> _
    Public Property evtType() As Integer
        Get
            Return Me._evtType
        End Get
        Set(ByVal value As Integer)
            If (Me._evtType <> value) Then
                Me.SendPropertyChanging()
                Me._evtType = value
                Me.SendPropertyChanged("evtType")
            End If
        End Set
    End Property

    <Column(Storage:="_evtDate", DbType:="DateTime NOT NULL")> _
    Public Property evtDate() As Date
        Get
            Return Me._evtDate
        End Get
        Set(ByVal value As Date)
            If (Me._evtDate <> value) Then
                Me.SendPropertyChanging()
                Me._evtDate = value
                Me.SendPropertyChanged("evtDate")
            End If
        End Set
    End Property

    <Column(Storage:="_evt", DbType:="VarChar(255)")> _
    Public Property evt() As String
        Get
            Return Me._evt
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side: Nothing against Nothing
            ' counts as equal, but Nothing against an empty string counts as a change.
            If String.Equals(Me._evt, value) = False Then
                Me.SendPropertyChanging()
                Me._evt = value
                Me.SendPropertyChanged("evt")
            End If
        End Set
    End Property

    <Column(Storage:="_evtMag", DbType:="Int NOT NULL")> _
    Public Property evtMag() As Integer
        Get
            Return Me._evtMag
        End Get
        Set(ByVal value As Integer)
            If (Me._evtMag <> value) Then
                Me.SendPropertyChanging()
                Me._evtMag = value
                Me.SendPropertyChanged("evtMag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links idVendeur on this row to Vendeur.id; IsForeignKey marks this class as the side that
    ''' stores the key.
    ''' </summary>
    <Association(Name:="Vendeur_Pointeuse", Storage:="_Vendeur", ThisKey:="idVendeur", OtherKey:="id", IsForeignKey:=True)>
    Public Property Vendeur() As Vendeur
        Get
            Return Me._Vendeur.Entity
        End Get
        Set(ByVal value As Vendeur)
            Dim previousValue As Vendeur = Me._Vendeur.Entity
            ' The second test lets the first assignment go through even when it equals the current
            ' entity, for example assigning Nothing to a never-loaded reference still runs the
            ' body, which sets idVendeur to 0 and raises both events.
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Vendeur.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                ' The reference is cleared before the old Vendeur's collection is updated, so on
                ' this side the link is already broken when that collection removes the row.
                If (Not (previousValue) Is Nothing) Then
                    Me._Vendeur.Entity = Nothing
                    previousValue.Pointeuses.Remove(Me)
                End If

                Me._Vendeur.Entity = value
                If (Not (value) Is Nothing) Then
                    ' Joins the new Vendeur's collection and copies its key straight into the
                    ' field, bypassing the idVendeur setter, which would now throw; assigning a
                    ' Vendeur whose id is 7 leaves idVendeur at 7.
                    value.Pointeuses.Add(Me)
                    Me._idVendeur = value.id
                Else

                    ' Nothing converted to Integer is 0, so detaching the Vendeur leaves idVendeur
                    ' at 0 rather than empty, because the column is NOT NULL.
                    Me._idVendeur = CType(Nothing, Integer)
                End If

                ' Only "Vendeur" is announced; the idVendeur change made above raises no separate
                ' PropertyChanged.
                Me.SendPropertyChanged("Vendeur")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Called before every field write so a tracker can capture the object's state while it still
    ''' holds the old value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the backing delegate VB generates for the event; it is Nothing
        ' while no handler is attached, and then nothing is raised.
        If Not PropertyChangingEvent Is Nothing Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the changing notification, this builds fresh arguments carrying the exact property
    ''' name.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not PropertyChangedEvent Is Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Maps dbo.CaisseCloture: one closing record per idCaisse, with cheque, card, cash and currency
''' amounts that may each be left empty.
''' </summary>
<Table(Name:="dbo.CaisseCloture")>
Public Class CaisseCloture
    Implements INotifyPropertyChanged, INotifyPropertyChanging

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    Private _idCaisse As Integer
    ''' <summary>
    ''' Nullable fields map nullable columns; Nothing here is stored as SQL NULL, which differs from
    ''' zero.
    ''' </summary>
    Private _nbrCheque As Integer?
    Private _totalCheque As Decimal?
    Private _listeCB As String
    Private _totalCB As Decimal?
    Private _espBillets As Decimal?
    Private _espPieces As Decimal?
    Private _listeDevises As String
    Private _totalDevises As Decimal?
    Private _isValidated As Boolean

    ''' <summary>
    ''' The key is not database-generated, so the caller must set idCaisse before inserting, and two
    ''' records with the same idCaisse collide at submit.
    ''' </summary>
    <Column(Storage:="_idCaisse", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idCaisse() As Integer
        Get
            Return Me._idCaisse
        End Get
        Set(ByVal value As Integer)
            If (Me._idCaisse <> value) Then
                Me.SendPropertyChanging()
                Me._idCaisse = value
                Me.SendPropertyChanged("idCaisse")
            End If
        End Set
    End Property

    <Column(Storage:="_nbrCheque", DbType:="Int")> _
    Public Property nbrCheque() As Integer?
        Get
            Return Me._nbrCheque
        End Get
        Set(ByVal value As Integer?)
            ' Nullable Equals treats two Nothing values as equal but Nothing against 0 as
            ' different, so setting 0 on a null count still raises both events.
            If (Me._nbrCheque.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._nbrCheque = value
                Me.SendPropertyChanged("nbrCheque")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amounts map to Decimal(19,2) columns, which hold two decimal places.
    ''' </summary>
    <Column(Storage:="_totalCheque", DbType:="Decimal(19,2)")> _
    Public Property totalCheque() As Decimal?
        Get
            Return Me._totalCheque
        End Get
        Set(ByVal value As Decimal?)
            If (Me._totalCheque.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._totalCheque = value
                Me.SendPropertyChanged("totalCheque")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter does not check length; the 200-character limit of the column is only met when the
    ''' database receives the value.
    ''' </summary>
    <Column(Storage:="_listeCB", DbType:="VarChar(200)")> _
    Public Property listeCB() As String
        Get
            Return Me._listeCB
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._listeCB, value) = False Then
                Me.SendPropertyChanging()
                Me._listeCB = value
                Me.SendPropertyChanged("listeCB")
            End If
        End Set
    End Property

    <Column(Storage:="_totalCB", DbType:="Decimal(19,2)")> _
    Public Property totalCB() As Decimal?
        Get
            Return Me._totalCB
        End Get
        Set(ByVal value As Decimal?)
            If (Me._totalCB.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._totalCB = value
                Me.SendPropertyChanged("totalCB")
            End If
        End Set
    End Property

    <Column(Storage:="_espBillets", DbType:="Decimal(19,2)")> _
    Public Property espBillets() As Decimal?
        Get
            Return Me._espBillets
        End Get
        Set(ByVal value As Decimal?)
            If (Me._espBillets.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._espBillets = value
                Me.SendPropertyChanged("espBillets")
            End If
        End Set
    End Property

    <Column(Storage:="_espPieces", DbType:="Decimal(19,2)")> _
    Public Property espPieces() As Decimal?
        Get
            Return Me._espPieces
        End Get
        Set(ByVal value As Decimal?)
            If (Me._espPieces.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._espPieces = value
                Me.SendPropertyChanged("espPieces")
            End If
        End Set
    End Property

    <Column(Storage:="_listeDevises", DbType:="VarChar(200)")> _
    Public Property listeDevises() As String
        Get
            Return Me._listeDevises
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._listeDevises, value) = False Then
                Me.SendPropertyChanging()
                Me._listeDevises = value
                Me.SendPropertyChanged("listeDevises")
            End If
        End Set
    End Property

    <Column(Storage:="_totalDevises", DbType:="Decimal(19,2)")> _
    Public Property totalDevises() As Decimal?
        Get
            Return Me._totalDevises
        End Get
        Set(ByVal value As Decimal?)
            If (Me._totalDevises.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._totalDevises = value
                Me.SendPropertyChanged("totalDevises")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Non-null bit column; a new closing starts with isValidated False until it is set.
    ''' </summary>
    <Column(Storage:="_isValidated", DbType:="Bit NOT NULL")> _
    Public Property isValidated() As Boolean
        Get
            Return Me._isValidated
        End Get
        Set(ByVal value As Boolean)
            If (Me._isValidated <> value) Then
                Me.SendPropertyChanging()
                Me._isValidated = value
                Me.SendPropertyChanged("isValidated")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Same notification pattern as in Pointeuse, raised before each field write only when a
    ''' handler is attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If Not PropertyChangingEvent Is Nothing Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Sent after the field is written, with the property's own name.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not PropertyChangedEvent Is Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Maps dbo.Poste rows, keyed by an identity id, mixing required flags with nullable store, update
''' and timing columns.
''' </summary>
<Table(Name:="dbo.Poste")>
Public Class Poste
    Implements INotifyPropertyChanged, INotifyPropertyChanging

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    Private _id As Integer
    Private _description As String
    Private _assigned As Boolean
    Private _distant As Boolean
    Private _options As Integer
    Private _idMag As Integer?
    Private _version As String
    Private _reqVersion As String
    Private _modeMAJ As Integer?
    Private _lastExecution As Date?
    Private _isClosed As Boolean

    ''' <summary>
    ''' Generated by the database and read back on insert, like Pointeuse.id; new objects show 0
    ''' until submitted.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            If (Me._id <> value) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column is NOT NULL and CanBeNull is False, so a Poste needs a description before it is
    ''' submitted; the setter itself accepts Nothing.
    ''' </summary>
    <Column(Storage:="_description", DbType:="VarChar(36) NOT NULL", CanBeNull:=False)> _
    Public Property description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._description, value) = False Then
                Me.SendPropertyChanging()
                Me._description = value
                Me.SendPropertyChanged("description")
            End If
        End Set
    End Property

    <Column(Storage:="_assigned", DbType:="Bit NOT NULL")> _
    Public Property assigned() As Boolean
        Get
            Return Me._assigned
        End Get
        Set(ByVal value As Boolean)
            If (Me._assigned <> value) Then
                Me.SendPropertyChanging()
                Me._assigned = value
                Me.SendPropertyChanged("assigned")
            End If
        End Set
    End Property

    <Column(Storage:="_distant", DbType:="Bit NOT NULL")> _
    Public Property distant() As Boolean
        Get
            Return Me._distant
        End Get
        Set(ByVal value As Boolean)
            If (Me._distant <> value) Then
                Me.SendPropertyChanging()
                Me._distant = value
                Me.SendPropertyChanged("distant")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain required integer; the class gives its values no meaning, so any interpretation lives
    ''' in the code that reads it.
    ''' </summary>
    <Column(Storage:="_options", DbType:="Int NOT NULL")> _
    Public Property options() As Integer
        Get
            Return Me._options
        End Get
        Set(ByVal value As Integer)
            If (Me._options <> value) Then
                Me.SendPropertyChanging()
                Me._options = value
                Me.SendPropertyChanged("options")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable with no association declared, so no related object is loaded or kept in step with
    ''' this value.
    ''' </summary>
    <Column(Storage:="_idMag", DbType:="Int")> _
    Public Property idMag() As Integer?
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer?)
            If (Me._idMag.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    <Column(Storage:="_version", DbType:="VarChar(10)")> _
    Public Property version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            ' Strings are compared ordinally here, so a change of letter case alone counts as a
            ' change.
            If String.Equals(Me._version, value) = False Then
                Me.SendPropertyChanging()
                Me._version = value
                Me.SendPropertyChanged("version")
            End If
        End Set
    End Property

    <Column(Storage:="_reqVersion", DbType:="VarChar(10)")> _
    Public Property reqVersion() As String
        Get
            Return Me._reqVersion
        End Get
        Set(ByVal value As String)
            ' reqVersion and version are separate VarChar(10) columns; nothing in this class
            ' compares one with the other.
            If String.Equals(Me._reqVersion, value) = False Then
                Me.SendPropertyChanging()
                Me._reqVersion = value
                Me.SendPropertyChanged("reqVersion")
            End If
        End Set
    End Property

    <Column(Storage:="_modeMAJ", DbType:="Int")> _
    Public Property modeMAJ() As Integer?
        Get
            Return Me._modeMAJ
        End Get
        Set(ByVal value As Integer?)
            If (Me._modeMAJ.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._modeMAJ = value
                Me.SendPropertyChanged("modeMAJ")
            End If
        End Set
    End Property

    ''' <summary>
    ''' SmallDateTime keeps only minutes and has a narrower range than Date, so seconds are rounded
    ''' by the server and values outside its range fail at submit.
    ''' </summary>
    <Column(Storage:="_lastExecution", DbType:="SmallDateTime")> _
    Public Property lastExecution() As Date?
        Get
            Return Me._lastExecution
        End Get
        Set(ByVal value As Date?)
            ' Equality here compares full Date values, so a time that differs only in seconds
            ' counts as a change even if the column would store the same minute.
            If (Me._lastExecution.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._lastExecution = value
                Me.SendPropertyChanged("lastExecution")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Required bit column; a new Poste starts with isClosed False.
    ''' </summary>
    <Column(Storage:="_isClosed", DbType:="Bit NOT NULL")> _
    Public Property isClosed() As Boolean
        Get
            Return Me._isClosed
        End Get
        Set(ByVal value As Boolean)
            If (Me._isClosed <> value) Then
                Me.SendPropertyChanging()
                Me._isClosed = value
                Me.SendPropertyChanged("isClosed")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Same pattern as the other entities: the shared empty-name arguments are sent before any
    ''' field write, only when handlers exist.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If Not PropertyChangingEvent Is Nothing Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each call allocates new arguments naming the changed property.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not PropertyChangedEvent Is Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub


End Class
End Namespace
