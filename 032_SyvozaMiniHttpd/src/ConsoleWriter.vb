Imports System.Text

''' <summary>
''' A TextWriter that writes nowhere itself: each write is handed to the OnWrite handlers as the
''' characters written (buffer, index, count). The server's log and the program's logs go through it.
''' </summary>
Public Class ConsoleWriter
    Inherits TextWriter

    Public Event OnWrite(ByVal buffer() As Char, ByVal index As Integer, ByVal count As Integer)

    Private ReadOnly writeLock As New Object

    Public Overrides ReadOnly Property Encoding As Encoding
        Get
            Return Encoding.Unicode
        End Get
    End Property

    Public Overrides Sub Write(ByVal value As Char)
        Write(New Char() {value}, 0, 1)
    End Sub

    Public Overrides Sub Write(ByVal value As String)
        If value Is Nothing OrElse value.Length = 0 Then Return
        Write(value.ToCharArray, 0, value.Length)
    End Sub

    Public Overrides Sub Write(ByVal buffer() As Char, ByVal index As Integer, ByVal count As Integer)
        ' Writes from the server's client threads come one at a time, so a line is never cut by
        ' another one.
        SyncLock writeLock
            RaiseEvent OnWrite(buffer, index, count)
        End SyncLock
    End Sub

    Public Overrides Sub WriteLine(ByVal value As String)
        Write(value & CoreNewLineStr)
    End Sub

    Private ReadOnly Property CoreNewLineStr As String
        Get
            Return New String(CoreNewLine)
        End Get
    End Property
End Class
