' Maps three tables to LINQ to SQL entity classes: couleur owns a set of gam_coul rows, while
' Cat_Gam and Cat_Gri are link rows each keyed by idCat plus the id of one parent, a Gamme or a
' Grille. Every setter raises PropertyChanging before writing its field and PropertyChanged after,
' and only when the value really differs, which is how a DataContext learns about edits. Set
' callbacks and reference setters keep both ends of each association in step, so callers may edit
' either the parent's set or the child's reference.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
Namespace ECateg
#Region "couleur*"
<Table(Name:="dbo.couleur")> _
Public Class couleur
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance with an empty property name serves every changing notification of this
    ''' class, so listeners learn only that the entity is about to change, not which member.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    Private _nom As String

    ''' <summary>
    ''' Children whose idCoul matches this id; the constructor gives the set attach and detach
    ''' callbacks so editing it also updates each child's back-reference.
    ''' </summary>
    Private _gam_couls As EntitySet(Of gam_coul)

    Public Sub New()
        Me._gam_couls = New EntitySet(Of gam_coul)(AddressOf Me.attach_gam_couls, AddressOf Me.detach_gam_couls)
    End Sub

    ''' <summary>
    ''' Filled by the identity column; AutoSync.OnInsert reads the generated value back into _id
    ''' after the insert, so before that it holds whatever was set, 0 by default.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(value As Integer)
            ' Assigning the current value raises no events and leaves the entity unmodified.
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_nom", DbType:="VarChar(25) NOT NULL", CanBeNull:=False)> _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(value As String)
            ' String.Equals here is ordinal and case-sensitive, so changing only letter case
            ' counts as a change, and Nothing differs from an empty string.
            If (String.Equals(Me._nom, value) = False) Then
                Me.SendPropertyChanging()
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property

    <Association(Name:="couleur_gam_coul", Storage:="_gam_couls", ThisKey:="id", OtherKey:="idCoul")> _
    Public Property gam_couls() As EntitySet(Of gam_coul)
        Get
            Return Me._gam_couls
        End Get
        Set(value As EntitySet(Of gam_coul))
            ' Assign refills the existing set instead of swapping the instance, so the attach and
            ' detach callbacks still run for each item added or removed.
            Me._gam_couls.Assign(value)
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the delegate field VB generates behind the event; Nothing means
        ' no listener is subscribed.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    ''' <summary>
    ''' Run by the set when a child is added; the parent raises changing first, then the child's
    ''' reference is pointed here so both sides agree.
    ''' </summary>
    Private Sub attach_gam_couls(entity As gam_coul)
        Me.SendPropertyChanging()
        entity.couleur = Me
    End Sub

    ''' <summary>
    ''' Run when a child leaves the set; clearing its reference keeps it from still pointing at this
    ''' parent.
    ''' </summary>
    Private Sub detach_gam_couls(entity As gam_coul)
        Me.SendPropertyChanging()
        entity.couleur = Nothing
    End Sub
End Class
#End Region
#Region "Cat_Gam*"
<Table(Name:="dbo.Cat_Gam")> _
Public Class Cat_Gam
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)

    Private _idCat As Integer

    Private _idGam As Integer

    ''' <summary>
    ''' Holds the parent Gamme once loaded or assigned; its HasLoadedOrAssignedValue flag decides
    ''' whether idGam may still be written directly.
    ''' </summary>
    Private _Gamme As EntityRef(Of Gamme)

    Public Sub New()
        Me._Gamme = New EntityRef(Of Gamme)
    End Sub

    ''' <summary>
    ''' idCat and idGam together form the primary key, so one Gamme may appear once per idCat.
    ''' </summary>
    <Column(Storage:="_idCat", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idCat() As Integer
        Get
            Return Me._idCat
        End Get
        Set(value As Integer)
            If ((Me._idCat = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idCat = value
                Me.SendPropertyChanged("idCat")
            End If
        End Set
    End Property

    <Column(Storage:="_idGam", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idGam() As Integer
        Get
            Return Me._idGam
        End Get
        Set(value As Integer)
            If ((Me._idGam = value) _
                        = False) Then
                ' After Gamme has been loaded or assigned, the key may change only through the
                ' Gamme property, so the number and the reference cannot disagree; a direct write
                ' throws.
                If Me._Gamme.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging()
                Me._idGam = value
                Me.SendPropertyChanged("idGam")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DeleteOnNull makes setting Gamme to Nothing mark this link row for deletion at submit
    ''' instead of leaving it without a parent.
    ''' </summary>
    <Association(Name:="Gamme_Cat_Gam", Storage:="_Gamme", ThisKey:="idGam", OtherKey:="id", IsForeignKey:=True, DeleteRule:="CASCADE", DeleteOnNull:=True)> _
    Public Property Gamme() As Gamme
        Get
            Return Me._Gamme.Entity
        End Get
        Set(value As Gamme)
            Dim previousValue As Gamme = Me._Gamme.Entity
            ' The OrElse lets the first assignment run even when old and new are both Nothing, so
            ' the reference becomes marked as assigned.
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Gamme.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    ' The reference is cleared before leaving the old parent's Cat_Gams, so if
                    ' that removal sets Gamme back to Nothing, the nested call finds nothing to
                    ' change.
                    Me._Gamme.Entity = Nothing
                    previousValue.Cat_Gams.Remove(Me)
                End If
                Me._Gamme.Entity = value
                If (value Is Nothing) Then
                    ' Nothing on an Integer stores 0, so a cleared link carries idGam 0 without
                    ' raising a change for idGam.
                    Me._idGam = Nothing
                Else
                    value.Cat_Gams.Add(Me)
                    ' Copies the parent's key so the foreign key follows the reference; a parent
                    ' with id 7 gives idGam 7.
                    Me._idGam = value.id
                End If
                Me.SendPropertyChanged("Gamme")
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

    Protected Overridable Sub SendPropertyChanged(propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
#End Region
#Region "Cat_Gri*"
''' <summary>
''' Same pattern as Cat_Gam, pairing idCat with a Grille instead of a Gamme.
''' </summary>
<Table(Name:="dbo.Cat_Gri")> _
Public Class Cat_Gri
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)

    Private _idCat As Integer

    Private _idGri As Integer

    Private _Grille As EntityRef(Of Grille)

    Public Sub New()
        Me._Grille = New EntityRef(Of Grille)
    End Sub

    <Column(Storage:="_idCat", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idCat() As Integer
        Get
            Return Me._idCat
        End Get
        Set(value As Integer)
            If ((Me._idCat = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idCat = value
                Me.SendPropertyChanged("idCat")
            End If
        End Set
    End Property

    <Column(Storage:="_idGri", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idGri() As Integer
        Get
            Return Me._idGri
        End Get
        Set(value As Integer)
            If ((Me._idGri = value) _
                        = False) Then
                ' As with idGam, once Grille is loaded or assigned the key must change through the
                ' Grille property.
                If Me._Grille.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging()
                Me._idGri = value
                Me.SendPropertyChanged("idGri")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting Grille to Nothing marks this row for deletion at submit because of DeleteOnNull.
    ''' </summary>
    <Association(Name:="Grille_Cat_Gri", Storage:="_Grille", ThisKey:="idGri", OtherKey:="id", IsForeignKey:=True, DeleteRule:="CASCADE", DeleteOnNull:=True)> _
    Public Property Grille() As Grille
        Get
            Return Me._Grille.Entity
        End Get
        Set(value As Grille)
            Dim previousValue As Grille = Me._Grille.Entity
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Grille.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    ' Cleared before removal from the old parent's Cat_Gris so a nested reset
                    ' through this setter is a no-op.
                    Me._Grille.Entity = Nothing
                    previousValue.Cat_Gris.Remove(Me)
                End If
                Me._Grille.Entity = value
                If (value Is Nothing) Then
                    ' Nothing stores 0 in the Integer key.
                    Me._idGri = Nothing
                Else
                    value.Cat_Gris.Add(Me)
                    Me._idGri = value.id
                End If
                Me.SendPropertyChanged("Grille")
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

    Protected Overridable Sub SendPropertyChanged(propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
#End Region
End Namespace
