Imports System.Data.SqlClient

''' <summary>An article as the till knows it offline (saved with BinaryFormatter).</summary>
<Serializable()>
Public Structure artInfo
    Dim idArt As Long
    Dim EAN As String
    Dim fourn As String
    Dim model As String
    Dim categ As String
    Dim designation As String
    ''' <summary>
    ''' When filled by IdArt this is already the workstation rate from GetTVALocale, not the raw
    ''' rate from the database.
    ''' </summary>
    Dim tva As Double
End Structure

''' <summary>The stock of an article in the shop as the till knows it offline.</summary>
<Serializable()>
Public Structure stockInfo
    Dim qte As Integer
    Dim pv As Double
    Dim pvs As Double
    Dim pa As Double
End Structure

''' <summary>
''' Article lookup of the sale: by id or (artId -1) by barcode. This base reads the database
''' (view CaisseBackup / CaisseBackupStocks); the till's cCaisseBackup reads its offline files.
''' </summary>
Public Class cBaseCaisseBackup

    ''' <summary>
    ''' Results of the last IdArt lookup, overwritten on each call; both are reset to empty
    ''' structures when no article matches.
    ''' </summary>
    Public currentArt As artInfo
    Public currentStock As stockInfo

    ''' <summary>
    ''' Used as backup(id, ean): returns the article id found, or -1 when nothing matches. It is
    ''' Overridable, so a derived class can read another source.
    ''' </summary>
    Default Public Overridable ReadOnly Property IdArt(ByVal artId As Long, ByVal CodeEAN As String) As Long
        Get
            Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
                cx.Open()
                ' Only the WHERE clause changes: backup(-1, code) matches codeEAN, while
                ' backup(42, Nothing) matches idArt = 42.
                Dim sql As String = "SELECT TOP 1 idArt, codeEAN, nomFourn, nomMod, nomCat, designation, tva FROM dbo.CaisseBackup WHERE " &
                    If(artId = -1, "codeEAN = @code", "idArt = @id")
                Using cmd As New SqlCommand(sql, cx)
                    ' Both parameters are added whatever the clause, and a Nothing barcode is sent
                    ' as an empty string.
                    cmd.Parameters.AddWithValue("@code", If(CodeEAN, ""))
                    cmd.Parameters.AddWithValue("@id", artId)
                    Using r As SqlDataReader = cmd.ExecuteReader
                        If Not r.Read Then
                            currentArt = Nothing
                            currentStock = Nothing
                            Return -1
                        End If
                        currentArt.idArt = CLng(r("idArt"))
                        ' NULL text columns become "", so callers never get Nothing in these
                        ' fields.
                        currentArt.EAN = If(IsDBNull(r("codeEAN")), "", CStr(r("codeEAN")))
                        currentArt.fourn = If(IsDBNull(r("nomFourn")), "", CStr(r("nomFourn")))
                        currentArt.model = If(IsDBNull(r("nomMod")), "", CStr(r("nomMod")))
                        currentArt.categ = If(IsDBNull(r("nomCat")), "", CStr(r("nomCat")))
                        currentArt.designation = If(IsDBNull(r("designation")), "", CStr(r("designation")))
                        ' A NULL rate becomes 0 before GetTVALocale; with a local file, 0 is
                        ' replaced only when the file lists it.
                        currentArt.tva = GetTVALocale(If(IsDBNull(r("tva")), 0, CDbl(r("tva"))))
                    End Using
                End Using
                ' The first reader is closed by its Using before this command runs on the same
                ' connection, which allows only one open reader at a time.
                Using cmd As New SqlCommand("SELECT qteStock, pv, pvs, pa FROM dbo.CaisseBackupStocks WHERE idArt = @id AND idMag = @idMag", cx)
                    cmd.Parameters.AddWithValue("@id", currentArt.idArt)
                    cmd.Parameters.AddWithValue("@idMag", slBase.defs.MyPoste.IdMag)
                    Using r As SqlDataReader = cmd.ExecuteReader
                        ' The stock is reset first, so an article with no row for this shop
                        ' returns qte 0 and zero prices, not the values of the previous article.
                        currentStock = Nothing
                        If r.Read Then
                            currentStock.qte = CInt(r("qteStock"))
                            currentStock.pv = CDbl(r("pv"))
                            currentStock.pvs = CDbl(r("pvs"))
                            currentStock.pa = CDbl(r("pa"))
                        End If
                    End Using
                End Using
                ' Returns the id read from the row, so a barcode search also yields the article
                ' id.
                Return currentArt.idArt
            End Using
        End Get
    End Property

End Class
