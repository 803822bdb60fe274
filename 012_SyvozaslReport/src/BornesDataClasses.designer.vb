Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Partial Public Class dcBornesDataContext
    Inherits Global.System.Data.Linq.DataContext
    
    Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()
    
    #Region "Extensibility Method Definitions"
    Partial Private Sub OnCreated()
    End Sub
    #End Region
    
    Public Sub New()
        MyBase.New(My.MySettings.Default.DetailConnectionString1, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
        OnCreated
    End Sub
    
    Public ReadOnly Property Bornes() As System.Data.Linq.Table(Of Borne)
        Get
            Return Me.GetTable(Of Borne)
        End Get
    End Property
    
    Public ReadOnly Property BornesHoraires() As System.Data.Linq.Table(Of BornesHoraire)
        Get
            Return Me.GetTable(Of BornesHoraire)
        End Get
    End Property
    
    Public ReadOnly Property BornesRemises() As System.Data.Linq.Table(Of BornesRemise)
        Get
            Return Me.GetTable(Of BornesRemise)
        End Get
    End Property
    
    Public ReadOnly Property Criteres() As System.Data.Linq.Table(Of Critere)
        Get
            Return Me.GetTable(Of Critere)
        End Get
    End Property
    
    Public ReadOnly Property FilterCrits() As System.Data.Linq.Table(Of FilterCrit)
        Get
            Return Me.GetTable(Of FilterCrit)
        End Get
    End Property
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Bornes")>  _
Partial Public Class Borne
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _id As Integer
    
    Private _valeurMin As System.Nullable(Of Integer)
    
    Private _valeurMax As System.Nullable(Of Integer)
    
    #Region "Extensibility Method Definitions"
    Partial Private Sub OnLoaded()
    End Sub
    Partial Private Sub OnValidate(ByVal action As System.Data.Linq.ChangeAction)
    End Sub
    Partial Private Sub OnCreated()
    End Sub
    Partial Private Sub OnidChanging(ByVal value As Integer)
    End Sub
    Partial Private Sub OnidChanged()
    End Sub
    Partial Private Sub OnvaleurMinChanging(ByVal value As System.Nullable(Of Integer))
    End Sub
    Partial Private Sub OnvaleurMinChanged()
    End Sub
    Partial Private Sub OnvaleurMaxChanging(ByVal value As System.Nullable(Of Integer))
    End Sub
    Partial Private Sub OnvaleurMaxChanged()
    End Sub
    #End Region
    
    Public Sub New()
        MyBase.New
        OnCreated
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=true)>  _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set
            If ((Me._id = value)  _
                        = false) Then
                Me.OnidChanging(value)
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
                Me.OnidChanged
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_valeurMin", DbType:="Int")>  _
    Public Property valeurMin() As System.Nullable(Of Integer)
        Get
            Return Me._valeurMin
        End Get
        Set
            If (Me._valeurMin.Equals(value) = false) Then
                Me.OnvaleurMinChanging(value)
                Me.SendPropertyChanging
                Me._valeurMin = value
                Me.SendPropertyChanged("valeurMin")
                Me.OnvaleurMinChanged
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_valeurMax", DbType:="Int")>  _
    Public Property valeurMax() As System.Nullable(Of Integer)
        Get
            Return Me._valeurMax
        End Get
        Set
            If (Me._valeurMax.Equals(value) = false) Then
                Me.OnvaleurMaxChanging(value)
                Me.SendPropertyChanging
                Me._valeurMax = value
                Me.SendPropertyChanged("valeurMax")
                Me.OnvaleurMaxChanged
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
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
