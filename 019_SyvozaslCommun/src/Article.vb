' Maps one row of dbo.Article for LINQ to SQL. Each column property stores its value in the
' private field named in its Column attribute. Each setter returns early when the new value equals
' the old one. Otherwise it raises PropertyChanging before writing the field and PropertyChanged
' after it, so a tracking DataContext sees the old state first. The Model association and the
' idMod key share state: assigning Model rewrites _idMod and moves this article between the
' Article collections of the old and new Model. Setting idMod directly is refused once Model has
' been loaded or assigned.
Option Strict Off
Option Explicit On

Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="dbo.Article")> _
Public Class Article
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' One shared argument object with an empty property name is reused for every PropertyChanging
    ''' notification from any Article, so nothing is allocated per change. Listeners therefore
    ''' cannot tell from it which property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _id As Long

    Private _idMod As Integer

    Private _idCoul As Integer

    Private _idTail As Integer

    Private _idLong As System.Nullable(Of Integer)

    Private _dernierPA As Decimal

    Private _codeB_EAN As String

    Private _visible As System.Nullable(Of Boolean)

    Private _Model As EntityRef(Of Model)

    Public Sub New()
        MyBase.New()
        ' The EntityRef must exist before Model is read or written. It starts with no loaded or
        ' assigned value, which is what allows idMod to be set freely until Model is touched.
        Me._Model = New EntityRef(Of Model)()
    End Sub

    ''' <summary>
    ''' IDENTITY key: the database assigns the value on insert, and AutoSync.OnInsert copies it back
    ''' into _id. A new Article holds 0 here until the DataContext submits it.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idMod", DbType:="Int NOT NULL")> _
    Public Property idMod() As Integer
        Get
            Return Me._idMod
        End Get
        Set(ByVal value As Integer)
            If ((Me._idMod = value) _
                        = False) Then
                ' Once the Model reference is loaded or assigned, the key may change only through
                ' Model, so the key and the reference cannot disagree. A direct change to a
                ' different value throws instead, before any event is raised.
                If Me._Model.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idMod = value
                Me.SendPropertyChanged("idMod")
            End If
        End Set
    End Property

    <Column(Storage:="_idCoul", DbType:="Int NOT NULL")> _
    Public Property idCoul() As Integer
        Get
            Return Me._idCoul
        End Get
        Set(ByVal value As Integer)
            If ((Me._idCoul = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idCoul = value
                Me.SendPropertyChanged("idCoul")
            End If
        End Set
    End Property

    <Column(Storage:="_idTail", DbType:="Int NOT NULL")> _
    Public Property idTail() As Integer
        Get
            Return Me._idTail
        End Get
        Set(ByVal value As Integer)
            If ((Me._idTail = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idTail = value
                Me.SendPropertyChanged("idTail")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable column: Nullable.Equals treats two Nothing values as equal and treats Nothing
    ''' against 5 as different. Clearing or filling a missing value therefore raises both events.
    ''' </summary>
    <Column(Storage:="_idLong", DbType:="Int")> _
    Public Property idLong() As System.Nullable(Of Integer)
        Get
            Return Me._idLong
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._idLong.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._idLong = value
                Me.SendPropertyChanged("idLong")
            End If
        End Set
    End Property

    <Column(Storage:="_dernierPA", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property dernierPA() As Decimal
        Get
            Return Me._dernierPA
        End Get
        Set(ByVal value As Decimal)
            If ((Me._dernierPA = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._dernierPA = value
                Me.SendPropertyChanged("dernierPA")
            End If
        End Set
    End Property

    <Column(Storage:="_codeB_EAN", DbType:="VarChar(15)")> _
    Public Property codeB_EAN() As String
        Get
            Return Me._codeB_EAN
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side, so neither a Nothing field
            ' nor a Nothing value throws. Nothing against any text counts as a change.
            If (String.Equals(Me._codeB_EAN, value) = False) Then
                Me.SendPropertyChanging()
                Me._codeB_EAN = value
                Me.SendPropertyChanged("codeB_EAN")
            End If
        End Set
    End Property

    <Column(Storage:="_visible", DbType:="Bit")> _
    Public Property visible() As System.Nullable(Of Boolean)
        Get
            Return Me._visible
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._visible.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._visible = value
                Me.SendPropertyChanged("visible")
            End If
        End Set
    End Property

    <Association(Name:="Model_Article", Storage:="_Model", ThisKey:="idMod", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Model() As Model
        Get
            Return Me._Model.Entity
        End Get
        Set(ByVal value As Model)
            ' The body runs when the entity differs, or when the reference has never been loaded
            ' or assigned. The first assignment therefore goes through even when it repeats the
            ' current Nothing.
            Dim previousValue As Model = Me._Model.Entity
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Model.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    ' The article is detached from the previous Model before it is attached to the
                    ' new one, so it does not stay listed under both.
                    Me._Model.Entity = Nothing
                    previousValue.Article.Remove(Me)
                End If
                Me._Model.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Article.Add(Me)
                    ' The key follows the new Model: assigning a Model whose id is 12 leaves idMod
                    ' at 12. Assigning Nothing resets the key to 0.
                    Me._idMod = value.id
                Else
                    Me._idMod = 0
                End If
                Me.SendPropertyChanged("Model")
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

    ''' <summary>
    ''' A new argument object is built on each call to carry the property name, for example
    ''' "visible" after the visible setter changes a value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
