Imports System.IO
Imports System.Text

''' <summary>
''' The program's own ciphers, with a key of their own:
''' - Crypt/Decrypt, CryptFile/DecryptFile: RC4 stream cipher over the UTF-8 bytes of the text; the
'''   result keeps one character per byte (the system's single-byte code page, else Latin-1), so it
'''   can be stored as text and written back with the system's encoding.
''' - Scramble/UnScramble, BuildPassword: shift of the printable ASCII characters, so the result
'''   can serve as a login or a password.
''' - Unclarify/Clarify: Vigenère cipher over printable ASCII for values stored in the database.
''' Each pair round-trips what the program itself encrypts; nothing else is decoded.
''' </summary>
Public Class RC4

    Private Shared ReadOnly cipherKey As Byte() = Encoding.ASCII.GetBytes("slTools.RC4/Syvoza-2k")
    Private Shared ReadOnly byteChars As Encoding = If(Encoding.Default.IsSingleByte, Encoding.Default, Encoding.GetEncoding(28591))
    Private Const scrambleKey As String = "Scr4mbleK3y"
    Private Const vigenereKey As String = "ClarifyDB"
    Private Const firstPrintable As Integer = 33
    Private Const printableCount As Integer = 94

    ''' <summary>
    ''' RC4 over the bytes; the same call encrypts and decrypts.
    ''' </summary>
    Private Shared Function Transform(ByVal data As Byte()) As Byte()
        Dim s(255) As Integer
        Dim i, j, t As Integer
        For i = 0 To 255
            s(i) = i
        Next
        j = 0
        For i = 0 To 255
            j = (j + s(i) + cipherKey(i Mod cipherKey.Length)) And 255
            t = s(i) : s(i) = s(j) : s(j) = t
        Next
        Dim result(data.Length - 1) As Byte
        i = 0 : j = 0
        For k As Integer = 0 To data.Length - 1
            i = (i + 1) And 255
            j = (j + s(i)) And 255
            t = s(i) : s(i) = s(j) : s(j) = t
            result(k) = CByte(data(k) Xor s((s(i) + s(j)) And 255))
        Next
        Return result
    End Function

    Public Function Crypt(ByVal str As String) As String
        If String.IsNullOrEmpty(str) Then Return ""
        Return byteChars.GetString(Transform(Encoding.UTF8.GetBytes(str)))
    End Function

    Public Function Decrypt(ByVal str As String) As String
        If String.IsNullOrEmpty(str) Then Return ""
        Return Encoding.UTF8.GetString(Transform(byteChars.GetBytes(str)))
    End Function

    ''' <summary>
    ''' The encrypted content of a text file, to be written back with the system's encoding.
    ''' </summary>
    Public Function CryptFile(ByVal fileName As String) As String
        Return Crypt(File.ReadAllText(fileName, Encoding.Default))
    End Function

    ''' <summary>
    ''' The clear content of a file written by cTools.EncryptFile.
    ''' </summary>
    Public Function DecryptFile(ByVal fileName As String) As String
        Return Decrypt(File.ReadAllText(fileName, Encoding.Default))
    End Function

    ''' <summary>
    ''' Shifts each printable ASCII character by the key and by nbr; other characters are kept.
    ''' </summary>
    Public Function Scramble(ByVal str As String, ByVal nbr As Integer) As String
        Return Shift(str, scrambleKey, nbr, 1)
    End Function

    Public Function UnScramble(ByVal str As String, ByVal nbr As Integer) As String
        Return Shift(str, scrambleKey, nbr, -1)
    End Function

    ''' <summary>
    ''' Password derived from a name, holding upper and lower case letters, a digit and a symbol.
    ''' </summary>
    Public Function BuildPassword(ByVal str As String) As String
        Return "Sy" & Scramble(str, str.Length) & "#" & (str.Length Mod 10).ToString
    End Function

    Public Function Unclarify(ByVal clearString As String) As String
        Return Shift(clearString, vigenereKey, 0, 1)
    End Function

    Public Function Clarify(ByVal clearString As String) As String
        Return Shift(clearString, vigenereKey, 0, -1)
    End Function

    Private Shared Function Shift(ByVal str As String, ByVal key As String, ByVal nbr As Integer, ByVal direction As Integer) As String
        If String.IsNullOrEmpty(str) Then Return If(str, "")
        Dim sb As New StringBuilder(str.Length)
        For k As Integer = 0 To str.Length - 1
            Dim c As Integer = AscW(str(k))
            If c >= firstPrintable AndAlso c < firstPrintable + printableCount Then
                Dim offset As Integer = (AscW(key(k Mod key.Length)) + nbr + k) Mod printableCount
                Dim n As Integer = (c - firstPrintable + direction * offset) Mod printableCount
                If n < 0 Then n += printableCount
                sb.Append(ChrW(firstPrintable + n))
            Else
                sb.Append(str(k))
            End If
        Next
        Return sb.ToString
    End Function

End Class
