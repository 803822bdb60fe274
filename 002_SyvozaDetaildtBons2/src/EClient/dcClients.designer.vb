Imports System
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EClient
    <Table(Name:="dbo.Commande")>  _
    Partial Public Class Commande
        Implements INotifyPropertyChanging, INotifyPropertyChanged
        
        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
        
        Private _id As Integer
        
        Private _idMag As Integer
        
        Private _idFourn As Integer
        
        Private _numero As String
        
        Private _dateCom As Date
        
        Private _dateLiv As System.Nullable(Of Date)
        
        Private _dateRegl As System.Nullable(Of Date)
        
        Private _obs As String
        
        Private _remise As System.Nullable(Of Decimal)
        
        Private _etat As System.Nullable(Of Byte)
        
        Private _client As String
        
        Private _comRetro As System.Nullable(Of Decimal)
        
        Private _tempo As Boolean
        
        Private _prioritaire As System.Nullable(Of Boolean)
        
    #Region "Définitions des méthodes d'extensibilité"
        Partial Private Sub OnCreated()
        End Sub
    #End Region
        
        Public Sub New()
            MyBase.New
            OnCreated
        End Sub
        
        <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
        Public Property id() As Integer
            Get
                Return Me._id
            End Get
            Set
                If ((Me._id = value)  _
                            = false) Then
                    Me.SendPropertyChanging
                    Me._id = value
                    Me.SendPropertyChanged("id")
                End If
            End Set
        End Property
        
        <Column(Storage:="_idMag", DbType:="Int NOT NULL")>  _
        Public Property idMag() As Integer
            Get
                Return Me._idMag
            End Get
            Set
                If ((Me._idMag = value)  _
                            = false) Then
                    Me.SendPropertyChanging
                    Me._idMag = value
                    Me.SendPropertyChanged("idMag")
                End If
            End Set
        End Property
        
        <Column(Storage:="_idFourn", DbType:="Int NOT NULL")>  _
        Public Property idFourn() As Integer
            Get
                Return Me._idFourn
            End Get
            Set
                If ((Me._idFourn = value)  _
                            = false) Then
                    Me.SendPropertyChanging
                    Me._idFourn = value
                    Me.SendPropertyChanged("idFourn")
                End If
            End Set
        End Property
        
        <Column(Storage:="_numero", DbType:="VarChar(10)")>  _
        Public Property numero() As String
            Get
                Return Me._numero
            End Get
            Set
                If (String.Equals(Me._numero, value) = false) Then
                    Me.SendPropertyChanging
                    Me._numero = value
                    Me.SendPropertyChanged("numero")
                End If
            End Set
        End Property
        
        <Column(Storage:="_dateCom", DbType:="DateTime NOT NULL")>  _
        Public Property dateCom() As Date
            Get
                Return Me._dateCom
            End Get
            Set
                If ((Me._dateCom = value)  _
                            = false) Then
                    Me.SendPropertyChanging
                    Me._dateCom = value
                    Me.SendPropertyChanged("dateCom")
                End If
            End Set
        End Property
        
        <Column(Storage:="_dateLiv", DbType:="DateTime")>  _
        Public Property dateLiv() As System.Nullable(Of Date)
            Get
                Return Me._dateLiv
            End Get
            Set
                If ((Me._dateLiv.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._dateLiv = value
                    Me.SendPropertyChanged("dateLiv")
                End If
            End Set
        End Property
        
        <Column(Storage:="_dateRegl", DbType:="DateTime")>  _
        Public Property dateRegl() As System.Nullable(Of Date)
            Get
                Return Me._dateRegl
            End Get
            Set
                If ((Me._dateRegl.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._dateRegl = value
                    Me.SendPropertyChanged("dateRegl")
                End If
            End Set
        End Property
        
        <Column(Storage:="_obs", DbType:="VarChar(300)")>  _
        Public Property obs() As String
            Get
                Return Me._obs
            End Get
            Set
                If (String.Equals(Me._obs, value) = false) Then
                    Me.SendPropertyChanging
                    Me._obs = value
                    Me.SendPropertyChanged("obs")
                End If
            End Set
        End Property
        
        <Column(Storage:="_remise", DbType:="Decimal(5,2)")>  _
        Public Property remise() As System.Nullable(Of Decimal)
            Get
                Return Me._remise
            End Get
            Set
                If ((Me._remise.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._remise = value
                    Me.SendPropertyChanged("remise")
                End If
            End Set
        End Property
        
        <Column(Storage:="_etat", DbType:="TinyInt")>  _
        Public Property etat() As System.Nullable(Of Byte)
            Get
                Return Me._etat
            End Get
            Set
                If ((Me._etat.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._etat = value
                    Me.SendPropertyChanged("etat")
                End If
            End Set
        End Property
        
        <Column(Storage:="_client", DbType:="VarChar(15)")>  _
        Public Property client() As String
            Get
                Return Me._client
            End Get
            Set
                If (String.Equals(Me._client, value) = false) Then
                    Me.SendPropertyChanging
                    Me._client = value
                    Me.SendPropertyChanged("client")
                End If
            End Set
        End Property
        
        <Column(Storage:="_comRetro", DbType:="Decimal(5,2)")>  _
        Public Property comRetro() As System.Nullable(Of Decimal)
            Get
                Return Me._comRetro
            End Get
            Set
                If ((Me._comRetro.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._comRetro = value
                    Me.SendPropertyChanged("comRetro")
                End If
            End Set
        End Property
        
        <Column(Storage:="_tempo", DbType:="Bit NOT NULL")>  _
        Public Property tempo() As Boolean
            Get
                Return Me._tempo
            End Get
            Set
                If ((Me._tempo = value)  _
                            = false) Then
                    Me.SendPropertyChanging
                    Me._tempo = value
                    Me.SendPropertyChanged("tempo")
                End If
            End Set
        End Property
        
        <Column(Storage:="_prioritaire", DbType:="Bit")>  _
        Public Property prioritaire() As System.Nullable(Of Boolean)
            Get
                Return Me._prioritaire
            End Get
            Set
                If ((Me._prioritaire.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._prioritaire = value
                    Me.SendPropertyChanged("prioritaire")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        
        Protected Overridable Sub SendPropertyChanging()
            If (Not (Me.PropertyChangingEvent) Is Nothing) Then
                RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
            End If
        End Sub
        
        Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
            If (Not (Me.PropertyChangedEvent) Is Nothing) Then
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <Table(Name:="dbo.Client")>  _
    Partial Public Class Client
        Implements INotifyPropertyChanging, INotifyPropertyChanged
        
        Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
        
        Private _idFournMag As Integer
        
        Private _idPays As System.Nullable(Of Integer)
        
        Private _idAgent As System.Nullable(Of Integer)
        
        Private _devise As String
        
        Private _modeRegl As String
        
        Private _encours As System.Nullable(Of Decimal)
        
        Private _livrAdresse As String
        
        Private _livrAdresse2 As String
        
        Private _livrCodePostal As String
        
        Private _livrVille As String
        
        Private _livrPays As String
        
        Private _numClient As String
        
        Private _priorite As System.Nullable(Of Byte)
        
        Private _idZone As System.Nullable(Of Integer)
        
    #Region "Définitions des méthodes d'extensibilité"
        Partial Private Sub OnCreated()
        End Sub
    #End Region
        
        Public Sub New()
            MyBase.New
            OnCreated
        End Sub
        
        <Column(Storage:="_idFournMag", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
        Public Property idFournMag() As Integer
            Get
                Return Me._idFournMag
            End Get
            Set
                If ((Me._idFournMag = value)  _
                            = false) Then
                    Me.SendPropertyChanging
                    Me._idFournMag = value
                    Me.SendPropertyChanged("idFournMag")
                End If
            End Set
        End Property
        
        <Column(Storage:="_idPays", DbType:="Int")>  _
        Public Property idPays() As System.Nullable(Of Integer)
            Get
                Return Me._idPays
            End Get
            Set
                If ((Me._idPays.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._idPays = value
                    Me.SendPropertyChanged("idPays")
                End If
            End Set
        End Property
        
        <Column(Storage:="_idAgent", DbType:="Int")>  _
        Public Property idAgent() As System.Nullable(Of Integer)
            Get
                Return Me._idAgent
            End Get
            Set
                If ((Me._idAgent.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._idAgent = value
                    Me.SendPropertyChanged("idAgent")
                End If
            End Set
        End Property
        
        <Column(Storage:="_devise", DbType:="VarChar(25)")>  _
        Public Property devise() As String
            Get
                Return Me._devise
            End Get
            Set
                If (String.Equals(Me._devise, value) = false) Then
                    Me.SendPropertyChanging
                    Me._devise = value
                    Me.SendPropertyChanged("devise")
                End If
            End Set
        End Property
        
        <Column(Storage:="_modeRegl", DbType:="VarChar(25)")>  _
        Public Property modeRegl() As String
            Get
                Return Me._modeRegl
            End Get
            Set
                If (String.Equals(Me._modeRegl, value) = false) Then
                    Me.SendPropertyChanging
                    Me._modeRegl = value
                    Me.SendPropertyChanged("modeRegl")
                End If
            End Set
        End Property
        
        <Column(Storage:="_encours", DbType:="Decimal(19,2)")>  _
        Public Property encours() As System.Nullable(Of Decimal)
            Get
                Return Me._encours
            End Get
            Set
                If ((Me._encours.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._encours = value
                    Me.SendPropertyChanged("encours")
                End If
            End Set
        End Property
        
        <Column(Storage:="_livrAdresse", DbType:="VarChar(50)")>  _
        Public Property livrAdresse() As String
            Get
                Return Me._livrAdresse
            End Get
            Set
                If (String.Equals(Me._livrAdresse, value) = false) Then
                    Me.SendPropertyChanging
                    Me._livrAdresse = value
                    Me.SendPropertyChanged("livrAdresse")
                End If
            End Set
        End Property
        
        <Column(Storage:="_livrAdresse2", DbType:="VarChar(50)")>  _
        Public Property livrAdresse2() As String
            Get
                Return Me._livrAdresse2
            End Get
            Set
                If (String.Equals(Me._livrAdresse2, value) = false) Then
                    Me.SendPropertyChanging
                    Me._livrAdresse2 = value
                    Me.SendPropertyChanged("livrAdresse2")
                End If
            End Set
        End Property
        
        <Column(Storage:="_livrCodePostal", DbType:="VarChar(10)")>  _
        Public Property livrCodePostal() As String
            Get
                Return Me._livrCodePostal
            End Get
            Set
                If (String.Equals(Me._livrCodePostal, value) = false) Then
                    Me.SendPropertyChanging
                    Me._livrCodePostal = value
                    Me.SendPropertyChanged("livrCodePostal")
                End If
            End Set
        End Property
        
        <Column(Storage:="_livrVille", DbType:="VarChar(32)")>  _
        Public Property livrVille() As String
            Get
                Return Me._livrVille
            End Get
            Set
                If (String.Equals(Me._livrVille, value) = false) Then
                    Me.SendPropertyChanging
                    Me._livrVille = value
                    Me.SendPropertyChanged("livrVille")
                End If
            End Set
        End Property
        
        <Column(Storage:="_livrPays", DbType:="VarChar(20)")>  _
        Public Property livrPays() As String
            Get
                Return Me._livrPays
            End Get
            Set
                If (String.Equals(Me._livrPays, value) = false) Then
                    Me.SendPropertyChanging
                    Me._livrPays = value
                    Me.SendPropertyChanged("livrPays")
                End If
            End Set
        End Property
        
        <Column(Storage:="_numClient", DbType:="VarChar(15)")>  _
        Public Property numClient() As String
            Get
                Return Me._numClient
            End Get
            Set
                If (String.Equals(Me._numClient, value) = false) Then
                    Me.SendPropertyChanging
                    Me._numClient = value
                    Me.SendPropertyChanged("numClient")
                End If
            End Set
        End Property
        
        <Column(Storage:="_priorite", DbType:="TinyInt")>  _
        Public Property priorite() As System.Nullable(Of Byte)
            Get
                Return Me._priorite
            End Get
            Set
                If ((Me._priorite.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._priorite = value
                    Me.SendPropertyChanged("priorite")
                End If
            End Set
        End Property
        
        <Column(Storage:="_idZone", DbType:="Int")>  _
        Public Property idZone() As System.Nullable(Of Integer)
            Get
                Return Me._idZone
            End Get
            Set
                If ((Me._idZone.Equals(value) = false)  _
                            = true) Then
                    Me.SendPropertyChanging
                    Me._idZone = value
                    Me.SendPropertyChanged("idZone")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
        
        Protected Overridable Sub SendPropertyChanging()
            If (Not (Me.PropertyChangingEvent) Is Nothing) Then
                RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
            End If
        End Sub
        
        Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
            If (Not (Me.PropertyChangedEvent) Is Nothing) Then
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
