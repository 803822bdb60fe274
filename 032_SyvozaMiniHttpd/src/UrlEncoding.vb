Imports System.Text

''' <summary>
''' Decoding of the %XX escapes (UTF-8) and of '+' in the paths and queries of the requests.
''' </summary>
Public NotInheritable Class UrlEncoding

    Private Sub New()
    End Sub

    ''' <summary>"/Images/photo%20bleue.jpg" gives "/Images/photo bleue.jpg"; a broken escape stays as it is.</summary>
    Public Shared Function Decode(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Dim bytes As New List(Of Byte)
        Dim result As New StringBuilder
        Dim i As Integer = 0
        While i < value.Length
            Dim c As Char = value(i)
            If c = "%"c AndAlso i + 2 < value.Length AndAlso IsHex(value(i + 1)) AndAlso IsHex(value(i + 2)) Then
                bytes.Add(Convert.ToByte(value.Substring(i + 1, 2), 16))
                i += 3
                Continue While
            End If
            FlushBytes(bytes, result)
            result.Append(If(c = "+"c, " "c, c))
            i += 1
        End While
        FlushBytes(bytes, result)
        Return result.ToString
    End Function

    Private Shared Sub FlushBytes(ByVal bytes As List(Of Byte), ByVal result As StringBuilder)
        If bytes.Count = 0 Then Return
        result.Append(Encoding.UTF8.GetString(bytes.ToArray))
        bytes.Clear()
    End Sub

    Private Shared Function IsHex(ByVal c As Char) As Boolean
        Return Uri.IsHexDigit(c)
    End Function
End Class
