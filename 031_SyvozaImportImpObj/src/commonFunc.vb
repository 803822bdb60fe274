Imports System.Data.SqlClient
Imports System.IO
Imports Syvoza.slTools

''' <summary>
''' Helpers shared by the importers: the folders, the old till's field formats (6-byte reals,
''' length-prefixed strings) and the lookups of stores and sellers.
''' </summary>
Public Module commonFunc

    ''' <summary>
    ''' Takes the folders from the options into defs.rootDir and defs.caisseDir (the till folder is
    ''' rootDir when none is set); False after a message when a folder does not exist.
    ''' </summary>
    Public Function InitializeDirectories() As Boolean
        defs.rootDir = importOptMgr.opt.rootDir
        defs.caisseDir = importOptMgr.opt.caisseDir
        If String.IsNullOrEmpty(defs.caisseDir) Then defs.caisseDir = defs.rootDir
        For Each dir As String In New String() {defs.rootDir, defs.caisseDir}
            If String.IsNullOrEmpty(dir) OrElse Not Directory.Exists(dir) Then
                SyvozaMessage.Show(String.Format("Le répertoire '{0}' est introuvable.", dir), "Vérifiez les options d'importation.", "Importation")
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A 6-byte real of the old till (exponent byte biased by 129, then 39 bits of mantissa and
    ''' the sign bit, little-endian); an exponent of 0 is zero.
    ''' </summary>
    Public Function RealToDouble(ByVal st As String) As Double
        Dim b() As Byte = cConvert.ToBytes(st)
        If b.Length < 6 OrElse b(0) = 0 Then Return 0
        Dim mantissa As Double = 0
        For i As Integer = 5 To 1 Step -1
            mantissa = mantissa * 256 + If(i = 5, b(i) And &H7F, b(i))
        Next
        Dim value As Double = (1 + mantissa / 2 ^ 39) * 2 ^ (CInt(b(0)) - 129)
        If (b(5) And &H80) <> 0 Then value = -value
        ' The old till computed in binary reals: the value is rounded to 6 decimals to drop the binary noise (19.6, not 19.600000000000001).
        Return Math.Round(value, 6)
    End Function

    ''' <summary>
    ''' The index-th (from 1) slot of recordLength characters of a field of fixed slots. Each slot
    ''' holds a string: its length byte and its characters. wholeSlot returns the slot as it is.
    ''' </summary>
    Public Function GetRecord(ByVal st As String, ByVal index As Integer, ByVal recordLength As Integer, ByVal wholeSlot As Boolean) As String
        Dim start As Integer = (index - 1) * recordLength
        If start >= st.Length Then Return ""
        Dim slot As String = st.Substring(start, Math.Min(recordLength, st.Length - start))
        If wholeSlot Then Return slot
        Dim length As Integer = Math.Min(AscW(slot(0)) And &HFF, slot.Length - 1)
        Return slot.Substring(1, length)
    End Function

    ''' <summary>
    ''' The store of a till file: the characters of its name after the first prefixLength ones (and
    ''' before the extension) are the store's initials; a name without them belongs to the first
    ''' store. -1 when the database holds no such store.
    ''' </summary>
    Public Function MagIdFromFileName(ByVal fileName As String, ByVal prefixLength As Integer) As Integer
        Dim name As String = Path.GetFileNameWithoutExtension(cTools.SubstringAfter(fileName, "\"))
        Dim code As String = If(name.Length > prefixLength, name.Substring(prefixLength), "")
        Using cn As New SqlConnection(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            cn.Open()
            Using cmd As New SqlCommand("SELECT MIN(id) FROM FournMag WHERE [type] = 2 AND (@code = '' OR initiales = @code OR nomCourt = @code)", cn)
                cmd.Parameters.AddWithValue("@code", code)
                Dim id As Object = cmd.ExecuteScalar()
                If id Is Nothing OrElse IsDBNull(id) Then Return -1
                Return CInt(id)
            End Using
        End Using
    End Function

    ''' <summary>The seller of that name in the store, created (active) when missing.</summary>
    Public Function GetOrAddVendeur(ByVal nom As String, ByVal idMag As Integer) As Integer
        Using cn As New SqlConnection(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            cn.Open()
            Using cmd As New SqlCommand("SELECT MIN(id) FROM Vendeur WHERE nom = @nom AND idMag = @idMag", cn)
                cmd.Parameters.AddWithValue("@nom", nom)
                cmd.Parameters.AddWithValue("@idMag", idMag)
                Dim id As Object = cmd.ExecuteScalar()
                If id IsNot Nothing AndAlso Not IsDBNull(id) Then Return CInt(id)
                cmd.CommandText = "INSERT INTO Vendeur (nom, idMag, actif) VALUES (@nom, @idMag, 1); SELECT CAST(SCOPE_IDENTITY() AS int)"
                Return CInt(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

End Module
