<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")> _
Public Class dcTransportDataContext
    Inherits System.Data.Linq.DataContext

    Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New System.Data.Linq.Mapping.AttributeMappingSource

    Public Sub New()
        MyBase.New(My.MySettings.Default.DetailConnectionString, mappingSource)
    End Sub

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Transporteurs() As System.Data.Linq.Table(Of Transporteur)
        Get
            Return Me.GetTable(Of Transporteur)()
        End Get
    End Property

    Public ReadOnly Property Clients() As System.Data.Linq.Table(Of Client)
        Get
            Return Me.GetTable(Of Client)()
        End Get
    End Property

    Public ReadOnly Property TransportTarifs() As System.Data.Linq.Table(Of TransportTarif)
        Get
            Return Me.GetTable(Of TransportTarif)()
        End Get
    End Property
End Class
