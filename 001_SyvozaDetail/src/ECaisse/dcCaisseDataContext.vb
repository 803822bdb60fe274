Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

Namespace ECaisse
''' <summary>
''' Maps one salesperson (dbo.Vendeur): the back office lists, adds and edits them, resets their
''' four-digit till password and switches them on or off. Pointeuses holds their clock-in events.
''' </summary>
<Table(Name:="dbo.Vendeur")>
Public Class Vendeur
    Implements INotifyPropertyChanged, INotifyPropertyChanging

    ''' <summary>
    ''' One shared argument object with an empty property name serves every PropertyChanging raise,
    ''' so a set does not allocate one. Listeners learn only that this seller is about to change,
    ''' not which member.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    ''' <summary>
    ''' These backing fields are named by the Storage of each Column attribute. LINQ to SQL reads
    ''' and writes them directly when it loads a row, so loading raises no change events.
    ''' </summary>
    Private _id As Integer
    Private _nom As String
    Private _prenom As String
    Private _adresse As String
    Private _adresse2 As String
    Private _cp As String
    Private _ville As String
    Private _tel1 As String
    Private _tel2 As String
    Private _actif As Boolean
    Private _idMag As Integer
    Private _password As String
    Private _salaireJ As Decimal?
    ''' <summary>
    ''' This set holds the seller's Pointeuse rows, matched by Pointeuse.idVendeur = id as the
    ''' association below declares.
    ''' </summary>
    Private _Pointeuses As EntitySet(Of Pointeuse)

    Public Sub New()
        ' The set is built with both callbacks. Adding a Pointeuse to it points that entry's
        ' Vendeur back at this seller, and removing one clears it, so both sides of the link stay
        ' in step.
        Me._Pointeuses = New EntitySet(Of Pointeuse)(AddressOf Me.attach_Pointeuses, AddressOf Me.detach_Pointeuses)
        ' nom maps to a NOT NULL column, so a new seller starts with an empty string rather than
        ' Nothing.
        Me._nom = ""
    End Sub

    ''' <summary>
    ''' IsDbGenerated with AutoSync.OnInsert means the identity value is read back into id after
    ''' SubmitChanges inserts the row. A new Vendeur keeps id 0 until then.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="Int NOT NULL IDENTITY")>
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            ' Every setter follows the same order. It compares first, so an unchanged value raises
            ' nothing and does not mark the seller as modified. It then raises PropertyChanging
            ' before the write, which lets the change tracker note the original, and
            ' PropertyChanged with the member name after it.
            If Not Object.Equals(Me._id, value) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_nom", DbType:="VarChar(20) NOT NULL")>
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._nom, value) Then
                Me.SendPropertyChanging()
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property

    <Column(Storage:="_prenom", DbType:="VarChar(20)")>
    Public Property prenom() As String
        Get
            Return Me._prenom
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._prenom, value) Then
                Me.SendPropertyChanging()
                Me._prenom = value
                Me.SendPropertyChanged("prenom")
            End If
        End Set
    End Property

    <Column(Storage:="_adresse", DbType:="VarChar(50)")>
    Public Property adresse() As String
        Get
            Return Me._adresse
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._adresse, value) Then
                Me.SendPropertyChanging()
                Me._adresse = value
                Me.SendPropertyChanged("adresse")
            End If
        End Set
    End Property

    <Column(Storage:="_adresse2", DbType:="VarChar(50)")>
    Public Property adresse2() As String
        Get
            Return Me._adresse2
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._adresse2, value) Then
                Me.SendPropertyChanging()
                Me._adresse2 = value
                Me.SendPropertyChanged("adresse2")
            End If
        End Set
    End Property

    <Column(Storage:="_cp", DbType:="VarChar(10)")>
    Public Property cp() As String
        Get
            Return Me._cp
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._cp, value) Then
                Me.SendPropertyChanging()
                Me._cp = value
                Me.SendPropertyChanged("cp")
            End If
        End Set
    End Property

    <Column(Storage:="_ville", DbType:="VarChar(20)")>
    Public Property ville() As String
        Get
            Return Me._ville
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._ville, value) Then
                Me.SendPropertyChanging()
                Me._ville = value
                Me.SendPropertyChanged("ville")
            End If
        End Set
    End Property

    <Column(Storage:="_tel1", DbType:="VarChar(20)")>
    Public Property tel1() As String
        Get
            Return Me._tel1
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._tel1, value) Then
                Me.SendPropertyChanging()
                Me._tel1 = value
                Me.SendPropertyChanged("tel1")
            End If
        End Set
    End Property

    <Column(Storage:="_tel2", DbType:="VarChar(20)")>
    Public Property tel2() As String
        Get
            Return Me._tel2
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._tel2, value) Then
                Me.SendPropertyChanging()
                Me._tel2 = value
                Me.SendPropertyChanged("tel2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bit NOT NULL, and a new seller starts with False, the Boolean default, until actif is set.
    ''' </summary>
    <Column(Storage:="_actif", DbType:="Bit NOT NULL")>
    Public Property actif() As Boolean
        Get
            Return Me._actif
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._actif, value) Then
                Me.SendPropertyChanging()
                Me._actif = value
                Me.SendPropertyChanged("actif")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int NOT NULL; a seller whose store is never set is saved with idMag 0.
    ''' </summary>
    <Column(Storage:="_idMag", DbType:="Int NOT NULL")>
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(Me._idMag, value) Then
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column allows NULL and up to 50 characters, so a seller may be saved with no password at
    ''' all.
    ''' </summary>
    <Column(Storage:="_password", DbType:="VarChar(50)")>
    Public Property [password]() As String
        Get
            Return Me._password
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._password, value) Then
                Me.SendPropertyChanging()
                Me._password = value
                Me.SendPropertyChanged("password")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A nullable Decimal matches the nullable column; Nothing is written as NULL and a value keeps
    ''' two decimals.
    ''' </summary>
    <Column(Storage:="_salaireJ", DbType:="Decimal(19,2)")>
    Public Property salaireJ() As Decimal?
        Get
            Return Me._salaireJ
        End Get
        Set(ByVal value As Decimal?)
            If Not Object.Equals(Me._salaireJ, value) Then
                Me.SendPropertyChanging()
                Me._salaireJ = value
                Me.SendPropertyChanged("salaireJ")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One seller to many Pointeuse rows: ThisKey id of this table is compared with OtherKey
    ''' idVendeur of theirs.
    ''' </summary>
    <Association(Name:="Vendeur_Pointeuse", Storage:="_Pointeuses", ThisKey:="id", OtherKey:="idVendeur")>
    Public Property Pointeuses() As EntitySet(Of Pointeuse)
        Get
            Return Me._Pointeuses
        End Get
        Set(ByVal value As EntitySet(Of Pointeuse))
            ' Assign replaces the set's contents instead of swapping the instance. The callbacks
            ' given in the constructor therefore stay in place and run for each entry moved in or
            ' out.
            Me._Pointeuses.Assign(value)
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised before each member change and also before a Pointeuse is attached or detached, so the
    ''' tracker sees this seller as changing in both cases.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Raises changing on this seller first, then sets the back reference of the Pointeuse just
    ''' added.
    ''' </summary>
    Private Sub attach_Pointeuses(ByVal entity As Pointeuse)
        Me.SendPropertyChanging()
        entity.Vendeur = Me
    End Sub

    ''' <summary>
    ''' Mirror of attach_Pointeuses: the removed entry's reference to this seller is cleared.
    ''' </summary>
    Private Sub detach_Pointeuses(ByVal entity As Pointeuse)
        Me.SendPropertyChanging()
        entity.Vendeur = Nothing
    End Sub
End Class

''' <summary>
''' The back office's LINQ to SQL view of the till tables (sellers, clock-in events, till
''' closings, workstations).
''' </summary>
<Database(Name:="Detail")>
Partial Public Class dcCaisseDataContext
    Inherits DataContext

    ''' <summary>
    ''' Built once per process from the mapping attributes and shared by every instance of this
    ''' context.
    ''' </summary>
    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    ''' <summary>
    ''' The caller passes the connection string. Every table property and procedure call below goes
    ''' through this connection.
    ''' </summary>
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Vendeurs() As Table(Of Vendeur)
        Get
            ' Each table property returns GetTable for its entity. A query on it is translated to
            ' SQL and runs only when it is enumerated.
            Return Me.GetTable(Of Vendeur)
        End Get
    End Property

    Public ReadOnly Property Pointeuses() As Table(Of Pointeuse)
        Get
            Return Me.GetTable(Of Pointeuse)
        End Get
    End Property

    Public ReadOnly Property CaisseClotures() As Table(Of CaisseCloture)
        Get
            Return Me.GetTable(Of CaisseCloture)
        End Get
    End Property

    Public ReadOnly Property Postes() As Table(Of Poste)
        Get
            Return Me.GetTable(Of Poste)
        End Get
    End Property

    ' The town-hall vouchers, the till's gift/credit vouchers, its tickets and the town halls
    ' use the till library's entities.
    Public ReadOnly Property FournMags() As Table(Of Syvoza.slCaisse.ECaisse.FournMag)
        Get
            Return Me.GetTable(Of Syvoza.slCaisse.ECaisse.FournMag)
        End Get
    End Property

    Public ReadOnly Property BonMairies() As Table(Of Syvoza.slCaisse.ECaisse.BonMairie)
        Get
            Return Me.GetTable(Of Syvoza.slCaisse.ECaisse.BonMairie)
        End Get
    End Property

    Public ReadOnly Property AvAc() As Table(Of Syvoza.slCaisse.ECaisse.AvAc)
        Get
            Return Me.GetTable(Of Syvoza.slCaisse.ECaisse.AvAc)
        End Get
    End Property

    Public ReadOnly Property Tickets() As Table(Of Syvoza.slCaisse.ECaisse.Ticket)
        Get
            Return Me.GetTable(Of Syvoza.slCaisse.ECaisse.Ticket)
        End Get
    End Property

    Public ReadOnly Property TicketLignes() As Table(Of TicketLigne)
        Get
            ' TicketLigne and FactureAvoir are mapped in this namespace, unlike the four tables
            ' above.
            Return Me.GetTable(Of TicketLigne)
        End Get
    End Property

    Public ReadOnly Property FactureAvoirs() As Table(Of FactureAvoir)
        Get
            Return Me.GetTable(Of FactureAvoir)
        End Get
    End Property

    ''' <summary>
    ''' Procedure GetArtGeneralInfo: from an article id (or bar code), its bar code, supplier,
    ''' model, sub-category, category, colour, size and length.
    ''' </summary>
    <[Function](Name:="dbo.GetArtGeneralInfo")>
    Public Function GetArtGeneralInfo(<Parameter(DbType:="BigInt")> ByRef idArt As System.Nullable(Of Long), <Parameter(DbType:="VarChar(15)")> ByRef codeEAN As String, <Parameter(DbType:="VarChar(32)")> ByRef nomFourn As String, <Parameter(DbType:="VarChar(50)")> ByRef nomMod As String, <Parameter(DbType:="VarChar(50)")> ByRef nomSCat As String, <Parameter(DbType:="VarChar(50)")> ByRef nomCat As String, <Parameter(DbType:="VarChar(25)")> ByRef couleur As String, <Parameter(DbType:="VarChar(10)")> ByRef taille As String, <Parameter(DbType:="VarChar(10)")> ByRef longueur As String) As Integer
        ' GetCurrentMethod hands this very method to ExecuteMethodCall, which reads its [Function]
        ' and [Parameter] attributes to call dbo.GetArtGeneralInfo. Because the arguments are
        ' ByRef, all nine are sent as in/out parameters.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(System.Reflection.MethodInfo.GetCurrentMethod, System.Reflection.MethodInfo), idArt, codeEAN, nomFourn, nomMod, nomSCat, nomCat, couleur, taille, longueur)
        ' Output values come back by position in the signature: index 0 is idArt and index 8 is
        ' longueur. Reordering the parameters shifts these indexes too.
        idArt = CType(result.GetParameterValue(0), System.Nullable(Of Long))
        codeEAN = CType(result.GetParameterValue(1), String)
        nomFourn = CType(result.GetParameterValue(2), String)
        nomMod = CType(result.GetParameterValue(3), String)
        nomSCat = CType(result.GetParameterValue(4), String)
        nomCat = CType(result.GetParameterValue(5), String)
        couleur = CType(result.GetParameterValue(6), String)
        taille = CType(result.GetParameterValue(7), String)
        longueur = CType(result.GetParameterValue(8), String)
        ' ReturnValue is the procedure's integer RETURN code, apart from the nine output values.
        Return CType(result.ReturnValue, Integer)
    End Function
End Class
End Namespace
