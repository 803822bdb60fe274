''' <summary>
''' Binary numbers held in the fixed strings of the till's records (little-endian, one character
''' per byte as FileGet reads them).
''' </summary>
Public Class cConvert

    Private Sub New()
    End Sub

    ''' <summary>The bytes of a string read by FileGet (one byte per character).</summary>
    Public Shared Function ToBytes(ByVal st As String) As Byte()
        Return System.Text.Encoding.GetEncoding(1252).GetBytes(st)
    End Function

    ''' <summary>A 4-byte integer.</summary>
    Public Shared Function CVI(ByVal st As String) As Integer
        Return BitConverter.ToInt32(ToBytes(st), 0)
    End Function

    ''' <summary>A 2-byte integer.</summary>
    Public Shared Function CVS(ByVal st As String) As Short
        Return BitConverter.ToInt16(ToBytes(st), 0)
    End Function

End Class
