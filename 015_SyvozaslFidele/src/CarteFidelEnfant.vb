' Maps a row of dbo.CarteFidelEnfant for LINQ to SQL, with a many-to-one link to CarteFidel
' through idFidel = CarteFidel.id. Scalar setters follow the usual compare, notify-changing,
' write, notify-changed pattern. The foreign key and the EntityRef are kept in step: once the
' reference is loaded or assigned, idFidel can only change through the CarteFidel property. That
' property also keeps the parent's CarteFidelEnfant collection in sync on both the old and the new
' parent.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
Imports System.Data.Linq

<Table(Name:="dbo.CarteFidelEnfant")> _
Public Class CarteFidelEnfant
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _Id As Integer
    Private _idFidel As Integer
    Private _genre As Integer
    Private _prenom As String
    Private _dateNaissance As String
    Private _lienParente As Integer
    ''' <summary>
    ''' Holds the parent card. It loads only when first read, or is set through the CarteFidel
    ''' property; its HasLoadedOrAssignedValue flag decides whether idFidel may still be set
    ''' directly.
    ''' </summary>
    Private _CarteFidel As EntityRef(Of CarteFidel) = New EntityRef(Of CarteFidel)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Identity key generated by the database and written back into _Id after insert by
    ''' AutoSync.OnInsert.
    ''' </summary>
    <Column(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set
            If ((Me._Id = Value) _
                              = False) Then
                Me.SendPropertyChanging()
                Me._Id = Value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property

    <Column(Storage:="_idFidel", DbType:="Int NOT NULL")> _
    Public Property idFidel() As Integer
        Get
            Return Me._idFidel
        End Get
        Set
            If ((Me._idFidel = Value) _
                                = False) Then
                ' Once the parent object is known, changing the key alone would leave the
                ' reference and the key pointing at different cards, so this throws. Assign
                ' CarteFidel instead, which updates _idFidel itself.
                If Me._CarteFidel.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idFidel = Value
                Me.SendPropertyChanged("idFidel")
            End If
        End Set
    End Property

    <Column(Storage:="_genre", DbType:="Int NOT NULL")> _
    Public Property genre() As Integer
        Get
            Return Me._genre
        End Get
        Set
            If ((Me._genre = Value) _
                                = False) Then
                Me.SendPropertyChanging()
                Me._genre = Value
                Me.SendPropertyChanged("genre")
            End If
        End Set
    End Property

    <Column(Storage:="_prenom", DbType:="NVarChar(50) NOT NULL", CanBeNull:=False)>
    Public Property prenom() As String
        Get
            Return Me._prenom
        End Get
        Set
            If (String.Equals(Me._prenom, Value) = False) Then
                Me.SendPropertyChanging()
                Me._prenom = value
                Me.SendPropertyChanged("prenom")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The birth date is stored as free text of at most 10 characters; the setter does not parse or
    ''' check its format.
    ''' </summary>
    <Column(Storage:="_dateNaissance", DbType:="NVarChar(10) NOT NULL", CanBeNull:=False)>
    Public Property dateNaissance() As String
        Get
            Return Me._dateNaissance
        End Get
        Set
            If (String.Equals(Me._dateNaissance, Value) = False) Then
                Me.SendPropertyChanging()
                Me._dateNaissance = value
                Me.SendPropertyChanged("dateNaissance")
            End If
        End Set
    End Property

    <Column(Storage:="_lienParente", DbType:="Int NOT NULL")> _
    Public Property lienParente() As Integer
        Get
            Return Me._lienParente
        End Get
        Set
            If ((Me._lienParente = Value) _
                                = False) Then
                Me.SendPropertyChanging()
                Me._lienParente = Value
                Me.SendPropertyChanged("lienParente")
            End If
        End Set
    End Property

    <Association(Name:="CarteFidel_CarteFidelEnfant", Storage:="_CarteFidel", ThisKey:="idFidel", OtherKey:="id", IsForeignKey:=True)> _
    Public Property CarteFidel() As CarteFidel
        Get
            Return Me._CarteFidel.Entity
        End Get
        Set
            Dim previousValue As CarteFidel = Me._CarteFidel.Entity
            ' The second condition means even assigning the same card is processed while the
            ' reference has never been loaded or assigned. This records the reference and syncs
            ' the key and the collection.
            If ((Object.Equals(previousValue, Value) = False) _
                        OrElse (Me._CarteFidel.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                ' The old link is cleared before removing this child from the old parent's
                ' collection, so anything reacting to that Remove already sees no parent here.
                If (Not (previousValue) Is Nothing) Then
                    Me._CarteFidel.Entity = Nothing
                    previousValue.CarteFidelEnfant.Remove(Me)
                End If
                Me._CarteFidel.Entity = Value
                If (Not (Value) Is Nothing) Then
                    Value.CarteFidelEnfant.Add(Me)
                    ' The key is written to the field directly rather than through idFidel, whose
                    ' setter would now throw because the reference has just been assigned.
                    Me._idFidel = Value.id
                Else
                    ' Detaching leaves key 0, not NULL, since the column is Int NOT NULL.
                    Me._idFidel = 0
                End If
                Me.SendPropertyChanged("CarteFidel")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised with the shared empty-name arguments before any field changes.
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
