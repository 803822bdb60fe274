' Maps four database tables to LINQ to SQL entity classes: Taille and Gamme as parent rows, and
' Gri_Tail and gam_coul as link rows whose composite primary keys are both foreign keys. Each
' parent holds an EntitySet whose attach and detach callbacks set the child's back-reference. The
' child's reference setter then copies the parent's id into its key field and adds or removes
' itself in the parent's set, so both sides stay consistent whichever side the caller changes.
' Every mutating setter raises PropertyChanging before writing and PropertyChanged after, which
' lets a DataContext track changes without keeping snapshots.
Option Explicit On
Option Strict Off
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


Namespace ECateg
	''' <summary>
	''' Parent row of Gri_Tail; its id is matched against Gri_Tail.idTail.
	''' </summary>
	<Table(Name:="dbo.Taille")>  _
	Public Class Taille
		Implements INotifyPropertyChanging, INotifyPropertyChanged
		
		''' <summary>
		''' Shared by every instance and reused for every changing notification; the name is empty
		''' because SendPropertyChanging is never told which property is changing.
		''' </summary>
		Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
		
		Private _id As Integer
		
		Private _nom As String
		
		Private _Gri_Tails As EntitySet(Of Gri_Tail)
		
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New()
            ' The callbacks run when an item enters or leaves the set; each one reassigns the
            ' item's Taille property, which also rewrites its idTail.
            Me._Gri_Tails = New EntitySet(Of Gri_Tail)(AddressOf Me.attach_Gri_Tails, AddressOf Me.detach_Gri_Tails)
        End Sub

        ''' <summary>
        ''' The database generates this identity value and AutoSync.OnInsert writes it back after
        ''' insert, so a new unsaved Taille reads 0 here.
        ''' </summary>
        <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
            Get
                Return Me._id
            End Get
            Set(ByVal value As Integer)
                ' Equal values return without any notification, so reassigning the current id does
                ' not mark the entity as changed.
                If ((Me._id = value) _
                            = False) Then
                    Me.SendPropertyChanging()
                    Me._id = value
                    Me.SendPropertyChanged("id")
                End If
            End Set
        End Property

        <Column(Storage:="_nom", DbType:="VarChar(10) NOT NULL", CanBeNull:=False)>
        Public Property nom As String
            Get
                Return Me._nom
            End Get
            Set(ByVal value As String)
                ' The shared String.Equals accepts Nothing on either side, so setting Nothing
                ' twice raises no events.
                If (String.Equals(Me._nom, value) = False) Then
                    Me.SendPropertyChanging()
                    Me._nom = value
                    Me.SendPropertyChanged("nom")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Parent side of the relation, with no IsForeignKey, so the key lives in Gri_Tail.idTail.
        ''' </summary>
        <Association(Name:="Taille_Gri_Tail", Storage:="_Gri_Tails", ThisKey:="id", OtherKey:="idTail")>
        Public Property Gri_Tails As EntitySet(Of Gri_Tail)
            Get
                Return Me._Gri_Tails
            End Get
            Set(ByVal value As EntitySet(Of Gri_Tail))
                ' Replaces the contents of the existing set instead of swapping the instance, so
                ' the callbacks wired in the constructor stay attached.
                Me._Gri_Tails.Assign(value)
            End Set
        End Property

        Protected Overridable Sub SendPropertyChanging()
            ' PropertyChangingEvent is the backing field VB generates for the event; it is Nothing
            ' while no handler is subscribed.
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
        ''' Runs through the Gri_Tail.Taille setter, which sets entity.idTail to this id and calls
        ''' Gri_Tails.Add again; that second pass finds the same reference already assigned and does
        ''' nothing.
        ''' </summary>
        Private Sub attach_Gri_Tails(ByVal entity As Gri_Tail)
            Me.SendPropertyChanging()
            entity.Taille = Me
        End Sub

        ''' <summary>
        ''' Clearing the reference sets idTail to 0, and because the association is marked
        ''' DeleteOnNull, the orphaned link row is deleted on the next submit.
        ''' </summary>
        Private Sub detach_Gri_Tails(ByVal entity As Gri_Tail)
            Me.SendPropertyChanging()
            entity.Taille = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Link row between Grille and Taille; idGri and idTail together form the primary key, and rang
    ''' is an optional integer stored with each pair.
    ''' </summary>
    <Table(Name:="dbo.Gri_Tail")>
    Public Class Gri_Tail
        Implements INotifyPropertyChanging, INotifyPropertyChanged

        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

        Private _idGri As Integer

        Private _idTail As Integer

        Private _rang As System.Nullable(Of Integer)

        Private _Grille As EntityRef(Of Grille)

        Private _Taille As EntityRef(Of Taille)

        Public Sub New()
            MyBase.New()
            ' The default EntityRef structure is empty and reports no loaded or assigned value,
            ' which keeps the key setters writable until a reference is set.
            Me._Grille = CType(Nothing, EntityRef(Of Grille))
            Me._Taille = CType(Nothing, EntityRef(Of Taille))
        End Sub

        <Column(Storage:="_idGri", DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property idGri As Integer
            Get
                Return Me._idGri
            End Get
            Set(ByVal value As Integer)
                If ((Me._idGri = value) _
                            = False) Then
                    ' Once Grille has been loaded or assigned, the key may only change through the
                    ' Grille property; writing idGri directly throws, so the key and the object
                    ' cannot disagree.
                    If (Me._Grille.HasLoadedOrAssignedValue = True) Then
                        Throw New ForeignKeyReferenceAlreadyHasValueException
                    End If

                    Me.SendPropertyChanging()
                    Me._idGri = value
                    Me.SendPropertyChanged("idGri")
                End If
            End Set
        End Property

        <Column(Storage:="_idTail", DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property idTail As Integer
            Get
                Return Me._idTail
            End Get
            Set(ByVal value As Integer)
                If ((Me._idTail = value) _
                            = False) Then
                    ' Same guard as idGri: after Taille is set, for example to a Taille with id 7,
                    ' assigning idTail = 8 throws instead of leaving idTail out of step with
                    ' Taille.id.
                    If (Me._Taille.HasLoadedOrAssignedValue = True) Then
                        Throw New ForeignKeyReferenceAlreadyHasValueException
                    End If
                    Me.SendPropertyChanging()
                    Me._idTail = value
                    Me.SendPropertyChanged("idTail")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nullable column; rang is not part of the key and has no reference guarding it.
        ''' </summary>
        <Column(Storage:="_rang", DbType:="Int")>
        Public Property rang As System.Nullable(Of Integer)
            Get
                Return Me._rang
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                ' Nullable.Equals treats two Nothing values as equal and otherwise compares the
                ' values, so 3 to 3 or Nothing to Nothing raises no events.
                If (Me._rang.Equals(value) = False) Then
                    Me.SendPropertyChanging()
                    Me._rang = value
                    Me.SendPropertyChanged("rang")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Child side holding the key; DeleteOnNull makes setting Grille to Nothing delete this row
        ''' on submit, and DeleteRule records the cascade rule for the database constraint.
        ''' </summary>
        <Association(Name:="Grille_Gri_Tail", Storage:="_Grille", ThisKey:="idGri", OtherKey:="id", IsForeignKey:=True, DeleteOnNull:=True, DeleteRule:="CASCADE")>
        Public Property Grille As Grille
            Get
                Return Me._Grille.Entity
            End Get
            Set(ByVal value As Grille)
                Dim previousValue As Grille = Me._Grille.Entity
                ' The second test lets a first assignment go through even when it equals the
                ' current value, for example Nothing on a fresh row, so the reference becomes
                ' assigned and idGri is set to 0.
                If (Object.Equals(previousValue, value) = False _
                            OrElse (Me._Grille.HasLoadedOrAssignedValue = False)) Then
                    Me.SendPropertyChanging()
                    If (Not (previousValue) Is Nothing) Then
                        ' The reference is cleared before leaving the old parent's set, so any
                        ' callback that calls back into this setter finds nothing left to change.
                        Me._Grille.Entity = Nothing
                        previousValue.Gri_Tails.Remove(Me)
                    End If

                    Me._Grille.Entity = value
                    If (Not (value) Is Nothing) Then
                        value.Gri_Tails.Add(Me)
                        ' Copies the parent's current id; for a Grille not yet inserted this is
                        ' whatever its id holds at this moment.
                        Me._idGri = value.id
                    Else
                        ' With no parent, the key falls back to 0, the Integer default.
                        Me._idGri = CType(Nothing, Integer)
                    End If
                    Me.SendPropertyChanged("Grille")
                End If
            End Set
        End Property

        <Association(Name:="Taille_Gri_Tail", Storage:="_Taille", ThisKey:="idTail", OtherKey:="id", IsForeignKey:=True, DeleteOnNull:=True, DeleteRule:="CASCADE")>
        Public Property Taille As Taille
            Get
                Return Me._Taille.Entity
            End Get
            Set(ByVal value As Taille)
                ' Same procedure as the Grille setter, applied to Taille, idTail and
                ' Taille.Gri_Tails.
                Dim previousValue As Taille = Me._Taille.Entity
                If (Object.Equals(previousValue, value) = False _
                            OrElse (Me._Taille.HasLoadedOrAssignedValue = False)) Then
                    Me.SendPropertyChanging()
                    If (Not (previousValue) Is Nothing) Then
                        Me._Taille.Entity = Nothing
                        ' Remove runs detach_Gri_Tails, which sets this property to Nothing; that
                        ' inner call exits because the entity was already cleared and the
                        ' reference counts as assigned.
                        previousValue.Gri_Tails.Remove(Me)
                    End If

                    Me._Taille.Entity = value
                    If (Not (value) Is Nothing) Then
                        ' Add runs attach_Gri_Tails, which assigns this property again; Entity
                        ' already equals value, so that reentrant call changes nothing.
                        value.Gri_Tails.Add(Me)
                        ' With a Taille whose id is 7, idTail becomes 7 and the idTail setter is
                        ' locked from then on.
                        Me._idTail = value.id
                    Else
                        Me._idTail = CType(Nothing, Integer)
                    End If

                    Me.SendPropertyChanged("Taille")
                End If
            End Set
        End Property

        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raised with the shared empty arguments before any field is written, so a listener can
        ''' still see the old value.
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
    ''' Parent row for both gam_coul and Cat_Gam; each of its two sets is joined on this id through
    ''' the child's idGam.
    ''' </summary>
    <Table(Name:="dbo.Gamme")>
    Public Class Gamme
        Implements INotifyPropertyChanging, INotifyPropertyChanged

        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

        Private _id As Integer

        Private _nom As String

        Private _gam_couls As EntitySet(Of gam_coul)

        Private _Cat_Gams As EntitySet(Of Cat_Gam)

        Public Sub New()
            MyBase.New()
            ' Both sets are wired to callbacks that reassign the child's Gamme property when items
            ' are added or removed.
            Me._gam_couls = New EntitySet(Of gam_coul)(AddressOf Me.attach_gam_couls, AddressOf Me.detach_gam_couls)
            Me._Cat_Gams = New EntitySet(Of Cat_Gam)(AddressOf Me.attach_Cat_Gams, AddressOf Me.detach_Cat_Gams)
        End Sub

        ''' <summary>
        ''' Identity key filled in by the database on insert; it reads 0 until then.
        ''' </summary>
        <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
        Public Property id As Integer
            Get
                Return Me._id
            End Get
            Set(ByVal value As Integer)
                If ((Me._id = value) _
                            = False) Then
                    Me.SendPropertyChanging()
                    Me._id = value
                    Me.SendPropertyChanged("id")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The column allows at most 50 characters, and the setter does not check this length.
        ''' </summary>
        <Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)>
        Public Property nom As String
            Get
                Return Me._nom
            End Get
            Set(ByVal value As String)
                If (String.Equals(Me._nom, value) = False) Then
                    Me.SendPropertyChanging()
                    Me._nom = value
                    Me.SendPropertyChanged("nom")
                End If
            End Set
        End Property

        <Association(Name:="Gamme_gam_coul", Storage:="_gam_couls", ThisKey:="id", OtherKey:="idGam")>
        Public Property gam_couls As EntitySet(Of gam_coul)
            Get
                Return Me._gam_couls
            End Get
            Set(ByVal value As EntitySet(Of gam_coul))
                ' Fills the existing set instead of replacing it, so the attach and detach
                ' callbacks keep running for each item.
                Me._gam_couls.Assign(value)
            End Set
        End Property

        <Association(Name:="Gamme_Cat_Gam", Storage:="_Cat_Gams", ThisKey:="id", OtherKey:="idGam")>
        Public Property Cat_Gams As EntitySet(Of Cat_Gam)
            Get
                Return Me._Cat_Gams
            End Get
            Set(ByVal value As EntitySet(Of Cat_Gam))
                Me._Cat_Gams.Assign(value)
            End Set
        End Property

        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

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

#Region "Association Methods"

        ''' <summary>
        ''' Runs the gam_coul.Gamme setter, which sets idGam to this id and makes a reentrant Add
        ''' that does nothing.
        ''' </summary>
        Private Sub attach_gam_couls(ByVal entity As gam_coul)
            Me.SendPropertyChanging()
            entity.Gamme = Me
        End Sub

        ''' <summary>
        ''' Clearing the reference sets idGam to 0, and because the association is marked
        ''' DeleteOnNull, the link row is deleted on the next submit.
        ''' </summary>
        Private Sub detach_gam_couls(ByVal entity As gam_coul)
            Me.SendPropertyChanging()
            entity.Gamme = Nothing
        End Sub

        ''' <summary>
        ''' Assigns this Gamme to the item's Gamme property so that the item's side of the relation
        ''' matches this set.
        ''' </summary>
        Private Sub attach_Cat_Gams(ByVal entity As Cat_Gam)
            Me.SendPropertyChanging()
            entity.Gamme = Me
        End Sub

        ''' <summary>
        ''' Sets the item's Gamme property to Nothing when the item leaves Cat_Gams.
        ''' </summary>
        Private Sub detach_Cat_Gams(ByVal entity As Cat_Gam)
            Me.SendPropertyChanging()
            entity.Gamme = Nothing
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Link row between Gamme and couleur, keyed on the pair (idGam, idCoul).
    ''' </summary>
    <Table(Name:="dbo.gam_coul")>
    Public Class gam_coul
        Implements INotifyPropertyChanging, INotifyPropertyChanged

        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

        Private _idGam As Integer

        Private _idCoul As Integer

        Private _Gamme As EntityRef(Of Gamme)

        Private _couleur As EntityRef(Of couleur)


        Public Sub New()
            MyBase.New()
            ' Both references start empty, so idGam and idCoul stay writable until a Gamme or
            ' couleur is assigned.
            Me._Gamme = CType(Nothing, EntityRef(Of Gamme))
            Me._couleur = CType(Nothing, EntityRef(Of couleur))
        End Sub

        <Column(Storage:="_idGam", DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property idGam As Integer
            Get
                Return Me._idGam
            End Get
            Set(ByVal value As Integer)
                If ((Me._idGam = value) _
                            = False) Then
                    ' After Gamme has been loaded or assigned, the key can only change through the
                    ' Gamme property; a direct write throws.
                    If (Me._Gamme.HasLoadedOrAssignedValue = True) Then
                        Throw New ForeignKeyReferenceAlreadyHasValueException
                    End If

                    Me.SendPropertyChanging()
                    Me._idGam = value
                    Me.SendPropertyChanged("idGam")
                End If
            End Set
        End Property

        <Column(Storage:="_idCoul", DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property idCoul As Integer
            Get
                Return Me._idCoul
            End Get
            Set(ByVal value As Integer)
                If ((Me._idCoul = value) _
                            = False) Then
                    ' Same lock for idCoul once couleur holds a loaded or assigned value.
                    If (Me._couleur.HasLoadedOrAssignedValue = True) Then
                        Throw New ForeignKeyReferenceAlreadyHasValueException
                    End If

                    Me.SendPropertyChanging()
                    Me._idCoul = value
                    Me.SendPropertyChanged("idCoul")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Child side of the relation: setting Gamme to Nothing deletes this row on submit because
        ''' of DeleteOnNull.
        ''' </summary>
        <Association(Name:="Gamme_gam_coul", Storage:="_Gamme", ThisKey:="idGam", OtherKey:="id", IsForeignKey:=True, DeleteOnNull:=True, DeleteRule:="CASCADE")>
        Public Property Gamme As Gamme
            Get
                Return Me._Gamme.Entity
            End Get
            Set(ByVal value As Gamme)
                Dim previousValue As Gamme = Me._Gamme.Entity
                ' Proceeds when the parent differs, or when the reference has never been loaded or
                ' assigned, so the first assignment always records a value.
                If (Object.Equals(previousValue, value) = False _
                            OrElse (Me._Gamme.HasLoadedOrAssignedValue = False)) Then
                    Me.SendPropertyChanging()
                    If (Not (previousValue) Is Nothing) Then
                        Me._Gamme.Entity = Nothing
                        ' The entity is cleared before Remove, so detach_gam_couls, which sets
                        ' Gamme to Nothing, reenters and finds nothing to change.
                        previousValue.gam_couls.Remove(Me)
                    End If

                    Me._Gamme.Entity = value
                    If (Not (value) Is Nothing) Then
                        value.gam_couls.Add(Me)
                        ' For a Gamme with id 12, idGam becomes 12; with Nothing it becomes 0.
                        Me._idGam = value.id
                    Else
                        Me._idGam = CType(Nothing, Integer)
                    End If
                    Me.SendPropertyChanged("Gamme")
                End If
            End Set
        End Property

        <Association(Name:="couleur_gam_coul", Storage:="_couleur", ThisKey:="idCoul", OtherKey:="id", IsForeignKey:=True, DeleteOnNull:=True, DeleteRule:="CASCADE")>
        Public Property couleur As couleur
            Get
                Return Me._couleur.Entity
            End Get
            Set(ByVal value As couleur)
                Dim previousValue As couleur = Me._couleur.Entity
                ' Same procedure as the Gamme setter, using couleur's gam_couls collection for
                ' removal and addition.
                If (Object.Equals(previousValue, value) = False _
                            OrElse (Me._couleur.HasLoadedOrAssignedValue = False)) Then
                    Me.SendPropertyChanging()
                    If (Not (previousValue) Is Nothing) Then
                        Me._couleur.Entity = Nothing
                        previousValue.gam_couls.Remove(Me)
                    End If

                    Me._couleur.Entity = value
                    If (Not (value) Is Nothing) Then
                        value.gam_couls.Add(Me)
                        ' Copies couleur.id into the key field; assigning Nothing instead sets
                        ' idCoul to 0.
                        Me._idCoul = value.id
                    Else
                        Me._idCoul = CType(Nothing, Integer)
                    End If

                    Me.SendPropertyChanged("couleur")
                End If
            End Set
        End Property

        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub SendPropertyChanging()
            If (Not (Me.PropertyChangingEvent) Is Nothing) Then
                RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
            End If
        End Sub


        ''' <summary>
        ''' Allocates new arguments on each call because they carry the property name, unlike the
        ''' shared changing arguments.
        ''' </summary>
        Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
            If (Not (Me.PropertyChangedEvent) Is Nothing) Then
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
