<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="eConfig")>  _
Partial Public Class dcMultiListDataContext
    Inherits System.Data.Linq.DataContext
    
    ''' <summary>
    ''' Shared so the attribute-based mapping is built once and reused by every context instead of
    ''' being rebuilt for each instance.
    ''' </summary>
    Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New Global.System.Data.Linq.Mapping.AttributeMappingSource()
    
    #Region "Extensibility Method Definitions"
    Partial Private Sub OnCreated()
    End Sub
    #End Region
    
    ''' <summary>
    ''' Every constructor calls OnCreated after base setup; it does nothing unless another partial
    ''' declaration gives it a body.
    ''' </summary>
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
    
    ''' <summary>
    ''' GetTable returns a queryable table; the database is queried only when a query over it is
    ''' enumerated.
    ''' </summary>
    Public ReadOnly Property FournMags() As System.Data.Linq.Table(Of EMultiList.FournMag)
        Get
            Return Me.GetTable(Of EMultiList.FournMag)
        End Get
    End Property
    
    Public ReadOnly Property frItems() As System.Data.Linq.Table(Of EMultiList.frItem)
        Get
            Return Me.GetTable(Of EMultiList.frItem)
        End Get
    End Property
    
    Public ReadOnly Property magViews() As System.Data.Linq.Table(Of EMultiList.magView)
        Get
            Return Me.GetTable(Of EMultiList.magView)
        End Get
    End Property
    
    Public ReadOnly Property FilterCliMags() As System.Data.Linq.Table(Of EMultiList.FilterCliMag)
        Get
            Return Me.GetTable(Of EMultiList.FilterCliMag)
        End Get
    End Property
End Class
