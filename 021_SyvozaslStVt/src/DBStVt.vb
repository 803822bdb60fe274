' Maps the dbo.Poste and dbo.Message tables to LINQ to SQL entity classes, one row per instance.
' Every mapped setter raises PropertyChanging before it stores a new value and PropertyChanged
' after it, so the DataContext change tracker sees each edit. The Poste_Message association joins
' Message.idPosteDest to Poste.id. Poste keeps its messages in an EntitySet, and each Message
' points back through an EntityRef. Both sides keep each other in step: adding to or removing from
' Poste.Message fires attach_Message or detach_Message, which set Message.Poste. That setter moves
' the message between sets and copies the key into idPosteDest.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table(Name:="dbo.Poste")> _
Public Class Poste
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' A single shared instance with an empty property name is reused for every changing
    ''' notification, so a PropertyChanging handler cannot tell which property is about to change.
    ''' </summary>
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
    ''' <summary>
    ''' Holds the messages whose idPosteDest equals this poste's id; it is created once in the
    ''' constructor and never replaced.
    ''' </summary>
    Private _Message As EntitySet(Of Message)

    Public Sub New()
        ' The two callbacks run whenever a message enters or leaves the set, so the message's own
        ' Poste reference is fixed up from this side too.
        Me._Message = New EntitySet(Of Message)(AddressOf Me.attach_Message, AddressOf Me.detach_Message)
    End Sub

    ''' <summary>
    ''' The database generates the identity value, and AutoSync.OnInsert reads it back into _id
    ''' after an insert is submitted.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' Setters notify only on a real change, and they raise the changing event before the
            ' field is overwritten so the change tracker can keep the original value first;
            ' assigning the same value again leaves the entity unmodified.
            If ((Me._id = value) = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull False makes LINQ to SQL reject Nothing for this NOT NULL column; the shared
    ''' String.Equals used by the setter accepts Nothing on either side without throwing.
    ''' </summary>
    <Column(Storage:="_description", DbType:="VarChar(36) NOT NULL", CanBeNull:=False)> _
    Public Property description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._description, value) = False) Then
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
            If ((Me._assigned = value) = False) Then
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
            If ((Me._distant = value) = False) Then
                Me.SendPropertyChanging()
                Me._distant = value
                Me.SendPropertyChanged("distant")
            End If
        End Set
    End Property

    <Column(Storage:="_options", DbType:="Int NOT NULL")> _
    Public Property options() As Integer
        Get
            Return Me._options
        End Get
        Set(ByVal value As Integer)
            If ((Me._options = value) = False) Then
                Me.SendPropertyChanging()
                Me._options = value
                Me.SendPropertyChanged("options")
            End If
        End Set
    End Property

    <Column(Storage:="_idMag", DbType:="Int")> _
    Public Property idMag() As System.Nullable(Of Integer)
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable Equals treats two empty values as equal and an empty value as unequal to
            ' any number, so going from Nothing to 5 or from 5 to Nothing counts as a change.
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
            If (String.Equals(Me._version, value) = False) Then
                Me.SendPropertyChanging()
                Me._version = value
                Me.SendPropertyChanged("version")
            End If
        End Set
    End Property

    <Column(Storage:="_reqVersion", DbType:="VarChar(10)")> _
    Public Property reqVersion() As String
        Get
            Return _reqVersion
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._reqVersion, value) = False) Then
                Me.SendPropertyChanging()
                Me._reqVersion = value
                Me.SendPropertyChanged("reqVersion")
            End If
        End Set
    End Property

    <Column(Storage:="_modeMAJ", DbType:="Int")> _
    Public Property modeMAJ() As System.Nullable(Of Integer)
        Get
            Return Me._modeMAJ
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._modeMAJ.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._modeMAJ = value
                Me.SendPropertyChanged("modeMAJ")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The parent side of the link: this poste's id is matched against Message.idPosteDest.
    ''' </summary>
    <Association(Name:="Poste_Message", Storage:="_Message", ThisKey:="id", OtherKey:="idPosteDest")> _
    Public Property Message() As EntitySet(Of Message)
        Get
            Return Me._Message
        End Get
        Set(ByVal value As EntitySet(Of Message))
            ' Assign copies the given messages into the existing set instead of swapping the
            ' instance, so the attach and detach callbacks stay wired.
            Me._Message.Assign(value)
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the hidden field Visual Basic generates for the event; it is
        ' Nothing while no handler is attached.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    ''' <summary>
    ''' Called by the EntitySet after a message is added to it; it points the message back at this
    ''' poste, and that also sets its idPosteDest.
    ''' </summary>
    Private Sub attach_Message(ByVal entity As Message)
        Me.SendPropertyChanging()
        entity.Poste = Me
    End Sub

    ''' <summary>
    ''' Called after a message is removed from the set; clearing its Poste resets idPosteDest to 0,
    ''' and because of DeleteOnNull it also marks the message for deletion on submit.
    ''' </summary>
    Private Sub detach_Message(ByVal entity As Message)
        Me.SendPropertyChanging()
        entity.Poste = Nothing
    End Sub

End Class

<Table(Name:="dbo.Message")> _
Public Class Message
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Shared empty-name arguments, reused as in Poste.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    Private _id As Integer
    Private _dateMsg As Date
    Private _idPosteDest As Integer
    Private _idPosteSend As Integer
    Private _idPrevMessage As System.Nullable(Of Integer)
    Private _title As String
    Private _message As String
    Private _lu As Boolean
    Private _type As System.Nullable(Of Integer)
    Private _mustPrint As Boolean
    Private _Poste As EntityRef(Of Poste)

    Public Sub New()

        ' Starts with an empty reference that has nothing loaded or assigned, which keeps
        ' idPosteDest freely writable until a Poste is set.
        Me._Poste = CType(Nothing, EntityRef(Of Poste))
    End Sub

    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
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

    ''' <summary>
    ''' SmallDateTime keeps only minute precision, so seconds held in _dateMsg are not kept once the
    ''' row is stored.
    ''' </summary>
    <Column(Storage:="_dateMsg", DbType:="SmallDateTime NOT NULL")> _
    Public Property dateMsg() As Date
        Get
            Return Me._dateMsg
        End Get
        Set(ByVal value As Date)
            ' Comparison operators associate left to right, so this reads as (_dateMsg = value) =
            ' False, like the other setters.
            If (Me._dateMsg = value = False) Then
                Me.SendPropertyChanging()
                Me._dateMsg = value
                Me.SendPropertyChanged("dateMsg")
            End If
        End Set
    End Property

    <Column(Storage:="_idPosteDest", DbType:="Int NOT NULL")> _
    Public Property idPosteDest() As Integer
        Get
            Return Me._idPosteDest
        End Get
        Set(ByVal value As Integer)
            If ((Me._idPosteDest = value) = False) Then
                ' Once the Poste reference is loaded or assigned, the key can no longer be set
                ' directly; a different recipient has to be chosen by assigning Poste, which
                ' updates this key itself.
                If Me._Poste.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idPosteDest = value
                Me.SendPropertyChanged("idPosteDest")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike idPosteDest, this key has no association here, so nothing checks it against a Poste.
    ''' </summary>
    <Column(Storage:="_idPosteSend", DbType:="Int NOT NULL")> _
    Public Property idPosteSend() As Integer
        Get
            Return Me._idPosteSend
        End Get
        Set(ByVal value As Integer)
            If ((Me._idPosteSend = value) = False) Then
                Me.SendPropertyChanging()
                Me._idPosteSend = value
                Me.SendPropertyChanged("idPosteSend")
            End If
        End Set
    End Property

    <Column(Storage:="_idPrevMessage", DbType:="Int")> _
    Public Property idPrevMessage() As System.Nullable(Of Integer)
        Get
            Return Me._idPrevMessage
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._idPrevMessage.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._idPrevMessage = value
                Me.SendPropertyChanged("idPrevMessage")
            End If
        End Set
    End Property

    <Column(Storage:="_title", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property title() As String
        Get
            Return Me._title
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._title, value) = False) Then
                Me.SendPropertyChanging()
                Me._title = value
                Me.SendPropertyChanged("title")
            End If
        End Set
    End Property

    <Column(Storage:="_message", DbType:="VarChar(1024)")> _
    Public Property message() As String
        Get
            Return Me._message
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._message, value) = False) Then
                Me.SendPropertyChanging()
                Me._message = value
                Me.SendPropertyChanged("message")
            End If
        End Set
    End Property

    <Column(Storage:="_lu", DbType:="Bit NOT NULL")> _
    Public Property lu() As Boolean
        Get
            Return Me._lu
        End Get
        Set(ByVal value As Boolean)
            If ((Me._lu = value) = False) Then
                Me.SendPropertyChanging()
                Me._lu = value
                Me.SendPropertyChanged("lu")
            End If
        End Set
    End Property

    <Column(Storage:="_type", DbType:="Int")> _
    Public Property type() As System.Nullable(Of Integer)
        Get
            Return Me._type
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._type.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._type = value
                Me.SendPropertyChanged("type")
            End If
        End Set
    End Property

    <Column(Storage:="_mustPrint", DbType:="Bit NOT NULL")> _
    Public Property mustPrint() As Boolean
        Get
            Return Me._mustPrint
        End Get
        Set(ByVal value As Boolean)
            If ((Me._mustPrint = value) = False) Then
                Me.SendPropertyChanging()
                Me._mustPrint = value
                Me.SendPropertyChanged("mustPrint")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The child side of Poste_Message. DeleteOnNull means that setting Poste to Nothing schedules
    ''' this message for deletion when changes are submitted, not just an unlinked row.
    ''' </summary>
    <Association(Name:="Poste_Message", Storage:="_Poste", ThisKey:="idPosteDest", OtherKey:="id", IsForeignKey:=True, DeleteOnNull:=True, DeleteRule:="CASCADE")> _
    Public Property Poste() As Poste
        Get
            Return Me._Poste.Entity
        End Get
        Set(ByVal value As Poste)
            Dim previousValue As Poste = Me._Poste.Entity
            ' The setter runs even for an equal value while nothing is loaded or assigned yet, so
            ' a first assignment of Nothing still records an assigned value.
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Poste.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                ' The reference is cleared before Remove so that the nested call back through
                ' detach_Message sees Nothing equal to Nothing and does no more work.
                If (Not (previousValue) Is Nothing) Then
                    Me._Poste.Entity = Nothing
                    previousValue.Message.Remove(Me)
                End If
                ' The reference is stored before Add, so when attach_Message calls back into this
                ' setter, the previous value already equals the new one and the recursion stops
                ' there.
                Me._Poste.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Message.Add(Me)
                    ' The key is written to the field directly, so no notification for idPosteDest
                    ' is raised and its setter's foreign-key check is skipped.
                    Me._idPosteDest = value.id
                Else
                    ' With no poste, the key falls back to 0, the default Integer.
                    Me._idPosteDest = CType(Nothing, Integer)
                End If
                Me.SendPropertyChanged("Poste")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
