Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' LINQ to SQL context of the server on the shop database: the Version table (name/value rows,
''' e.g. Database = 533, LastArchiveDate).
''' </summary>
Partial Public Class dcServerDataContext
    Inherits DataContext

    ''' <summary>
    ''' One attribute mapping source shared by every context instance, so the Table and Column
    ''' attributes of Version are read once per process and not at each new context.
    ''' </summary>
    Private Shared ReadOnly mappingSource As MappingSource = New AttributeMappingSource()

    Public Sub New(ByVal connection As String)
        ' The connection string goes to DataContext together with that shared mapping.
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Versions() As Table(Of Version)
        Get
            ' Queries written on this table run against dbo.Version only when they are enumerated.
            Return Me.GetTable(Of Version)()
        End Get
    End Property
End Class

<Table(Name:="dbo.Version")>
Partial Public Class Version

    Private _nom As String

    Private _version As String

    ''' <summary>
    ''' nom is the primary key, so each name is held by at most one row.
    ''' </summary>
    <Column(Storage:="_nom", DbType:="VarChar(40) NOT NULL", CanBeNull:=False, IsPrimaryKey:=True)>
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(ByVal value As String)
            Me._nom = value
        End Set
    End Property

    <Column(Storage:="_version", DbType:="VarChar(MAX) NOT NULL", CanBeNull:=False)>
    Public Property version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            Me._version = value
        End Set
    End Property
End Class
