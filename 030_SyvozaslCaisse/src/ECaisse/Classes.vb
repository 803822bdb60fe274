' Maps three SQL Server tables (dbo.Client, dbo.BonMairie, dbo.AvAc) to LINQ to SQL entity classes
' whose properties are the columns, described by Table, Column and Association attributes. Every
' property setter first compares the new value with the stored one and, only when they differ,
' raises PropertyChanging, writes the field and then raises PropertyChanged with the property
' name, so a DataContext can track edits. Client and BonMairie also hold EntityRef links to
' FournMag. Their association setters update the back-reference on the FournMag side and copy its
' id into the matching key field. Once such a link is loaded or assigned, the key property itself
' refuses a different value.
Imports C1.C1Excel
Imports System.Math
Imports System.drawing
Imports System.data.linq.mapping
Imports System.Data.Linq
Imports System.ComponentModel


Namespace ECaisse
''' <summary>
''' Row of dbo.Client keyed by idFournMag, which is both the primary key and the foreign key to
''' FournMag. The FournMag side holds a single Client reference instead of a collection, so each
''' FournMag links to at most one Client through this association.
''' </summary>
<Table(Name:="dbo.Client")> _
Public Class Client
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' Written by the idFournMag setter and also directly by the FournMag setter, which skips the
    ''' foreign-key guard on the property.
    ''' </summary>
    Private _idFournMag As Integer
    Private _idPays As Nullable(Of Integer)
    Private _idAgent As Nullable(Of Integer)
    Private _devise As String
    Private _modeRegl As String
    Private _encours As Nullable(Of Decimal)
    Private _livrAdresse As String
    Private _livrAdresse2 As String
    Private _livrCodePostal As String
    Private _livrVille As String
    Private _livrPays As String
    Private _numClient As String
    Private _priorite As Nullable(Of Byte)
    Private _idZone As Nullable(Of Integer)
    Private _dateMandat As Nullable(Of Date)
    Private _typeMandat As Integer
    ''' <summary>
    ''' Lazy or assigned link to the FournMag whose id equals _idFournMag; its
    ''' HasLoadedOrAssignedValue flag decides whether idFournMag may still be edited directly.
    ''' </summary>
    Private _FournMag As EntityRef(Of FournMag)

    ''' <summary>
    ''' Raised before any column or association value changes, so a change tracker can save the
    ''' original state first.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging event,
    ''' so handlers learn that the object is about to change but not which property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Public Sub New()
        MyBase.New()
        ' The default EntityRef holds no entity and reports nothing loaded or assigned, which
        ' leaves idFournMag freely settable until the association is used.
        Me._FournMag = CType(Nothing, EntityRef(Of FournMag))
    End Sub

    <Column(Storage:="_idFournMag", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idFournMag() As Integer
        Get
            Return Me._idFournMag
        End Get
        Set(value As Integer)
            ' Setting the same key again does nothing, even with the association loaded, because
            ' the equality test comes before the guard.
            If Me._idFournMag <> value Then
                ' After FournMag has been loaded or assigned, a new key would disagree with the
                ' linked entity, so the change is refused. For example, with a linked FournMag of
                ' id 7, setting idFournMag to 8 throws
                ' ForeignKeyReferenceAlreadyHasValueException. Change the FournMag property
                ' instead.
                If Me._FournMag.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                ' The notification must come before the write so that listeners still see the old
                ' value.
                Me.SendPropertyChanging()
                Me._idFournMag = value
                Me.SendPropertyChanged("idFournMag")
            End If
        End Set
    End Property

    <Column(Storage:="_idPays", DbType:="Int")> _
    Public Property idPays() As Nullable(Of Integer)
        Get
            Return Me._idPays
        End Get
        Set(value As Nullable(Of Integer))
            ' Nullable Equals treats two Nothing values as equal and Nothing as different from 0,
            ' so clearing an already empty idPays raises no events, but moving it from Nothing to
            ' 0 does.
            If Not Me._idPays.Equals(value) Then
                Me.SendPropertyChanging()
                Me._idPays = value
                Me.SendPropertyChanged("idPays")
            End If
        End Set
    End Property

    <Column(Storage:="_idAgent", DbType:="Int")> _
    Public Property idAgent() As Nullable(Of Integer)
        Get
            Return Me._idAgent
        End Get
        Set(value As Nullable(Of Integer))
            If Not Me._idAgent.Equals(value) Then
                Me.SendPropertyChanging()
                Me._idAgent = value
                Me.SendPropertyChanged("idAgent")
            End If
        End Set
    End Property

    <Column(Storage:="_devise", DbType:="VarChar(25)")> _
    Public Property devise() As String
        Get
            Return Me._devise
        End Get
        Set(value As String)
            ' The shared String.Equals accepts Nothing on either side and compares ordinally and
            ' case-sensitively. "eur" replacing "EUR" counts as a change, and Nothing versus ""
            ' also counts as one.
            If Not String.Equals(Me._devise, value) Then
                Me.SendPropertyChanging()
                Me._devise = value
                Me.SendPropertyChanged("devise")
            End If
        End Set
    End Property

    <Column(Storage:="_modeRegl", DbType:="VarChar(25)")> _
    Public Property modeRegl() As String
        Get
            Return Me._modeRegl
        End Get
        Set(value As String)
            If Not String.Equals(Me._modeRegl, value) Then
                Me.SendPropertyChanging()
                Me._modeRegl = value
                Me.SendPropertyChanged("modeRegl")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable decimal column with two decimal places in the database. Nothing and 0 are distinct
    ''' states here.
    ''' </summary>
    <Column(Storage:="_encours", DbType:="Decimal(19,2)")> _
    Public Property encours() As Nullable(Of Decimal)
        Get
            Return Me._encours
        End Get
        Set(value As Nullable(Of Decimal))
            If Not Me._encours.Equals(value) Then
                Me.SendPropertyChanging()
                Me._encours = value
                Me.SendPropertyChanged("encours")
            End If
        End Set
    End Property

    <Column(Storage:="_livrAdresse", DbType:="VarChar(50)")> _
    Public Property livrAdresse() As String
        Get
            Return Me._livrAdresse
        End Get
        Set(value As String)
            If Not String.Equals(Me._livrAdresse, value) Then
                Me.SendPropertyChanging()
                Me._livrAdresse = value
                Me.SendPropertyChanged("livrAdresse")
            End If
        End Set
    End Property

    <Column(Storage:="_livrAdresse2", DbType:="VarChar(50)")> _
    Public Property livrAdresse2() As String
        Get
            Return Me._livrAdresse2
        End Get
        Set(value As String)
            If Not String.Equals(Me._livrAdresse2, value) Then
                Me.SendPropertyChanging()
                Me._livrAdresse2 = value
                Me.SendPropertyChanged("livrAdresse2")
            End If
        End Set
    End Property

    <Column(Storage:="_livrCodePostal", DbType:="VarChar(10)")> _
    Public Property livrCodePostal() As String
        Get
            Return Me._livrCodePostal
        End Get
        Set(value As String)
            If Not String.Equals(Me._livrCodePostal, value) Then
                Me.SendPropertyChanging()
                Me._livrCodePostal = value
                Me.SendPropertyChanged("livrCodePostal")
            End If
        End Set
    End Property

    <Column(Storage:="_livrVille", DbType:="VarChar(32)")> _
    Public Property livrVille() As String
        Get
            Return Me._livrVille
        End Get
        Set(value As String)
            If Not String.Equals(Me._livrVille, value) Then
                Me.SendPropertyChanging()
                Me._livrVille = value
                Me.SendPropertyChanged("livrVille")
            End If
        End Set
    End Property

    <Column(Storage:="_livrPays", DbType:="VarChar(20)")> _
    Public Property livrPays() As String
        Get
            Return Me._livrPays
        End Get
        Set(value As String)
            If Not String.Equals(Me._livrPays, value) Then
                Me.SendPropertyChanging()
                Me._livrPays = value
                Me.SendPropertyChanged("livrPays")
            End If
        End Set
    End Property

    ''' <summary>
    ''' numClient is a plain string column with no uniqueness or format check in this class. Its
    ''' only limit is the VarChar(15) size declared for the database.
    ''' </summary>
    <Column(Storage:="_numClient", DbType:="VarChar(15)")> _
    Public Property numClient() As String
        Get
            Return Me._numClient
        End Get
        Set(value As String)
            If Not String.Equals(Me._numClient, value) Then
                Me.SendPropertyChanging()
                Me._numClient = value
                Me.SendPropertyChanged("numClient")
            End If
        End Set
    End Property

    ''' <summary>
    ''' TinyInt maps to Byte, so priorite can only hold Nothing or 0 to 255.
    ''' </summary>
    <Column(Storage:="_priorite", DbType:="TinyInt")> _
    Public Property priorite() As Nullable(Of Byte)
        Get
            Return Me._priorite
        End Get
        Set(value As Nullable(Of Byte))
            If Not Me._priorite.Equals(value) Then
                Me.SendPropertyChanging()
                Me._priorite = value
                Me.SendPropertyChanged("priorite")
            End If
        End Set
    End Property

    <Column(Storage:="_idZone", DbType:="Int")> _
    Public Property idZone() As Nullable(Of Integer)
        Get
            Return Me._idZone
        End Get
        Set(value As Nullable(Of Integer))
            If Not Me._idZone.Equals(value) Then
                Me.SendPropertyChanging()
                Me._idZone = value
                Me.SendPropertyChanged("idZone")
            End If
        End Set
    End Property

    ''' <summary>
    ''' SmallDateTime is stored by SQL Server to the minute, so seconds set here do not survive a
    ''' round trip through the database.
    ''' </summary>
    <Column(Storage:="_dateMandat", DbType:="SmallDateTime")> _
    Public Property dateMandat() As Nullable(Of Date)
        Get
            Return Me._dateMandat
        End Get
        Set(value As Nullable(Of Date))
            If Not Me._dateMandat.Equals(value) Then
                Me.SendPropertyChanging()
                Me._dateMandat = value
                Me.SendPropertyChanged("dateMandat")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Non-nullable column: a new Client starts with typeMandat 0 unless it is set.
    ''' </summary>
    <Column(Storage:="_typeMandat", DbType:="Int NOT NULL")> _
    Public Property typeMandat() As Integer
        Get
            Return Me._typeMandat
        End Get
        Set(value As Integer)
            If Me._typeMandat <> value Then
                Me.SendPropertyChanging()
                Me._typeMandat = value
                Me.SendPropertyChanged("typeMandat")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The FournMag side of this association is a single Client property, as the setter below shows
    ''' by assigning value.Client.
    ''' </summary>
    <Association(Name:="FournMag_Client", Storage:="_FournMag", ThisKey:="idFournMag", OtherKey:="id", IsForeignKey:=True)> _
    Public Property FournMag() As FournMag
        Get
            Return Me._FournMag.Entity
        End Get
        Set(value As FournMag)
            Dim previousValue As FournMag = Me._FournMag.Entity
            ' The setter runs when the entity changes, and also when nothing has yet been loaded
            ' or assigned. Assigning Nothing to a fresh Client therefore still marks the link as
            ' assigned, which then locks idFournMag.
            If Not Object.Equals(previousValue, value) OrElse Not Me._FournMag.HasLoadedOrAssignedValue Then
                Me.SendPropertyChanging()
                ' Detach from the previous FournMag by clearing this side's reference first and
                ' then the other side's Client, so the two ends no longer point at each other.
                If previousValue IsNot Nothing Then
                    Me._FournMag.Entity = Nothing
                    previousValue.Client = Nothing
                End If
                Me._FournMag.Entity = value
                If value IsNot Nothing Then
                    ' Linking both ends and writing the key field directly (not through
                    ' idFournMag) avoids the foreign-key guard, which would throw now that the
                    ' reference holds a value.
                    value.Client = Me
                    Me._idFournMag = value.id
                Else
                    ' Clearing the association resets the key to 0. Because 0 is not Nothing, the
                    ' row keeps a non-null key value.
                    Me._idFournMag = 0
                End If
                Me.SendPropertyChanged("FournMag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' PropertyChangingEvent is the delegate field that Visual Basic creates behind the event.
    ''' Testing it skips the raise when there are no subscribers. Overridable lets a subclass
    ''' intercept every notification.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If PropertyChangingEvent IsNot Nothing Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' A new PropertyChangedEventArgs is built for each call, so the property name reaches
    ''' subscribers.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If PropertyChangedEvent IsNot Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Row of dbo.BonMairie with two separate foreign keys to FournMag. IdClientMairie goes with the
