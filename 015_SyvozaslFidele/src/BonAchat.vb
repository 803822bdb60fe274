' Maps one row of the dbo.BonAchat table to an object for LINQ to SQL. The Column attributes tie
' each property to a private backing field and a SQL type. Each setter follows the same sequence:
' compare with the stored value, raise PropertyChanging, write the field, then raise
' PropertyChanged with the property name. The class keeps no other state, and no setter validates
' its value, so ranges and required values are left to the database and the callers.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="dbo.BonAchat")> _
Public Class BonAchat

    Implements INotifyPropertyChanging, INotifyPropertyChanged
    ''' <summary>
    ''' One shared instance with an empty property name is reused by every setter. PropertyChanging
    ''' therefore never says which property is about to change; only PropertyChanged carries the
    ''' name.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    ''' <summary>
    ''' Because every Column attribute names one of these fields in Storage, LINQ to SQL fills them
    ''' directly when it loads a row. Loading therefore goes around the setters and raises no change
    ''' events.
    ''' </summary>
    Private _Id As Integer
    Private _codeBon As String
    Private _idFidelite As System.Nullable(Of Integer)
    Private _label As String
    Private _montant As Decimal
    Private _pourcent As Decimal
    Private _dateCreation As Date
    Private _dateExpiration As Date?
    Private _montantMin As Decimal

    Private _isUtilise As Boolean
    Private _idTicket As System.Nullable(Of Integer)
    Private _dateDebut As Date?
    Private _idMagCreation As System.Nullable(Of Integer)


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Identity primary key generated by SQL Server. With AutoSync.OnInsert, the new value is read
    ''' back into _Id after the insert, so code should not assign it before saving.
    ''' </summary>
    <Column(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set
            ' Assigning the value already held returns without raising either event, so a no-op
            ' assignment produces no notifications.
            If ((Me._Id = Value) = False) Then
                Me.SendPropertyChanging()
                Me._Id = Value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property

    <Column(Storage:="_codeBon", DbType:="VarChar(15)")> _
    Public Property codeBon() As String
        Get
            Return Me._codeBon
        End Get
        Set
            ' The shared String.Equals accepts Nothing on either side, so replacing Nothing with
            ' Nothing is treated as no change. The comparison is ordinal, so "abc" to "ABC" counts
            ' as a change.
            If (String.Equals(Me._codeBon, Value) = False) Then
                Me.SendPropertyChanging()
                Me._codeBon = value
                Me.SendPropertyChanged("codeBon")
            End If
        End Set
    End Property

    <Column(Storage:="_idFidelite", DbType:="Int")> _
    Public Property idFidelite() As System.Nullable(Of Integer)
        Get
            Return Me._idFidelite
        End Get
        Set
            ' Calling Equals on a Nullable that has no value does not throw, and Nothing equals
            ' Nothing here. Clearing an already empty idFidelite therefore raises nothing.
            If (value.Equals(Me._idFidelite) = False) Then
                Me.SendPropertyChanging()
                Me._idFidelite = value
                Me.SendPropertyChanged("idFidelite")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull:=False marks the column as non-nullable for the mapping only; the setter itself
    ''' accepts Nothing.
    ''' </summary>
    <Column(Storage:="_label", DbType:="VarChar(250) NOT NULL", CanBeNull:=False)> _
    Public Property label() As String
        Get
            Return Me._label
        End Get
        Set
            If (String.Equals(Me._label, Value) = False) Then
                Me.SendPropertyChanging()
                Me._label = value
                Me.SendPropertyChanged("label")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column keeps two decimals. SQL Server rounds extra digits on storage, so 12.345 is saved
    ''' as 12.35, while this object still holds 12.345 until it is reloaded.
    ''' </summary>
    <Column(Storage:="_montant", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property montant() As Decimal
        Get
            Return Me._montant
        End Get
        Set
            If ((Me._montant = Value) = False) Then
                Me.SendPropertyChanging()
                Me._montant = Value
                Me.SendPropertyChanged("montant")
            End If
        End Set
    End Property
    <Column(Storage:="_pourcent", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pourcent() As Decimal
        Get
            Return Me._pourcent
        End Get
        Set
            If ((Me._pourcent = Value) = False) Then
                Me.SendPropertyChanging()
                Me._pourcent = Value
                Me.SendPropertyChanged("pourcent")
            End If
        End Set
    End Property

    ''' <summary>
    ''' SmallDateTime stores minutes only and covers 1900-01-01 to 2079-06-06. An unassigned Date
    ''' (0001-01-01) is outside that range, so this value must be set before the row is inserted.
    ''' </summary>
    <Column(Storage:="_dateCreation", DbType:="SmallDateTime NOT NULL")> _
    Public Property dateCreation() As Date
        Get
            Return Me._dateCreation
        End Get
        Set
            If ((Me._dateCreation = Value) = False) Then
                Me.SendPropertyChanging()
                Me._dateCreation = Value
                Me.SendPropertyChanged("dateCreation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing is stored as SQL NULL. The Equals guard below works for both empty and filled dates.
    ''' </summary>
    <Column(Storage:="_dateExpiration", DbType:="SmallDateTime")> _
    Public Property dateExpiration() As Date?
        Get
            Return Me._dateExpiration
        End Get
        Set
            If (value.Equals(Me._dateExpiration) = False) Then
                Me.SendPropertyChanging()
                Me._dateExpiration = value
                Me.SendPropertyChanged("dateExpiration")
            End If
        End Set
    End Property

    <Column(Storage:="_montantMin", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property montantMin() As Decimal
        Get
            Return Me._montantMin
        End Get
        Set
            If ((Me._montantMin = Value) = False) Then
                Me.SendPropertyChanging()
                Me._montantMin = Value
                Me.SendPropertyChanged("montantMin")
            End If
        End Set
    End Property

    <Column(Storage:="_isUtilise", DbType:="Bit NOT NULL")> _
    Public Property isUtilise() As Boolean
        Get
            Return Me._isUtilise
        End Get
        Set
            If ((Me._isUtilise = Value) = False) Then
                Me.SendPropertyChanging()
                Me._isUtilise = Value
                Me.SendPropertyChanged("isUtilise")
            End If
        End Set
    End Property

    <Column(Storage:="_idTicket", DbType:="Int")> _
    Public Property idTicket() As System.Nullable(Of Integer)
        Get
            Return Me._idTicket
        End Get
        Set
            If (value.Equals(Me._idTicket) = False) Then
                Me.SendPropertyChanging()
                Me._idTicket = value
                Me.SendPropertyChanged("idTicket")
            End If
        End Set
    End Property

    <Column(Storage:="_dateDebut", DbType:="SmallDateTime")> _
    Public Property dateDebut() As Date?
        Get
            Return Me._dateDebut
        End Get
        Set
            If (value.Equals(Me._dateDebut) = False) Then
                Me.SendPropertyChanging()
                Me._dateDebut = value
                Me.SendPropertyChanged("dateDebut")
            End If
        End Set
    End Property

    <Column(Storage:="_idMagCreation", DbType:="Int")> _
    Public Property idMagCreation() As System.Nullable(Of Integer)
        Get
            Return Me._idMagCreation
        End Get
        Set
            If (value.Equals(Me._idMagCreation) = False) Then
                Me.SendPropertyChanging()
                Me._idMagCreation = value
                Me.SendPropertyChanged("idMagCreation")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised before a backing field is written, so a listener can still read the old value through
    ''' the getter.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the changing event, a new argument object is built for each call so that it can carry
    ''' the property name.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
