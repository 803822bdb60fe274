' Maps two LINQ to SQL entity classes onto the tables dbo.EtiqCtrl and dbo.Colis and reports every
' field change to the DataContext change tracker. Each setter works the same way. It compares the
' new value with the old one, raises PropertyChanging, assigns the field, then raises
' PropertyChanged with the property name. EtiqCtrl holds both a foreign key, idEtiq, and an
' EntityRef to its parent Etiq. The Etiq setter keeps the key, the reference and the parent's
' EtiqCtrls collection in step. Coli has no associations, and its primary key is set by the caller
' instead of by the database.
Imports System.Data.Linq.Mapping

''' <summary>
''' Represent the the control in the label
''' </summary>
<Table(Name:="dbo.EtiqCtrl")> _
Public Class EtiqCtrl
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' One args instance with an empty property name is shared by every PropertyChanging
    ''' notification, so no object is allocated per change; listeners cannot learn from it which
    ''' property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Private _id As Integer
    Private _idEtiq As Integer
    Private _type As Byte
    ''' <summary>
    ''' The doubled underscore keeps these storage fields apart from the _left, _top, _width and
    ''' _height properties; the Column attributes name them as Storage, so renaming a field without
    ''' its attribute breaks the mapping.
    ''' </summary>
    Private __left As Integer
    Private __top As Integer
    Private __width As Integer
    Private __height As Integer
    Private _options As String
    ''' <summary>
    ''' Created in the constructor, so the Etiq getter can read Entity without a null check even
    ''' before any parent is loaded.
    ''' </summary>
    Private _Etiq As System.Data.Linq.EntityRef(Of Etiq)

    Public Sub New()
        MyBase.New()
        Me._Etiq = New System.Data.Linq.EntityRef(Of Etiq)()
    End Sub

    ''' <summary>
    ''' The database generates the identity value, and AutoSync.OnInsert copies it back after the
    ''' insert, so a new object reads 0 here until changes are submitted.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' Unchanged values raise no events; SendPropertyChanging runs before the assignment so
            ' the tracker can still see the original value.
            If (Me._id <> value) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idEtiq", DbType:="Int NOT NULL")> _
    Public Property idEtiq() As Integer
        Get
            Return Me._idEtiq
        End Get
        Set(ByVal value As Integer)
            If (Me._idEtiq <> value) Then
                ' Once the parent reference has been loaded or assigned, the key may only change
                ' through the Etiq property, so that the key and the reference cannot disagree.
                If Me._Etiq.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idEtiq = value
                Me.SendPropertyChanged("idEtiq")
            End If
        End Set
    End Property

    <Column(Storage:="_type", DbType:="TinyInt NOT NULL")> _
    Public Property type() As Byte
        Get
            Return Me._type
        End Get
        Set(ByVal value As Byte)
            If (Me._type <> value) Then
                Me.SendPropertyChanging()
                Me._type = value
                Me.SendPropertyChanged("type")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The bracketed names make SQL treat the leading-underscore column names as plain identifiers.
    ''' </summary>
    <Column(Name:="[_left]", Storage:="__left", DbType:="Int NOT NULL")> _
    Public Property _left() As Integer
        Get
            Return Me.__left
        End Get
        Set(ByVal value As Integer)
            If (Me.__left <> value) Then
                Me.SendPropertyChanging()
                Me.__left = value
                Me.SendPropertyChanged("_left")
            End If
        End Set
    End Property

    <Column(Name:="[_top]", Storage:="__top", DbType:="Int NOT NULL")> _
    Public Property _top() As Integer
        Get
            Return Me.__top
        End Get
        Set(ByVal value As Integer)
            If (Me.__top <> value) Then
                Me.SendPropertyChanging()
                Me.__top = value
                Me.SendPropertyChanged("_top")
            End If
        End Set
    End Property

    <Column(Name:="[_width]", Storage:="__width", DbType:="Int NOT NULL")> _
    Public Property _width() As Integer
        Get
            Return Me.__width
        End Get
        Set(ByVal value As Integer)
            If (Me.__width <> value) Then
                Me.SendPropertyChanging()
                Me.__width = value
                Me.SendPropertyChanged("_width")
            End If
        End Set
    End Property

    <Column(Name:="[_height]", Storage:="__height", DbType:="Int NOT NULL")> _
    Public Property _height() As Integer
        Get
            Return Me.__height
        End Get
        Set(ByVal value As Integer)
            If (Me.__height <> value) Then
                Me.SendPropertyChanging()
                Me.__height = value
                Me.SendPropertyChanged("_height")
            End If
        End Set
    End Property

    <Column(Storage:="_options", DbType:="VarChar(MAX)")> _
    Public Property options() As String
        Get
            Return Me._options
        End Get
        Set(ByVal value As String)
            ' String.Equals accepts Nothing on either side, so setting Nothing over Nothing raises
            ' no events.
            If (String.Equals(Me._options, value) = False) Then
                Me.SendPropertyChanging()
                Me._options = value
                Me.SendPropertyChanged("options")
            End If
        End Set
    End Property

    <Association(Name:="Etiq_EtiqCtrl", Storage:="_Etiq", ThisKey:="idEtiq", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Etiq() As Etiq
        Get
            Return Me._Etiq.Entity
        End Get
        Set(ByVal value As Etiq)
            Dim previousValue As Etiq = Me._Etiq.Entity
            ' The second test also lets the first assignment through, even of Nothing or the same
            ' object, so that HasLoadedOrAssignedValue becomes true.
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Etiq.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                ' The reference is cleared before the old parent's collection is updated, so any
                ' callback into this setter during Remove finds no previous parent.
                If (Not (previousValue) Is Nothing) Then
                    Me._Etiq.Entity = Nothing
                    previousValue.EtiqCtrls.Remove(Me)
                End If
                Me._Etiq.Entity = value
                If (Not (value) Is Nothing) Then
                    value.EtiqCtrls.Add(Me)
                    ' The key field is written directly rather than through idEtiq, whose setter
                    ' would throw now that a reference is assigned; assigning a parent whose id is
                    ' 7 leaves idEtiq at 7.
                    Me._idEtiq = value.id
                Else
                    ' Detaching resets the key to 0, the default Integer.
                    Me._idEtiq = CType(Nothing, Integer)
                End If
                Me.SendPropertyChanged("Etiq")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the backing delegate VB creates for the event; it is Nothing
        ' while no handler is attached.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' Testing for handlers first means no PropertyChangedEventArgs is allocated when nobody
        ' listens.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Uses the same notification pattern as EtiqCtrl, but id is not database-generated, so it must be
''' set before the row is inserted.
''' </summary>
<Table(Name:="dbo.Colis")> _
Public Class Coli
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Private _id As Long
    Private _codeB_EAN As String
    Private _nom As String
    Private _pv As Decimal
    Private _qtt As Integer
    Private _grille As String
    Private _colisage As String

    Public Sub New()
        MyBase.New()
    End Sub

    <Column(Storage:="_id", DbType:="BigInt NOT NULL", IsPrimaryKey:=True)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            ' Comparing the result of = with False behaves the same as <> for these value types.
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_codeB_EAN", DbType:="VarChar(15)")> _
    Public Property codeB_EAN() As String
        Get
            Return Me._codeB_EAN
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._codeB_EAN, value) = False) Then
                Me.SendPropertyChanging()
                Me._codeB_EAN = value
                Me.SendPropertyChanged("codeB_EAN")
            End If
        End Set
    End Property

    <Column(Storage:="_nom", DbType:="VarChar(30)")> _
    Public Property nom() As String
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

    ''' <summary>
    ''' The column keeps two decimal places.
    ''' </summary>
    <Column(Storage:="_pv", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property pv() As Decimal
        Get
            Return Me._pv
        End Get
        Set(ByVal value As Decimal)
            If ((Me._pv = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._pv = value
                Me.SendPropertyChanged("pv")
            End If
        End Set
    End Property

    <Column(Storage:="_qtt", DbType:="Int NOT NULL")> _
    Public Property qtt() As Integer
        Get
            Return Me._qtt
        End Get
        Set(ByVal value As Integer)
            If ((Me._qtt = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._qtt = value
                Me.SendPropertyChanged("qtt")
            End If
        End Set
    End Property

    <Column(Storage:="_grille", DbType:="VarChar(500)")> _
    Public Property grille() As String
        Get
            Return Me._grille
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._grille, value) = False) Then
                Me.SendPropertyChanging()
                Me._grille = value
                Me.SendPropertyChanged("grille")
            End If
        End Set
    End Property

    <Column(Storage:="_colisage", DbType:="VarChar(500)")> _
    Public Property colisage() As String
        Get
            Return Me._colisage
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._colisage, value) = False) Then
                Me.SendPropertyChanging()
                Me._colisage = value
                Me.SendPropertyChanged("colisage")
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

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