''' FournMag association and the BonMairies collection, and idMag goes with FournMag1 and
''' BonMairies1.
''' </summary>
<Table(Name:="dbo.BonMairie")> _
Public Class BonMairie
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private _Id As Integer
    Private _IdClientMairie As Integer
    Private _numero As String
    Private _montantInitial As Decimal
    Private _montantRestant As Decimal
    Private _montantFacture As Decimal
    Private _nomClient As String
    Private _telClient As String
    Private _dateSaisie As Date
    Private _avoirs As String
    Private _idMag As Integer
    ''' <summary>
    ''' Link for IdClientMairie. The property names do not follow the key names, so check which
    ''' EntityRef guards which key.
    ''' </summary>
    Private _FournMag As EntityRef(Of FournMag)
    ''' <summary>
    ''' Link for idMag, reached through FournMag1.
    ''' </summary>
    Private _FournMag1 As EntityRef(Of FournMag)

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Public Sub New()
        MyBase.New()
        Me._FournMag = CType(Nothing, EntityRef(Of FournMag))
        Me._FournMag1 = CType(Nothing, EntityRef(Of FournMag))
    End Sub

    ''' <summary>
    ''' Identity column: the database generates the value on insert and AutoSync.OnInsert copies it
    ''' back into Id after SubmitChanges. A new object reads 0 until then.
    ''' </summary>
    <Column(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(value As Integer)
            If Me._Id <> value Then
                Me.SendPropertyChanging()
                Me._Id = value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property

    <Column(Storage:="_IdClientMairie", DbType:="Int NOT NULL")> _
    Public Property IdClientMairie() As Integer
        Get
            Return Me._IdClientMairie
        End Get
        Set(value As Integer)
            If Me._IdClientMairie <> value Then
                ' IdClientMairie is guarded by _FournMag, not by _FournMag1, so it only locks once
                ' the FournMag association is loaded or assigned.
                If Me._FournMag.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._IdClientMairie = value
                Me.SendPropertyChanged("IdClientMairie")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull False marks the column as required. A new BonMairie starts with Nothing here, so
    ''' numero, nomClient, telClient and avoirs have to be set before the row is inserted.
    ''' </summary>
    <Column(Storage:="_numero", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property numero() As String
        Get
            Return Me._numero
        End Get
        Set(value As String)
            If Not String.Equals(Me._numero, value) Then
                Me.SendPropertyChanging()
                Me._numero = value
                Me.SendPropertyChanged("numero")
            End If
        End Set
    End Property

    ''' <summary>
    ''' montantInitial, montantRestant and montantFacture are set independently. No code in this
    ''' class keeps the remaining amount consistent with the other two.
    ''' </summary>
    <Column(Storage:="_montantInitial", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property montantInitial() As Decimal
        Get
            Return Me._montantInitial
        End Get
        Set(value As Decimal)
            If Me._montantInitial <> value Then
                Me.SendPropertyChanging()
                Me._montantInitial = value
                Me.SendPropertyChanged("montantInitial")
            End If
        End Set
    End Property

    <Column(Storage:="_montantRestant", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property montantRestant() As Decimal
        Get
            Return Me._montantRestant
        End Get
        Set(value As Decimal)
            If Me._montantRestant <> value Then
                Me.SendPropertyChanging()
                Me._montantRestant = value
                Me.SendPropertyChanged("montantRestant")
            End If
        End Set
    End Property

    <Column(Storage:="_montantFacture", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property montantFacture() As Decimal
        Get
            Return Me._montantFacture
        End Get
        Set(value As Decimal)
            If Me._montantFacture <> value Then
                Me.SendPropertyChanging()
                Me._montantFacture = value
                Me.SendPropertyChanged("montantFacture")
            End If
        End Set
    End Property

    <Column(Storage:="_nomClient", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property nomClient() As String
        Get
            Return Me._nomClient
        End Get
        Set(value As String)
            If Not String.Equals(Me._nomClient, value) Then
                Me.SendPropertyChanging()
                Me._nomClient = value
                Me.SendPropertyChanged("nomClient")
            End If
        End Set
    End Property

    <Column(Storage:="_telClient", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property telClient() As String
        Get
            Return Me._telClient
        End Get
        Set(value As String)
            If Not String.Equals(Me._telClient, value) Then
                Me.SendPropertyChanging()
                Me._telClient = value
                Me.SendPropertyChanged("telClient")
            End If
        End Set
    End Property

    ''' <summary>
    ''' SmallDateTime NOT NULL: the value is kept to the minute, and a new object starts with the
    ''' default Date unless it is set.
    ''' </summary>
    <Column(Storage:="_dateSaisie", DbType:="SmallDateTime NOT NULL")> _
    Public Property dateSaisie() As Date
        Get
            Return Me._dateSaisie
        End Get
        Set(value As Date)
            If Me._dateSaisie <> value Then
                Me.SendPropertyChanging()
                Me._dateSaisie = value
                Me.SendPropertyChanged("dateSaisie")
            End If
        End Set
    End Property

    ''' <summary>
    ''' avoirs is stored as one string of up to 250 characters. This class applies no structure to
    ''' it.
    ''' </summary>
    <Column(Storage:="_avoirs", DbType:="VarChar(250) NOT NULL", CanBeNull:=False)> _
    Public Property avoirs() As String
        Get
            Return Me._avoirs
        End Get
        Set(value As String)
            If Not String.Equals(Me._avoirs, value) Then
                Me.SendPropertyChanging()
                Me._avoirs = value
                Me.SendPropertyChanged("avoirs")
            End If
        End Set
    End Property

    <Column(Storage:="_idMag", DbType:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(value As Integer)
            If Me._idMag <> value Then
                ' idMag is locked by _FournMag1, the link read through FournMag1.
                If Me._FournMag1.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps IdClientMairie to FournMag.id. The other side keeps a BonMairies collection, so one
    ''' FournMag can hold many BonMairie rows through this key.
    ''' </summary>
    <Association(Name:="FournMag_BonMairie", Storage:="_FournMag", ThisKey:="IdClientMairie", OtherKey:="id", IsForeignKey:=True)> _
    Public Property FournMag() As FournMag
        Get
            Return Me._FournMag.Entity
        End Get
        Set(value As FournMag)
            Dim previousValue As FournMag = Me._FournMag.Entity
            ' As in Client, the body also runs on the first assignment, even of Nothing, so that
            ' the link becomes marked as assigned.
            If Not Object.Equals(previousValue, value) OrElse Not Me._FournMag.HasLoadedOrAssignedValue Then
                Me.SendPropertyChanging()
                If previousValue IsNot Nothing Then
                    Me._FournMag.Entity = Nothing
                    ' The row leaves the old FournMag's BonMairies collection before joining the
                    ' new one, so it is not listed under two entities.
                    previousValue.BonMairies.Remove(Me)
                End If
                Me._FournMag.Entity = value
                If value IsNot Nothing Then
                    value.BonMairies.Add(Me)
                    ' The key is copied straight into the field because the IdClientMairie setter
                    ' would now throw. For example, assigning a FournMag with id 12 sets
                    ' IdClientMairie to 12 and adds this row to that entity's BonMairies.
                    Me._IdClientMairie = value.id
                Else
                    ' Without a linked entity the key falls back to 0.
                    Me._IdClientMairie = 0
                End If
                Me.SendPropertyChanged("FournMag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second association to the same type, through idMag and the BonMairies1 collection. It
    ''' mirrors the FournMag setter but touches only _FournMag1 and _idMag.
    ''' </summary>
    <Association(Name:="FournMag_BonMairie1", Storage:="_FournMag1", ThisKey:="idMag", OtherKey:="id", IsForeignKey:=True)> _
    Public Property FournMag1() As FournMag
        Get
            Return Me._FournMag1.Entity
        End Get
        Set(value As FournMag)
            Dim previousValue As FournMag = Me._FournMag1.Entity
            If Not Object.Equals(previousValue, value) OrElse Not Me._FournMag1.HasLoadedOrAssignedValue Then
                Me.SendPropertyChanging()
                If previousValue IsNot Nothing Then
                    Me._FournMag1.Entity = Nothing
                    ' Removal from BonMairies1 comes before the new link is set, so the row stays
                    ' in only one FournMag's BonMairies1.
                    previousValue.BonMairies1.Remove(Me)
                End If
                Me._FournMag1.Entity = value
                If value IsNot Nothing Then
                    value.BonMairies1.Add(Me)
                    ' The same bypass of the guarded setter as above, here for idMag. Clearing
                    ' FournMag1 resets idMag to 0.
                    Me._idMag = value.id
                Else
                    Me._idMag = 0
                End If
                Me.SendPropertyChanged("FournMag1")
            End If
        End Set
    End Property

    Protected Overridable Sub SendPropertyChanging()
        If PropertyChangingEvent IsNot Nothing Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The property name passed in is the one bound code will see, so it must match the property
    ''' name exactly.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If PropertyChangedEvent IsNot Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Row of dbo.AvAc. Unlike the other two classes it declares no associations, so idMag, idTicket,
''' idArt and idTicketUtil are plain columns with no foreign-key guard.
''' </summary>
<Table(Name:="dbo.AvAc")> _
Public Class AvAc
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private _id As Integer
    Private _idMag As Integer
    Private _montant As Decimal
    Private _client As String
    Private _dateAvAc As Date
    Private _idTicket As Integer
    Private _idArt As Nullable(Of Long)
    Private _idTicketUtil As Nullable(Of Integer)
    Private _obs As String
    Private _isCadeau As Nullable(Of Boolean)
    ''' <summary>
    ''' isCadeau and isBonMairie are nullable flags, so each has three states (Nothing, False, True)
    ''' that callers must tell apart.
    ''' </summary>
    Private _isBonMairie As Nullable(Of Boolean)

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Same shared empty-name args as in the other classes. PropertyChanging never says which
    ''' column is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Database-generated identity, filled in by AutoSync after insert. It reads 0 on a new,
    ''' unsaved object.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(value As Integer)
            If Me._id <> value Then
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
            ' Any integer is accepted here, since this class has no linked entity to check
            ' against.
            If Me._idMag <> value Then
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    <Column(Storage:="_montant", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property montant() As Decimal
        Get
            Return Me._montant
        End Get
        Set(value As Decimal)
            If Me._montant <> value Then
                Me.SendPropertyChanging()
                Me._montant = value
                Me.SendPropertyChanged("montant")
            End If
        End Set
    End Property

    <Column(Storage:="_client", DbType:="VarChar(25)")> _
    Public Property client() As String
        Get
            Return Me._client
        End Get
        Set(value As String)
            If Not String.Equals(Me._client, value) Then
                Me.SendPropertyChanging()
                Me._client = value
                Me.SendPropertyChanged("client")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DateTime rather than SmallDateTime, so dateAvAc keeps more than minute precision, unlike the
    ''' dates in Client and BonMairie.
    ''' </summary>
    <Column(Storage:="_dateAvAc", DbType:="DateTime NOT NULL")> _
    Public Property dateAvAc() As Date
        Get
            Return Me._dateAvAc
        End Get
        Set(value As Date)
            If Me._dateAvAc <> value Then
                Me.SendPropertyChanging()
                Me._dateAvAc = value
                Me.SendPropertyChanged("dateAvAc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' idTicket is required, while idTicketUtil below may be Nothing. A new object starts with
    ''' idTicket 0.
    ''' </summary>
    <Column(Storage:="_idTicket", DbType:="Int NOT NULL")> _
    Public Property idTicket() As Integer
        Get
            Return Me._idTicket
        End Get
        Set(value As Integer)
            If Me._idTicket <> value Then
                Me.SendPropertyChanging()
                Me._idTicket = value
                Me.SendPropertyChanged("idTicket")
            End If
        End Set
    End Property

    ''' <summary>
    ''' BigInt maps to Long, so idArt has a wider range than the other Integer ids in these classes.
    ''' </summary>
    <Column(Storage:="_idArt", DbType:="BigInt")> _
    Public Property idArt() As Nullable(Of Long)
        Get
            Return Me._idArt
        End Get
        Set(value As Nullable(Of Long))
            If Not Me._idArt.Equals(value) Then
                Me.SendPropertyChanging()
                Me._idArt = value
                Me.SendPropertyChanged("idArt")
            End If
        End Set
    End Property

    <Column(Storage:="_idTicketUtil", DbType:="Int")> _
    Public Property idTicketUtil() As Nullable(Of Integer)
        Get
            Return Me._idTicketUtil
        End Get
        Set(value As Nullable(Of Integer))
            If Not Me._idTicketUtil.Equals(value) Then
                Me.SendPropertyChanging()
                Me._idTicketUtil = value
                Me.SendPropertyChanged("idTicketUtil")
            End If
        End Set
    End Property

    <Column(Storage:="_obs", DbType:="VarChar(255)")> _
    Public Property obs() As String
        Get
            Return Me._obs
        End Get
        Set(value As String)
            If Not String.Equals(Me._obs, value) Then
                Me.SendPropertyChanging()
                Me._obs = value
                Me.SendPropertyChanged("obs")
            End If
        End Set
    End Property

    <Column(Storage:="_isCadeau", DbType:="Bit")> _
    Public Property isCadeau() As Nullable(Of Boolean)
        Get
            Return Me._isCadeau
        End Get
        Set(value As Nullable(Of Boolean))
            ' Nullable Boolean Equals separates Nothing from False, so setting False on a new
            ' object, where the field is Nothing, raises both events.
            If Not Me._isCadeau.Equals(value) Then
                Me.SendPropertyChanging()
                Me._isCadeau = value
                Me.SendPropertyChanged("isCadeau")
            End If
        End Set
    End Property

    <Column(Storage:="_isBonMairie", DbType:="Bit")> _
    Public Property isBonMairie() As Nullable(Of Boolean)
        Get
            Return Me._isBonMairie
        End Get
        Set(value As Nullable(Of Boolean))
            If Not Me._isBonMairie.Equals(value) Then
                Me.SendPropertyChanging()
                Me._isBonMairie = value
                Me.SendPropertyChanged("isBonMairie")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as in the other classes: the raise is skipped while PropertyChangingEvent has
    ''' no handlers.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If PropertyChangingEvent IsNot Nothing Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each call allocates its own args carrying the column's property name.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If PropertyChangedEvent IsNot Nothing Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
End Namespace
