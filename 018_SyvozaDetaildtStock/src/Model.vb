' Maps a row of the dbo.Model table to an object through LINQ to SQL attributes. Each column
' property reads and writes a private backing field named in its Storage attribute. When a setter
' gets a different value, it raises PropertyChanging before the assignment and PropertyChanged
' with the property name after it, so a DataContext can track edits through these events. Articles
' holds the one-to-many association to Article rows. Its attach and detach callbacks keep each
' Article's Model reference in step with membership of the set.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table(name:="dbo.Model")>
Public Class Model
    Implements ComponentModel.INotifyPropertyChanging, ComponentModel.INotifyPropertyChanged
    ' Methods
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    Public Sub New()
        ' Built in the constructor so Articles is never Nothing; the EntitySet calls
        ' attach_Articles for each Article added and detach_Articles for each one removed.
        Me._Articles = New EntitySet(Of Article)(New Action(Of Article)(AddressOf Me.attach_Articles), New Action(Of Article)(AddressOf Me.detach_Articles))
    End Sub

    ''' <summary>
    ''' PropertyChanging is raised before the child is touched, so listeners see this Model as about
    ''' to change; setting entity.Model then makes the Article point back at this Model.
    ''' </summary>
    Private Sub attach_Articles(ByVal entity As Article)
        Me.SendPropertyChanging()
        entity.Model = Me
    End Sub

    ''' <summary>
    ''' Clearing entity.Model breaks the Article's side of the link after listeners have been told
    ''' this Model is changing.
    ''' </summary>
    Private Sub detach_Articles(ByVal entity As Article)
        Me.SendPropertyChanging()
        entity.Model = Nothing
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        ' PropertyChangedEvent is the backing delegate of the PropertyChanged event and stays
        ' Nothing until a handler is attached, so the test skips creating event args nobody
        ' receives.
        If (Not PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanging()
        If (Not PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ' Properties
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert,  DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' The Column attribute marks id as a database identity with AutoSync on insert, so the
            ' generated value is read back into _id after an insert; the inequality test keeps a
            ' same-value assignment from raising events.
            If (Me._id <> value) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column is NOT NULL and CanBeNull is False, so nom must hold a string before the row is
    ''' written; the setter itself accepts Nothing.
    ''' </summary>
    <Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side: Nothing to Nothing is no
            ' change, but Nothing to an empty string counts as one and raises both events.
            If (Not String.Equals(Me._nom, value)) Then
                Me.SendPropertyChanging()
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property

    <Column(Storage:="_idSCat", DbType:="Int NOT NULL")> _
    Public Property idSCat() As Integer
        Get
            Return Me._idSCat
        End Get
        Set(ByVal value As Integer)
            If (Me._idSCat <> value) Then
                Me.SendPropertyChanging()
                Me._idSCat = value
                Me.SendPropertyChanged("idSCat")
            End If
        End Set
    End Property

    <Column(Storage:="_idFourn", DbType:="Int NOT NULL")> _
    Public Property idFourn() As Integer
        Get
            Return Me._idFourn
        End Get
        Set(ByVal value As Integer)
            If (Me._idFourn <> value) Then
                Me.SendPropertyChanging()
                Me._idFourn = value
                Me.SendPropertyChanged("idFourn")
            End If
        End Set
    End Property

    <Column(Storage:="_imageFile", DbType:="VarChar(256)")> _
    Public Property imageFile() As String
        Get
            Return Me._imageFile
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._imageFile, value)) Then
                Me.SendPropertyChanging()
                Me._imageFile = value
                Me.SendPropertyChanged("imageFile")
            End If
        End Set
    End Property

    <Column(Storage:="_idGri1", DbType:="Int NOT NULL")> _
    Public Property idGri1() As Integer
        Get
            Return Me._idGri1
        End Get
        Set(ByVal value As Integer)
            If (Me._idGri1 <> value) Then
                Me.SendPropertyChanging()
                Me._idGri1 = value
                Me.SendPropertyChanged("idGri1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike idGri1, this column allows NULL, so the property is Integer? and Nothing stands for a
    ''' NULL value.
    ''' </summary>
    <Column(Storage:="_idGri2", DbType:="Int")> _
    Public Property idGri2() As Integer?
        Get
            Return Me._idGri2
        End Get
        Set(ByVal value As Integer?)
            ' Nullable Equals treats two Nothing values as equal, but Nothing and 0 as different,
            ' so changing Nothing to 0 raises both events.
            If (Not Me._idGri2.Equals(value)) Then
                Me.SendPropertyChanging()
                Me._idGri2 = value
                Me.SendPropertyChanged("idGri2")
            End If
        End Set
    End Property

    <Column(Storage:="_observations", DbType:="VarChar(255)")> _
    Public Property observations() As String
        Get
            Return Me._observations
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._observations, value)) Then
                Me.SendPropertyChanging()
                Me._observations = value
                Me.SendPropertyChanged("observations")
            End If
        End Set
    End Property

    <Column(Storage:="_visible", DbType:="Bit NOT NULL")> _
    Public Property visible() As Boolean
        Get
            Return Me._visible
        End Get
        Set(ByVal value As Boolean)
            If (Me._visible <> value) Then
                Me.SendPropertyChanging()
                Me._visible = value
                Me.SendPropertyChanged("visible")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter does no length check; the 13-character limit of VarChar(13) is applied only when
    ''' the row reaches the database.
    ''' </summary>
    <Column(Storage:="_compteNat", DbType:="VarChar(13)")> _
    Public Property compteNat() As String
        Get
            Return Me._compteNat
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._compteNat, value)) Then
                Me.SendPropertyChanging()
                Me._compteNat = value
                Me.SendPropertyChanged("compteNat")
            End If
        End Set
    End Property

    <Column(Storage:="_compteExport", DbType:="VarChar(13)")> _
    Public Property compteExport() As String
        Get
            Return Me._compteExport
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._compteExport, value)) Then
                Me.SendPropertyChanging()
                Me._compteExport = value
                Me.SendPropertyChanged("compteExport")
            End If
        End Set
    End Property

    <Column(Storage:="_compteCE", DbType:="VarChar(13)")> _
    Public Property compteCE() As String
        Get
            Return Me._compteCE
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._compteCE, value)) Then
                Me.SendPropertyChanging()
                Me._compteCE = value
                Me.SendPropertyChanged("compteCE")
            End If
        End Set
    End Property

    <Column(Storage:="_compteFRExo", DbType:="VarChar(13)")> _
    Public Property compteFRExo() As String
        Get
            Return Me._compteFRExo
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._compteFRExo, value)) Then
                Me.SendPropertyChanging()
                Me._compteFRExo = value
                Me.SendPropertyChanged("compteFRExo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Decimal(19,2) column keeps two decimal places, while the in-memory value keeps whatever
    ''' scale was assigned until the row is written and reloaded.
    ''' </summary>
    <Column(Storage:="_poids", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property poids() As Decimal
        Get
            Return Me._poids
        End Get
        Set(ByVal value As Decimal)
            ' Decimal comparison is by value, so assigning 1.00 when 1.0 is stored counts as no
            ' change and raises no events.
            If (Me._poids <> value) Then
                Me.SendPropertyChanging()
                Me._poids = value
                Me.SendPropertyChanged("poids")
            End If
        End Set
    End Property

    <Column(Storage:="_volume", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property volume() As Decimal
        Get
            Return Me._volume
        End Get
        Set(ByVal value As Decimal)
            If (Me._volume <> value) Then
                Me.SendPropertyChanging()
                Me._volume = value
                Me.SendPropertyChanged("volume")
            End If
        End Set
    End Property

    <Column(Storage:="_PA", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property PA() As Decimal
        Get
            Return Me._PA
        End Get
        Set(ByVal value As Decimal)
            If (Me._PA <> value) Then
                Me.SendPropertyChanging()
                Me._PA = value
                Me.SendPropertyChanged("PA")
            End If
        End Set
    End Property

    <Column(Storage:="_PV", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property PV() As Decimal
        Get
            Return Me._PV
        End Get
        Set(ByVal value As Decimal)
            If (Me._PV <> value) Then
                Me.SendPropertyChanging()
                Me._PV = value
                Me.SendPropertyChanged("PV")
            End If
        End Set
    End Property


    <Column(Storage:="_unite", DbType:="SmallInt")> _
    Public Property unite() As Short?
        Get
            Return Me._unite
        End Get
        Set(ByVal value As Short?)
            ' As with idGri2, Nothing and 0 compare as different, and two Nothing values compare
            ' as equal.
            If (Not Me._unite.Equals(value)) Then
                Me.SendPropertyChanging()
                Me._unite = value
                Me.SendPropertyChanged("unite")
            End If
        End Set
    End Property

    <Column(Storage:="_qttMat", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property qttMat() As Decimal
        Get
            Return Me._qttMat
        End Get
        Set(ByVal value As Decimal)
            If (Me._qttMat <> value) Then
                Me.SendPropertyChanging()
                Me._qttMat = value
                Me.SendPropertyChanged("qttMat")
            End If
        End Set
    End Property

    <Column(Storage:="_reference", DbType:="VarChar(255)")> _
    Public Property reference() As String
        Get
            Return Me._reference
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._reference, value)) Then
                Me.SendPropertyChanging()
                Me._reference = value
                Me.SendPropertyChanged("reference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' An Article belongs to this set when its idMod equals this Model's id.
    ''' </summary>
    <Association(Name:="Model_Article", Storage:="_Articles", OtherKey:="idMod", ThisKey:="id")> _
    Public Property Articles() As EntitySet(Of Article)
        Get
            Return Me._Articles
        End Get
        Set(ByVal value As EntitySet(Of Article))
            ' Assign copies the items of value into the existing EntitySet rather than replacing
            ' the instance, so the attach and detach callbacks wired in the constructor stay in
            ' effect.
            Me._Articles.Assign(value)
        End Set
    End Property

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Public Event PropertyChanging As ComponentModel.PropertyChangingEventHandler Implements ComponentModel.INotifyPropertyChanging.PropertyChanging

    ''' <summary>
    ''' LINQ to SQL fills these fields directly through the Storage mapping when it loads a row, so
    ''' loading raises no change events.
    ''' </summary>
    Private _id As Integer
    Private _nom As String
    Private _idSCat As Integer
    Private _idFourn As Integer
    Private _imageFile As String
    Private _idGri1 As Integer
    Private _idGri2 As Nullable(Of Integer)
    Private _observations As String
    Private _visible As Boolean
    Private _compteNat As String
    Private _compteExport As String
    Private _compteCE As String
    Private _compteFRExo As String
    Private _poids As Decimal
    Private _volume As Decimal
    Private _PA As Decimal
    Private _PV As Decimal
    Private _unite As Short?
    Private _qttMat As Decimal
    Private _reference As String


    Private _Articles As EntitySet(Of Article)

End Class
