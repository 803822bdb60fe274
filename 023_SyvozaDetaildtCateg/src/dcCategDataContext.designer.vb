Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
Imports System.Reflection
Imports Syvoza.Detail.dtCateg.ECateg

''' <summary>
''' LINQ to SQL context of the reference files: grids, ranges, their category links, criteria
''' and the customers' payment methods.
''' </summary>
<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")> _
Public Class dcCategDataContext
    Inherits System.Data.Linq.DataContext

    Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New System.Data.Linq.Mapping.AttributeMappingSource

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Grilles() As System.Data.Linq.Table(Of Grille)
        Get
            Return Me.GetTable(Of Grille)()
        End Get
    End Property

    Public ReadOnly Property Cat_Gris() As System.Data.Linq.Table(Of Cat_Gri)
        Get
            Return Me.GetTable(Of Cat_Gri)()
        End Get
    End Property

    Public ReadOnly Property Gammes() As System.Data.Linq.Table(Of Gamme)
        Get
            Return Me.GetTable(Of Gamme)()
        End Get
    End Property

    Public ReadOnly Property Cat_Gams() As System.Data.Linq.Table(Of Cat_Gam)
        Get
            Return Me.GetTable(Of Cat_Gam)()
        End Get
    End Property

    Public ReadOnly Property Criteres() As System.Data.Linq.Table(Of Critere)
        Get
            Return Me.GetTable(Of Critere)()
        End Get
    End Property

    Public ReadOnly Property Mod_Crits() As System.Data.Linq.Table(Of Mod_Crit)
        Get
            Return Me.GetTable(Of Mod_Crit)()
        End Get
    End Property

    Public ReadOnly Property ModeReglClients() As System.Data.Linq.Table(Of ModeReglClient)
        Get
            Return Me.GetTable(Of ModeReglClient)()
        End Get
    End Property

    ''' <summary>
    ''' Names of the models that use a criterion, separated by commas.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.GetCritModNoms", IsComposable:=True)> _
    Public Function GetCritModNoms(<Parameter(DbType:="Int")> ByVal idCrit As System.Nullable(Of Integer)) As String
        Return CType(Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idCrit).ReturnValue, String)
    End Function
End Class

Namespace ECateg

    <Table(Name:="dbo.Grille")> _
    Public Class Grille
        Implements INotifyPropertyChanging, INotifyPropertyChanged

        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

        Private _id As Integer

        Private _nom As String

        Private _Gri_Tails As EntitySet(Of Gri_Tail)

        Private _Cat_Gris As EntitySet(Of Cat_Gri)

        Public Sub New()
            MyBase.New()
            Me._Gri_Tails = New EntitySet(Of Gri_Tail)(AddressOf Me.attach_Gri_Tails, AddressOf Me.detach_Gri_Tails)
            Me._Cat_Gris = New EntitySet(Of Cat_Gri)(AddressOf Me.attach_Cat_Gris, AddressOf Me.detach_Cat_Gris)
        End Sub

        <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
        Public Property id As Integer
            Get
                Return Me._id
            End Get
            Set(ByVal value As Integer)
                If ((Me._id = value) = False) Then
                    Me.SendPropertyChanging()
                    Me._id = value
                    Me.SendPropertyChanged("id")
                End If
            End Set
        End Property

        <Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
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

        <Association(Name:="Grille_Gri_Tail", Storage:="_Gri_Tails", ThisKey:="id", OtherKey:="idGri")> _
        Public Property Gri_Tails As EntitySet(Of Gri_Tail)
            Get
                Return Me._Gri_Tails
            End Get
            Set(ByVal value As EntitySet(Of Gri_Tail))
                Me._Gri_Tails.Assign(value)
            End Set
        End Property

        <Association(Name:="Grille_Cat_Gri", Storage:="_Cat_Gris", ThisKey:="id", OtherKey:="idGri")> _
        Public Property Cat_Gris As EntitySet(Of Cat_Gri)
            Get
                Return Me._Cat_Gris
            End Get
            Set(ByVal value As EntitySet(Of Cat_Gri))
                Me._Cat_Gris.Assign(value)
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

        Private Sub attach_Gri_Tails(ByVal entity As Gri_Tail)
            Me.SendPropertyChanging()
            entity.Grille = Me
        End Sub

        Private Sub detach_Gri_Tails(ByVal entity As Gri_Tail)
            Me.SendPropertyChanging()
            entity.Grille = Nothing
        End Sub

        Private Sub attach_Cat_Gris(ByVal entity As Cat_Gri)
            Me.SendPropertyChanging()
            entity.Grille = Me
        End Sub

        Private Sub detach_Cat_Gris(ByVal entity As Cat_Gri)
            Me.SendPropertyChanging()
            entity.Grille = Nothing
        End Sub
    End Class

    <Table(Name:="dbo.Critere")> _
    Public Class Critere

        Private _id As Integer

        Private _nom As String

        <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
        Public Property id As Integer
            Get
                Return Me._id
            End Get
            Set(ByVal value As Integer)
                Me._id = value
            End Set
        End Property

        <Column(Storage:="_nom", DbType:="VarChar(30) NOT NULL", CanBeNull:=False)> _
        Public Property nom As String
            Get
                Return Me._nom
            End Get
            Set(ByVal value As String)
                Me._nom = value
            End Set
        End Property
    End Class

    <Table(Name:="dbo.Mod_Crit")> _
    Public Class Mod_Crit

        Private _idMod As Integer

        Private _idCrit As Integer

        <Column(Storage:="_idMod", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
        Public Property idMod As Integer
            Get
                Return Me._idMod
            End Get
            Set(ByVal value As Integer)
                Me._idMod = value
            End Set
        End Property

        <Column(Storage:="_idCrit", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
        Public Property idCrit As Integer
            Get
                Return Me._idCrit
            End Get
            Set(ByVal value As Integer)
                Me._idCrit = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A customer's payment method; shortcut is the letter of the default methods.
    ''' </summary>
    <Table(Name:="dbo.ModeReglClient")> _
    Public Class ModeReglClient

        Private _id As Integer

        Private _nom As String

        Private _shortcut As System.Nullable(Of Char)

        <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
        Public Property id As Integer
            Get
                Return Me._id
            End Get
            Set(ByVal value As Integer)
                Me._id = value
            End Set
        End Property

        <Column(Storage:="_nom", DbType:="VarChar(25) NOT NULL", CanBeNull:=False)> _
        Public Property nom As String
            Get
                Return Me._nom
            End Get
            Set(ByVal value As String)
                Me._nom = value
            End Set
        End Property

        <Column(Storage:="_shortcut", DbType:="Char(1)")> _
        Public Property shortcut As System.Nullable(Of Char)
            Get
                Return Me._shortcut
            End Get
            Set(ByVal value As System.Nullable(Of Char))
                Me._shortcut = value
            End Set
        End Property
    End Class

End Namespace
