' Maps dbo.InventLogDetail rows for LINQ to SQL. Each row ties one InventLog to one Article
' through a composite key of idLog and idArt and carries an ecart amount. Both key columns are
' also foreign keys. The InventLog and Article properties keep the parent's InventLogDetails
' collection and the matching key field in step. The raw key setters refuse changes once the
' parent reference is loaded or assigned. Every real change raises PropertyChanging then
' PropertyChanged for change tracking.
Imports System.Data.Linq.Mapping
Imports System.Data.Linq
Imports System.ComponentModel

<Table(Name:="dbo.InventLogDetail")> _
Public Class InventLogDetail
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' Shared empty-name args reused for every PropertyChanging raise.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _idLog As Integer

    Private _idArt As Long

    Private _ecart As Decimal

    Private _InventLog As EntityRef(Of InventLog)

    Private _Article As EntityRef(Of Article)

    Public Sub New()
        MyBase.New()
        Me._InventLog = New EntityRef(Of InventLog)()
        Me._Article = New EntityRef(Of Article)()
    End Sub

    ''' <summary>
    ''' Part of a two-column primary key with idArt, so a log can list a given article only once.
    ''' </summary>
    <Column(Storage:="_idLog", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idLog() As Integer
        Get
            Return Me._idLog
        End Get
        Set(ByVal value As Integer)
            If ((Me._idLog = value) _
                        = False) Then
                ' While the InventLog reference is loaded or assigned, the key can only change
                ' through InventLog, which keeps the two consistent.
                If Me._InventLog.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idLog = value
                Me.SendPropertyChanged("idLog")
            End If
        End Set
    End Property

    <Column(Storage:="_idArt", DbType:="BigInt NOT NULL", IsPrimaryKey:=True)> _
    Public Property idArt() As Long
        Get
            Return Me._idArt
        End Get
        Set(ByVal value As Long)
            If ((Me._idArt = value) _
                        = False) Then
                ' Same guard for the Article side of the key.
                If Me._Article.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idArt = value
                Me.SendPropertyChanged("idArt")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal(9,2) holds seven integer digits and two decimals, at most 9999999.99.
    ''' </summary>
    <Column(Storage:="_ecart", DbType:="decimal (9,2) NOT NULL")> _
    Public Property ecart() As Decimal
        Get
            Return Me._ecart
        End Get
        Set(ByVal value As Decimal)
            If ((Me._ecart = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._ecart = value
                Me.SendPropertyChanged("ecart")
            End If
        End Set
    End Property

    <Association(Name:="InventLog_InventLogDetail", Storage:="_InventLog", ThisKey:="idLog", OtherKey:="id", IsForeignKey:=True)> _
    Public Property InventLog() As InventLog
        Get
            Return Me._InventLog.Entity
        End Get
        Set(ByVal value As InventLog)
            Dim previousValue As InventLog = Me._InventLog.Entity
            ' Proceeds on a real change, or on a first assignment of an equal value so the
            ' reference becomes marked as assigned.
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._InventLog.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    ' The reference is cleared before removal from the old log's collection, so a
                    ' callback into this setter sees no change.
                    Me._InventLog.Entity = Nothing
                    previousValue.InventLogDetails.Remove(Me)
                End If
                Me._InventLog.Entity = value
                If (Not (value) Is Nothing) Then
                    value.InventLogDetails.Add(Me)
                    ' Copies the parent's id into the key; a log with id 7 gives idLog 7.
                    Me._idLog = value.id
                Else
                    ' Nothing stored into an Integer becomes 0.
                    Me._idLog = Nothing
                End If
                Me.SendPropertyChanged("InventLog")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reverse side of the InventLogDetails collection on Article. When that collection's
    ''' attach/detach handlers run, they call this setter.
    ''' </summary>
    <Association(Name:="Article_InventLogDetail", Storage:="_Article", ThisKey:="idArt", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Article() As Article
        Get
            Return Me._Article.Entity
        End Get
        Set(ByVal value As Article)
            Dim previousValue As Article = Me._Article.Entity
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Article.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    ' The same clear-then-remove order as InventLog applies, so the old article's
                    ' collection callback finds nothing left to change.
                    Me._Article.Entity = Nothing
                    previousValue.InventLogDetails.Remove(Me)
                End If
                Me._Article.Entity = value
                If (Not (value) Is Nothing) Then
                    value.InventLogDetails.Add(Me)
                    ' The key follows the article, including an unsaved article whose id is still
                    ' 0.
                    Me._idArt = value.id
                Else
                    ' Nothing stored into a Long becomes 0.
                    Me._idArt = Nothing
                End If
                Me.SendPropertyChanged("Article")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised before any column or reference changes, so a tracker can record original values.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, InventLogDetail.emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Names the changed property, such as "ecart" or "Article".
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
