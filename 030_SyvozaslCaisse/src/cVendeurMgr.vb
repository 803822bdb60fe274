Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' The sellers of the shop and their time clock (table Pointeuse). Offline, the list comes from
''' Data\Vendeurs.xml and the clockings wait in Data\Pointeuse.dat until the next start connected.
''' </summary>
Public Class cVendeurMgr

    ''' <summary>
    ''' Values stored as evtType in Pointeuse and in the offline file. [in] and out are aliases
    ''' sharing 1 and 2 with Arrivee and Depart.
    ''' </summary>
    Public Enum typePointage
        Aucun = 0
        Arrivee = 1
        Depart = 2
        [in] = Arrivee
        out = Depart
    End Enum

    ''' <summary>
    ''' Sellers listed, with columns idVendeur, nom, prenom and password, whether filled from SQL or
    ''' read back from the XML that SaveDataLocally writes.
    ''' </summary>
    Private vendeurs As DataTable

    Private Shared ReadOnly Property VendeursFile As String
        Get
            Return Path.Combine(LocalDataPath, "Vendeurs.xml")
        End Get
    End Property

    Private Shared ReadOnly Property PointeuseFile As String
        Get
            Return Path.Combine(LocalDataPath, "Pointeuse.dat")
        End Get
    End Property

    Public Sub New()
        RefreshData()
    End Sub

    Public Sub RefreshData()
        ' A fresh table on each refresh. When offline with no saved file it stays empty, so
        ' VendeursCount is 0 and UsePointeuse is False.
        vendeurs = New DataTable("Vendeur")
        If slConnect.defs.gTxMgr.isConnected Then
            Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
                cx.Open()
                ' Active sellers of this shop, plus those with idMag 0, which every shop lists.
                Using da As New SqlDataAdapter("SELECT id AS idVendeur, nom, prenom, [password] FROM dbo.Vendeur WHERE actif = 1 AND (idMag = @idMag OR idMag = 0) ORDER BY nom, prenom", cx)
                    da.SelectCommand.Parameters.AddWithValue("@idMag", slBase.defs.MyPoste.IdMag)
                    da.Fill(vendeurs)
                End Using
            End Using
        ElseIf File.Exists(VendeursFile) Then
            ' The schema written with the XML (WriteSchema) brings the column types back, so
            ' idVendeur is read as a number again.
            vendeurs.ReadXml(VendeursFile)
        End If
    End Sub

    Public ReadOnly Property MesVendeurs As DataRowCollection
        Get
            Return vendeurs.Rows
        End Get
    End Property

    Public ReadOnly Property VendeursCount As Integer
        Get
            Return vendeurs.Rows.Count
        End Get
    End Property

    ''' <summary>The time clock is used when the shop's sellers have a password to clock in with.</summary>
    Public ReadOnly Property UsePointeuse As Boolean
        Get
            ' One seller with a non-empty password is enough to turn the time clock on.
            Return vendeurs.Rows.Cast(Of DataRow).Any(Function(r) Not IsDBNull(r("password")) AndAlso CStr(r("password")).Length > 0)
        End Get
    End Property

    Private Function FindRow(ByVal idVendeur As Integer) As DataRow
        ' Nothing when the id is not among the listed sellers.
        Return vendeurs.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) CInt(r("idVendeur")) = idVendeur)
    End Function

    Public Function VendeurName(ByVal idVendeur As Integer) As String
        Dim r As DataRow = FindRow(idVendeur)
        If r Is Nothing Then Return ""
        ' prenom and nom joined by a space, or nom alone when prenom is null.
        Return (If(IsDBNull(r("prenom")), "", CStr(r("prenom")) & " ") & CStr(r("nom"))).Trim
    End Function

    Public Function IsValidPassword(ByVal idVendeur As Integer, ByVal password As String) As Boolean
        Dim r As DataRow = FindRow(idVendeur)
        ' An unknown seller, or one with a null password, never matches, even for an empty
        ' password.
        If r Is Nothing OrElse IsDBNull(r("password")) Then Return False
        Return CStr(r("password")) = password
    End Function

    ''' <summary>The last clocking of the seller today in the shop (Aucun when none).</summary>
    Public Function VendeurStatusPointage(ByVal idVendeur As Integer, ByVal idMag As Integer) As typePointage
        ' Offline clockings sit in the local file and are not read here, so offline the status is
        ' always Aucun.
        If Not slConnect.defs.gTxMgr.isConnected Then Return typePointage.Aucun
        Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            ' Only clockings from midnight today count. Equal times are settled by the highest id,
            ' the row inserted last.
            Using cmd As New SqlCommand("SELECT TOP 1 evtType FROM dbo.Pointeuse WHERE idVendeur = @idVendeur AND evtMag = @idMag AND evtDate >= @today ORDER BY evtDate DESC, id DESC", cx)
                cmd.Parameters.AddWithValue("@idVendeur", idVendeur)
                cmd.Parameters.AddWithValue("@idMag", idMag)
                cmd.Parameters.AddWithValue("@today", Now.Date)
                Dim o As Object = cmd.ExecuteScalar
                If o Is Nothing OrElse IsDBNull(o) Then Return typePointage.Aucun
                Return CType(CInt(o), typePointage)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Connected, the clocking goes straight to the database. Offline, it is appended to the local
    ''' file with the time it happened, for SaveLocaDataToDB to write later.
    ''' </summary>
    Public Sub AddPointage(ByVal idVendeur As Integer, ByVal evtType As typePointage)
        If slConnect.defs.gTxMgr.isConnected Then
            WritePointage(idVendeur, evtType, Now, slBase.defs.MyPoste.IdMag)
        Else
            Directory.CreateDirectory(LocalDataPath)
            ' One line per clocking: idVendeur;type number;time in the round-trip "o"
            ' format;idMag, ended by CRLF. The "o" format is what the RoundtripKind parse in
            ' SaveLocaDataToDB reads back.
            File.AppendAllText(PointeuseFile, String.Format("{0};{1};{2:o};{3}{4}", idVendeur, CInt(evtType), Now, slBase.defs.MyPoste.IdMag, vbCrLf))
        End If
    End Sub

    Private Shared Sub WritePointage(ByVal idVendeur As Integer, ByVal evtType As typePointage, ByVal evtDate As Date, ByVal idMag As Integer)
        Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            Using cmd As New SqlCommand("INSERT INTO dbo.Pointeuse (idVendeur, evtType, evtDate, evtMag) VALUES (@idVendeur, @evtType, @evtDate, @evtMag)", cx)
                cmd.Parameters.AddWithValue("@idVendeur", idVendeur)
                cmd.Parameters.AddWithValue("@evtType", CInt(evtType))
                cmd.Parameters.AddWithValue("@evtDate", evtDate)
                cmd.Parameters.AddWithValue("@evtMag", idMag)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Keeps the sellers for the offline mode.</summary>
    Public Sub SaveDataLocally()
        ' WriteXml does not create folders, so the data folder is made first (a no-op when it
        ' exists).
        Directory.CreateDirectory(LocalDataPath)
        vendeurs.WriteXml(VendeursFile, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>Writes the clockings made offline into the database, then drops their file.</summary>
    Public Shared Sub SaveLocaDataToDB()
        If Not File.Exists(PointeuseFile) Then Exit Sub
        ' Each line is inserted with its own saved time and shop, not the current ones.
        For Each line As String In File.ReadAllLines(PointeuseFile)
            Dim p() As String = line.Split(";"c)
            ' Lines that do not split into exactly four fields are skipped.
            If p.Length = 4 Then
                WritePointage(CInt(p(0)), CType(CInt(p(1)), typePointage), Date.Parse(p(2), Nothing, Globalization.DateTimeStyles.RoundtripKind), CInt(p(3)))
            End If
        Next
        ' Reached only when every insert succeeded. An exception leaves the file in place.
        File.Delete(PointeuseFile)
    End Sub

End Class
