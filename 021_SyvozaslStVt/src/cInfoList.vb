''' <summary>
''' Ordered list of (id, name) pairs behind the rows and columns of the colour/size/length stock
''' grids: the position of an entry is its place in the grid, 0 for the first one.
''' </summary>
Public Class cInfoList
    Private ids As New List(Of Integer)
    Private names As New List(Of String)

    Public Sub Add(ByVal id As Integer, ByVal name As String)
        ids.Add(id)
        names.Add(name)
    End Sub

    Public Sub Clear()
        ids.Clear()
        names.Clear()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return ids.Count
        End Get
    End Property

    ''' <summary>-1 when no entry has that name.</summary>
    Public Function GetIdFromName(ByVal name As String) As Integer
        Dim pos As Integer = names.IndexOf(name)
        If pos < 0 Then Return -1
        Return ids(pos)
    End Function

    ''' <summary>-1 when no entry has that id.</summary>
    Public Function GetPosFromId(ByVal id As Integer) As Integer
        Return ids.IndexOf(id)
    End Function

    Public Function GetNameFromPos(ByVal pos As Integer) As String
        Return names(pos)
    End Function
End Class

''' <summary>
''' The list of destination shops of a document or a stock grid (ids and names of the shops).
''' </summary>
Public Class cInfoListDestBon
    Inherits cInfoList
End Class
