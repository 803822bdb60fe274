''' <summary>
''' The server's root: a set of named folders of the disk. "/Images/a.jpg" is the file a.jpg of the
''' folder added under the name Images. Names are matched without regard to case, as on Windows.
''' </summary>
Public Class VirtualDirectory

    Private ReadOnly directories As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Adds (or replaces) the folder path under name.</summary>
    Public Sub AddDirectory(ByVal name As String, ByVal path As String)
        SyncLock directories
            directories(name.Trim("/"c)) = path
        End SyncLock
    End Sub

    Public Sub RemoveDirectory(ByVal name As String)
        SyncLock directories
            directories.Remove(name.Trim("/"c))
        End SyncLock
    End Sub

    ''' <summary>
    ''' The full path on disk of a decoded URL path, or Nothing when the first segment names no
    ''' folder, or when the path would leave that folder ("..").
    ''' </summary>
    Public Function Resolve(ByVal urlPath As String) As String
        Dim segments() As String = urlPath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
        If segments.Length = 0 Then Return Nothing
        Dim root As String = Nothing
        SyncLock directories
            If Not directories.TryGetValue(segments(0), root) Then Return Nothing
        End SyncLock
        Dim rootFull As String = Path.GetFullPath(root).TrimEnd(Path.DirectorySeparatorChar)
        Dim result As String = rootFull
        For i As Integer = 1 To segments.Length - 1
            If segments(i) = ".." OrElse segments(i).IndexOfAny(New Char() {"\"c, ":"c}) >= 0 Then Return Nothing
            result = Path.Combine(result, segments(i))
        Next
        result = Path.GetFullPath(result)
        If Not (result = rootFull OrElse result.StartsWith(rootFull & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)) Then Return Nothing
        Return result
    End Function
End Class
