Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' LINQ to SQL context of the message screens over the database named Detail: the messages and the
''' workstations (entities Message and Poste of DBStVt.vb).
''' </summary>
<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")> _
Public Class dcMessageDataContext
    Inherits System.Data.Linq.DataContext

    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Message() As Table(Of Message)
        Get
            Return Me.GetTable(Of Message)()
        End Get
    End Property

    Public ReadOnly Property Postes() As Table(Of Poste)
        Get
            Return Me.GetTable(Of Poste)()
        End Get
    End Property
End Class
