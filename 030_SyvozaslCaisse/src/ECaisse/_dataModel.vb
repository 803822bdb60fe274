' LINQ to SQL entity classes map the dbo.Devis and dbo.DevisDetail tables, which are linked
' one-to-many through DevisDetail.idDevis. Each column setter raises PropertyChanging before the
' write and PropertyChanged after it, and only when the value really differs, so a DataContext
' tracking these objects sees real edits only. The two sides of the link are kept in step. The
' EntitySet callbacks in Devi set each child's Devi reference. The DevisDetail.Devi setter removes
' the child from the old parent's set, adds it to the new one, and copies the parent key into
' idDevis.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

Namespace ECaisse
<Table(Name:="dbo.Devis")> _
Partial Public Class Devi
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    ''' <summary>
    ''' One shared args instance is reused for every PropertyChanging raise, so handlers get an
    ''' empty property name and cannot tell which member is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer
    Private _idMag As Integer
    Private _dateVente As Date
    Private _idVendeur As Integer
    Private _idFidelite As Nullable(Of Integer)
    Private _infosDevis As String
    Private _nomClient As String
    Private _DevisDetails As EntitySet(Of DevisDetail)

    Public Sub New()
        ' The attach and detach callbacks run whenever a DevisDetail enters or leaves this set, so
        ' adding a detail to the collection also points its Devi reference back at this quote.
        Me._DevisDetails = New EntitySet(Of DevisDetail)(AddressOf Me.attach_DevisDetails, AddressOf Me.detach_DevisDetails)
    End Sub

    ''' <summary>
    ''' The database generates the identity. AutoSync OnInsert reads it back after insert, so a new
    ''' Devi keeps the default 0 until it is submitted.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(value As Integer)
            ' The equality guard skips both notifications when the same value is assigned, so the
            ' entity is not marked as modified.
            If (Me._id <> value) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idMag", DbType:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(value As Integer)
            If (Me._idMag <> value) Then
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    <Column(Storage:="_dateVente", DbType:="DateTime NOT NULL")> _
    Public Property dateVente() As Date
        Get
            Return Me._dateVente
        End Get
        Set(value As Date)
            If (Me._dateVente <> value) Then
                Me.SendPropertyChanging()
                Me._dateVente = value
                Me.SendPropertyChanged("dateVente")
            End If
        End Set
    End Property

    <Column(Storage:="_idVendeur", DbType:="Int NOT NULL")> _
    Public Property idVendeur() As Integer
        Get
            Return Me._idVendeur
        End Get
        Set(value As Integer)
            If (Me._idVendeur <> value) Then
                Me.SendPropertyChanging()
                Me._idVendeur = value
                Me.SendPropertyChanged("idVendeur")
            End If
        End Set
    End Property

    <Column(Storage:="_idFidelite", DbType:="Int")> _
    Public Property idFidelite() As Nullable(Of Integer)
        Get
            Return Me._idFidelite
        End Get
        Set(value As Nullable(Of Integer))
            ' Equals is used because <> between nullables yields Nothing when either side is
            ' Nothing, and If treats that as False, so a change to or from Nothing would be
            ' missed.
            If Not Me._idFidelite.Equals(value) Then
                Me.SendPropertyChanging()
                Me._idFidelite = value
                Me.SendPropertyChanged("idFidelite")
            End If
        End Set
    End Property

    <Column(Storage:="_infosDevis", DbType:="VarChar(MAX)")> _
    Public Property infosDevis() As String
        Get
            Return Me._infosDevis
        End Get
        Set(value As String)
            ' The shared String.Equals accepts Nothing on either side and compares ordinally, so a
            ' change only in letter case still counts as an edit.
            If (String.Equals(Me._infosDevis, value) = False) Then
                Me.SendPropertyChanging()
                Me._infosDevis = value
                Me.SendPropertyChanged("infosDevis")
            End If
        End Set
    End Property

    <Column(Storage:="_nomClient", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property nomClient() As String
        Get
            Return Me._nomClient
        End Get
        Set(value As String)
            If (String.Equals(Me._nomClient, value) = False) Then
                Me.SendPropertyChanging()
                Me._nomClient = value
                Me.SendPropertyChanged("nomClient")
            End If
        End Set
    End Property

    <Association(Name:="Devi_DevisDetail", Storage:="_DevisDetails", ThisKey:="id", OtherKey:="idDevis")> _
    Public Property DevisDetails() As EntitySet(Of DevisDetail)
        Get
            Return Me._DevisDetails
        End Get
        Set(value As EntitySet(Of DevisDetail))
            ' Assign replaces the contents of the existing set instead of swapping the instance,
            ' so the callbacks wired in the constructor keep firing for every item moved in or
            ' out.
            Me._DevisDetails.Assign(value)
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        If (Me.PropertyChangingEvent IsNot Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(propertyName As String)
        If (Me.PropertyChangedEvent IsNot Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    ''' <summary>
    ''' Raising Changing on the parent first lets change tracking record it. Setting the child's
    ''' Devi then copies this quote's id into the child's idDevis.
    ''' </summary>
    Private Sub attach_DevisDetails(entity As DevisDetail)
        Me.SendPropertyChanging()
        entity.Devi = Me
    End Sub

    ''' <summary>
    ''' Clearing the child's Devi also zeroes its idDevis. Because the association is marked
    ''' DeleteOnNull, a detail detached this way is deleted on submit rather than left orphaned.
    ''' </summary>
    Private Sub detach_DevisDetails(entity As DevisDetail)
        Me.SendPropertyChanging()
        entity.Devi = Nothing
    End Sub

End Class

<Table(Name:="dbo.DevisDetail")> _
Partial Public Class DevisDetail
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer
    Private _idDevis As Integer
    Private _idArt As Long
    Private _qte As Decimal
    Private _pv As Decimal
    ''' <summary>
    ''' HasLoadedOrAssignedValue on this reference decides whether idDevis may still be written
    ''' directly.
    ''' </summary>
    Private _Devi As EntityRef(Of Devi)

    Public Sub New()
        Me._Devi = New EntityRef(Of Devi)
    End Sub

    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(value As Integer)
            If (Me._id <> value) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idDevis", DbType:="Int NOT NULL")> _
    Public Property idDevis() As Integer
        Get
            Return Me._idDevis
        End Get
        Set(value As Integer)
            If (Me._idDevis <> value) Then
                ' Once the parent reference has been loaded or assigned, the key may only change
                ' through the Devi property. Writing idDevis here would leave it disagreeing with
                ' the referenced entity, so it throws.
                If Me._Devi.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idDevis = value
                Me.SendPropertyChanged("idDevis")
            End If
        End Set
    End Property

    <Column(Storage:="_idArt", DbType:="BigInt NOT NULL")> _
    Public Property idArt() As Long
        Get
            Return Me._idArt
        End Get
        Set(value As Long)
            If (Me._idArt <> value) Then
                Me.SendPropertyChanging()
                Me._idArt = value
                Me.SendPropertyChanged("idArt")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column keeps two decimals and at most seven integer digits, so a quantity such as
    ''' 1234567.89 is the largest that fits.
    ''' </summary>
    <Column(Storage:="_qte", DbType:="Decimal(9,2) NOT NULL")> _
    Public Property qte() As Decimal
        Get
            Return Me._qte
        End Get
        Set(value As Decimal)
            If (Me._qte <> value) Then
                Me.SendPropertyChanging()
                Me._qte = value
                Me.SendPropertyChanged("qte")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The price column allows 19 digits with 2 after the point.
    ''' </summary>
    <Column(Storage:="_pv", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pv() As Decimal
        Get
            Return Me._pv
        End Get
        Set(value As Decimal)
            If (Me._pv <> value) Then
                Me.SendPropertyChanging()
                Me._pv = value
                Me.SendPropertyChanged("pv")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the foreign-key side of the link. With DeleteOnNull, setting Devi to Nothing
    ''' schedules the detail for deletion instead of saving it with no parent.
    ''' </summary>
    <Association(Name:="Devi_DevisDetail", Storage:="_Devi", ThisKey:="idDevis", OtherKey:="id", IsForeignKey:=True, DeleteRule:="CASCADE", DeleteOnNull:=True)> _
    Public Property Devi() As Devi
        Get
            Return Me._Devi.Entity
        End Get
        Set(value As Devi)
            Dim previousValue As Devi = Me._Devi.Entity
            ' The second test lets the first assignment run even when it equals the empty default,
            ' for example Nothing, so the reference becomes marked as assigned.
            If ((Object.Equals(previousValue, value) = False) OrElse (Me._Devi.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (previousValue IsNot Nothing) Then
                    ' The reference is cleared before Remove. The detach callback then sets Devi
                    ' to Nothing, and that nested call finds Nothing already assigned and does
                    ' nothing, which stops the recursion.
                    Me._Devi.Entity = Nothing
                    previousValue.DevisDetails.Remove(Me)
                End If
                Me._Devi.Entity = value
                If (value IsNot Nothing) Then
                    ' Add fires the attach callback, which sets Devi to value again. The nested
                    ' setter sees the same value already assigned and returns at once.
                    value.DevisDetails.Add(Me)
                    ' The field is written directly because the idDevis setter would throw now
                    ' that the reference is assigned. For example, a parent with id 42 gives
                    ' idDevis 42, and an unsaved parent gives 0.
                    Me._idDevis = value.id
                Else
                    ' Detaching leaves the key at 0, which no identity row uses.
                    Me._idDevis = 0
                End If
                Me.SendPropertyChanged("Devi")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        If (Me.PropertyChangingEvent IsNot Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the Changing side, each raise here carries the property name, so handlers know which
    ''' property changed.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(propertyName As String)
        If (Me.PropertyChangedEvent IsNot Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
End Namespace
