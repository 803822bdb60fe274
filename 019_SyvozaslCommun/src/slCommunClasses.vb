Imports System.Data.Linq.Mapping
Imports System.ComponentModel
Imports System.Data.Linq

''' <summary>
''' A message row. Its id comes from the database, and its destination Poste is reachable both as
''' the idPosteDest key and as the Poste reference.
''' </summary>
<Table(Name:="dbo.Message")>
Public Class Message
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' A single shared instance is reused for every PropertyChanging raise on any Message. Its
    ''' property name is empty, so listeners learn that something is about to change but not which
    ''' property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer
    Private _dateMsg As Date
    Private _idPosteDest As Integer
    Private _idPosteSend As Integer
    ''' <summary>
    ''' Nothing here is stored as SQL NULL, because the column is a nullable Int.
    ''' </summary>
    Private _idPrevMessage As Nullable(Of Integer)
    Private _title As String
    Private _message As String
    Private _lu As Boolean
    Private _type As Nullable(Of Integer)
    Private _mustPrint As Boolean

    Public Sub New()
        MyBase.New()
        ' Gives _Poste the structure's default value: no entity, and HasLoadedOrAssignedValue is
        ' False until a load or an assignment. The idPosteDest setter and the Poste setter both
        ' depend on that flag.
        Me._Poste = CType(Nothing, EntityRef(Of Poste))
    End Sub

    ''' <summary>
    ''' IsDbGenerated with AutoSync.OnInsert means the identity value assigned by the database is
    ''' read back into _id after the row is inserted.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' Assigning the value already held raises no events, so the entity is not reported as
            ' changed.
            If ((Me._id = value) = False) Then
                ' PropertyChanging fires before the field is overwritten so that a change tracker
                ' can still capture the old value.
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_dateMsg", DbType:="SmallDateTime NOT NULL")>
    Public Property dateMsg() As Date
        Get
            Return Me._dateMsg
        End Get
        Set(ByVal value As Date)
            If ((Me._dateMsg = value) = False) Then
                Me.SendPropertyChanging()
                Me._dateMsg = value
                Me.SendPropertyChanged("dateMsg")
            End If
        End Set
    End Property

    <Column(Storage:="_idPosteDest", DbType:="Int NOT NULL")>
    Public Property idPosteDest() As Integer
        Get
            Return Me._idPosteDest
        End Get
        Set(ByVal value As Integer)
            If ((Me._idPosteDest = value) = False) Then
                ' Once the Poste reference has been loaded or assigned, changing the raw key
                ' throws. Without this, the key and the reference could point at different rows.
                ' Change the destination through the Poste property instead.
                If Me._Poste.HasLoadedOrAssignedValue Then
                    Throw New Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idPosteDest = value
                Me.SendPropertyChanged("idPosteDest")
            End If
        End Set
    End Property

    <Column(Storage:="_idPosteSend", DbType:="Int NOT NULL")>
    Public Property idPosteSend() As Integer
        Get
            Return Me._idPosteSend
        End Get
        Set(ByVal value As Integer)
            ' idPosteSend has no association in this class, so it has no reference check, unlike
            ' idPosteDest.
            If ((Me._idPosteSend = value) = False) Then
                Me.SendPropertyChanging()
                Me._idPosteSend = value
                Me.SendPropertyChanged("idPosteSend")
            End If
        End Set
    End Property

    <Column(Storage:="_idPrevMessage", DbType:="Int")>
    Public Property idPrevMessage() As Nullable(Of Integer)
        Get
            Return Me._idPrevMessage
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Nullable Equals treats Nothing and Nothing as equal, and Nothing and 5 as different,
            ' so a change from or to NULL still raises events.
            If (Me._idPrevMessage.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._idPrevMessage = value
                Me.SendPropertyChanged("idPrevMessage")
            End If
        End Set
    End Property

    ''' <summary>
    ''' title is NOT NULL and VarChar(50) in the database. The setter itself checks neither nullness
    ''' nor length.
    ''' </summary>
    <Column(Storage:="_title", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)>
    Public Property title() As String
        Get
            Return Me._title
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side without throwing and
            ' compares ordinally, so a change that only alters letter case still counts as a
            ' change.
            If (String.Equals(Me._title, value) = False) Then
                Me.SendPropertyChanging()
                Me._title = value
                Me.SendPropertyChanged("title")
            End If
        End Set
    End Property

    <Column(Storage:="_message", DbType:="VarChar(1024)")>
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

    <Column(Storage:="_lu", DbType:="Bit NOT NULL")>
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

    <Column(Storage:="_type", DbType:="Int")>
    Public Property [type]() As Nullable(Of Integer)
        Get
            Return Me._type
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If (Me._type.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._type = value
                Me.SendPropertyChanged("type")
            End If
        End Set
    End Property

    <Column(Storage:="_mustPrint", DbType:="Bit NOT NULL")>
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
    ''' Holds the associated Poste together with the flag recording whether it has been loaded or
    ''' assigned. It is initialised in the constructor.
    ''' </summary>
    Private _Poste As EntityRef(Of Poste)

    ''' <summary>
    ''' Joins idPosteDest to Poste.id. With DeleteOnNull, setting Poste to Nothing on a tracked
    ''' Message marks that Message for deletion when changes are submitted.
    ''' </summary>
    <Association(Name:="Poste_Message", Storage:="_Poste", ThisKey:="idPosteDest", OtherKey:="id", IsForeignKey:=True, DeleteOnNull:=True, DeleteRule:="CASCADE")>
    Public Property Poste() As Poste
        Get
            Return Me._Poste.Entity
        End Get
        Set(ByVal value As Poste)
            Dim previousValue As Poste = Me._Poste.Entity
            ' The update runs when the value differs, or when nothing has been loaded or assigned
            ' yet. The first assignment is therefore recorded even if it matches the default
            ' Nothing.
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Poste.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                ' The reference is cleared before the old Poste's Messages.Remove is called. If
                ' that removal calls back into this setter with Nothing, the guard then finds no
                ' change and returns.
                If (Not (previousValue) Is Nothing) Then
                    Me._Poste.Entity = Nothing
                    previousValue.Messages.Remove(Me)
                End If
                Me._Poste.Entity = value
                If (Not (value) Is Nothing) Then
                    ' The new Poste's id is written straight into _idPosteDest. Going through the
                    ' idPosteDest setter would throw, because the reference now has an assigned
                    ' value. For example, assigning a Poste whose id is 7 leaves idPosteDest at 7.
                    value.Messages.Add(Me)
                    Me._idPosteDest = value.id
                Else
                    ' Assigning Nothing to an Integer field stores 0, so a detached Message
                    ' reports idPosteDest = 0.
                    Me._idPosteDest = Nothing
                End If
                ' Only "Poste" is announced here. No PropertyChanged is raised for idPosteDest,
                ' even though its value changed above.
                Me.SendPropertyChanged("Poste")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' PropertyChangingEvent is the backing field Visual Basic creates for the event. The check
    ''' skips the raise when nobody is subscribed.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If ((Me.PropertyChangingEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each call builds new args that carry the property name passed in by the setter.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Me.PropertyChangedEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class

''' <summary>
''' A category row mapped to dbo.Categorie, with an identity id, a name, an Int IdTva column and
''' four account-code columns. The class declares no associations.
''' </summary>
<Table(Name:="dbo.Categorie")>
Public Class Categorie
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs =
    New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    Private _nom As String

    ''' <summary>
    ''' A plain NOT NULL Int. No reference is declared for it in this class, so it can be changed
    ''' freely.
    ''' </summary>
    Private _IdTva As Integer

    ''' <summary>
    ''' The four account columns are nullable VarChar(13), so any of them may be Nothing.
    ''' </summary>
    Private _compteNat As String

    Private _compteExport As String

    Private _compteCE As String

    Private _compteFRExo As String

    ''' <summary>
    ''' The constructor has no association state to initialise, unlike the Message constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' As in Message, an identical value raises no events.
            If ((Me._id = value) = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)>
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(ByVal value As String)
            ' An ordinal, Nothing-tolerant comparison that gives the same change rule as the
            ' Message string properties.
            If (String.Equals(Me._nom, value) = False) Then
                Me.SendPropertyChanging()
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property

    <Column(Storage:="_IdTva", DbType:="Int NOT NULL")>
    Public Property IdTva() As Integer
        Get
            Return Me._IdTva
        End Get
        Set(ByVal value As Integer)
            If ((Me._IdTva = value) = False) Then
                Me.SendPropertyChanging()
                Me._IdTva = value
                Me.SendPropertyChanged("IdTva")
            End If
        End Set
    End Property

    <Column(Storage:="_compteNat", DbType:="VarChar(13)")>
    Public Property compteNat() As String
        Get
            Return Me._compteNat
        End Get
        Set(ByVal value As String)
            ' The same guard-then-notify sequence is repeated for each account column.
            If (String.Equals(Me._compteNat, value) = False) Then
                Me.SendPropertyChanging()
                Me._compteNat = value
                Me.SendPropertyChanged("compteNat")
            End If
        End Set
    End Property

    <Column(Storage:="_compteExport", DbType:="VarChar(13)")>
    Public Property compteExport() As String
        Get
            Return Me._compteExport
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._compteExport, value) = False) Then
                Me.SendPropertyChanging()
                Me._compteExport = value
                Me.SendPropertyChanged("compteExport")
            End If
        End Set
    End Property

    <Column(Storage:="_compteCE", DbType:="VarChar(13)")>
    Public Property compteCE() As String
        Get
            Return Me._compteCE
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._compteCE, value) = False) Then
                Me.SendPropertyChanging()
                Me._compteCE = value
                Me.SendPropertyChanged("compteCE")
            End If
        End Set
    End Property

    <Column(Storage:="_compteFRExo", DbType:="VarChar(13)")>
    Public Property compteFRExo() As String
        Get
            Return Me._compteFRExo
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._compteFRExo, value) = False) Then
                Me.SendPropertyChanging()
                Me._compteFRExo = value
                Me.SendPropertyChanged("compteFRExo")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' These are the same notification helpers as in Message, with one shared empty Changing args
    ''' instance per class.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If ((Me.PropertyChangingEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Me.PropertyChangedEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class

''' <summary>
''' A named binary image row. Id is the primary key but is not database-generated, so the caller
''' must set it before an insert.
''' </summary>
<Table(Name:="dbo.ImageStorage")>
Public Class ImageStorage
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Private _Id As Integer

    Private _Nom As String

    ''' <summary>
    ''' Wraps the VarBinary(MAX) column. Nothing corresponds to a NULL image.
    ''' </summary>
    Private _Image As System.Data.Linq.Binary

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' There is no IsDbGenerated or AutoSync here, so the Id the caller sets is the Id that gets
    ''' written.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Id", DbType:="Int NOT NULL", IsPrimaryKey:=True)>
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            If ((Me._Id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._Id = value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Nom", DbType:="VarChar(256)")>
    Public Property Nom() As String
        Get
            Return Me._Nom
        End Get
        Set(ByVal value As String)
            ' The same ordinal comparison that accepts Nothing, applied to the name.
            If (String.Equals(Me._Nom, value) = False) Then
                Me.SendPropertyChanging()
                Me._Nom = value
                Me.SendPropertyChanged("Nom")
            End If
        End Set
    End Property

    ''' <summary>
    ''' UpdateCheck.Never leaves this column out of optimistic concurrency checks, so a large image
    ''' is never compared during an update.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Image", DbType:="VarBinary(MAX)", CanBeNull:=True, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Image() As System.Data.Linq.Binary
        Get
            Return Me._Image
        End Get
        Set(ByVal value As System.Data.Linq.Binary)
            ' Object.Equals handles Nothing on either side and otherwise defers to Binary's own
            ' Equals.
            If (Object.Equals(Me._Image, value) = False) Then
                Me.SendPropertyChanging()
                Me._Image = value
                Me.SendPropertyChanged("Image")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' As in the other two classes, the event is raised only when there are subscribers, using this
    ''' class's shared empty args.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If ((Me.PropertyChangingEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The name passed here matches the property's public name, such as "Image".
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Me.PropertyChangedEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
