Imports System.IO
Imports System.Net
Imports Syvoza.slConfigMgr

''' <summary>
''' Visitor counter: the counter writes a file per day in a folder; RecordFile reads today's (or
''' yesterday's) count and stores it for the shop (table CaissePassage); the KerViz format is
''' also sent by FTP. Options are kept in the local configuration ("CaissePassage").
''' </summary>
Public Class cCaissePassageMgr
    Implements IDisposable

    Public Enum passageFileType
        passageFileTexte = 0
        passageFileKerViz = 1
    End Enum

    <Serializable()>
    Public Structure passageOpt
        Dim usePassage As Boolean
        Dim directory As String
        Dim fileFormat As passageFileType
        Dim ftpAddress As String
        Dim ftpPort As Integer
        Dim ftpUser As String
        Dim ftpPassword As String
        Dim ftpDirectory As String
    End Structure

    Private opt As passageOpt

    Public Sub New()
        Dim o As Object = ConfigurationManager.Read("CaissePassage")
        ' A stored structure is used as it is; with nothing stored, every option stays at its
        ' default except the FTP port, set to the standard 21.
        If o IsNot Nothing Then opt = CType(o, passageOpt) Else opt.ftpPort = 21
    End Sub

    ''' <summary>
    ''' The property setters change only memory until this is called.
    ''' </summary>
    Public Sub SaveOptions()
        ConfigurationManager.Write("CaissePassage", opt)
    End Sub

    Public Property UsePassage As Boolean
        Get
            Return opt.usePassage
        End Get
        Set(value As Boolean)
            opt.usePassage = value
        End Set
    End Property
    Public Property PassageDirectory As String
        Get
            Return opt.directory
        End Get
        Set(value As String)
            opt.directory = value
        End Set
    End Property
    Public Property PassageFileFormat As passageFileType
        Get
            Return opt.fileFormat
        End Get
        Set(value As passageFileType)
            opt.fileFormat = value
        End Set
    End Property
    Public Property PassageFTPAddress As String
        Get
            Return opt.ftpAddress
        End Get
        Set(value As String)
            opt.ftpAddress = value
        End Set
    End Property
    Public Property PassageFTPPort As Integer
        Get
            Return opt.ftpPort
        End Get
        Set(value As Integer)
            opt.ftpPort = value
        End Set
    End Property
    Public Property PassageFTPUser As String
        Get
            Return opt.ftpUser
        End Get
        Set(value As String)
            opt.ftpUser = value
        End Set
    End Property
    Public Property PassageFTPPassword As String
        Get
            Return opt.ftpPassword
        End Get
        Set(value As String)
            opt.ftpPassword = value
        End Set
    End Property
    Public Property PassageFTPDirectory As String
        Get
            Return opt.ftpDirectory
        End Get
        Set(value As String)
            opt.ftpDirectory = value
        End Set
    End Property

    ''' <summary>The formats offered by the options (ID, Value).</summary>
    Public Shared Function ListFormatsFichiersPassage() As List(Of Syvoza.slTools.ListItem)
        Return New List(Of Syvoza.slTools.ListItem) From {
            New Syvoza.slTools.ListItem("Texte", passageFileType.passageFileTexte),
            New Syvoza.slTools.ListItem("KerViz", passageFileType.passageFileKerViz)}
    End Function

    Private Shared Function FtpUri(ByVal address As String, ByVal port As Integer, ByVal directory As String, ByVal fileName As String) As String
        Dim dir As String = If(directory, "").Trim("/"c)
        Return String.Format("ftp://{0}:{1}/{2}{3}", address, port, If(dir.Length > 0, dir & "/", ""), fileName)
    End Function

    ''' <summary>Lists the FTP folder: True when the server answers with these credentials.</summary>
    Public Shared Function TestFTP(ByVal address As String, ByVal port As Integer, ByVal user As String, ByVal password As String, ByVal directory As String) As Boolean
        Try
            ' An empty file name makes the URI point at the folder itself, which the listing
            ' needs.
            Dim req As FtpWebRequest = CType(WebRequest.Create(FtpUri(address, port, directory, "")), FtpWebRequest)
            req.Method = WebRequestMethods.Ftp.ListDirectory
            req.Credentials = New NetworkCredential(user, password)
            ' Waits 10 seconds at most, so the test cannot hang the options screen indefinitely.
            req.Timeout = 10000
            Using resp As FtpWebResponse = CType(req.GetResponse, FtpWebResponse)
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the counter file of today (or of yesterday) and records the visitors of the shop for
    ''' that day; a KerViz file is also sent to the FTP server.
    ''' </summary>
    Public Sub RecordFile(ByVal idMag As Integer, ByVal today As Boolean)
        ' The folder is the only option checked before reading; with no folder, or a missing one,
        ' nothing is recorded or sent.
        If String.IsNullOrEmpty(opt.directory) OrElse Not IO.Directory.Exists(opt.directory) Then Exit Sub
        ' today = False records yesterday's count, for example at a start after midnight.
        Dim day As Date = If(today, Now.Date, Now.Date.AddDays(-1))
        ' The counter file is named after the day as yyyyMMdd.txt inside the configured folder.
        Dim fileName As String = Path.Combine(opt.directory, day.ToString("yyyyMMdd") & ".txt")
        If Not File.Exists(fileName) Then Exit Sub
        Dim count As Integer = 0
        For Each line As String In File.ReadAllLines(fileName)
            Dim n As Integer
            ' The last ";" field of each line is added. For example, lines "a;b;12" and "c;5" give
            ' 17, a line without ";" is read whole, and a non-numeric last field is skipped.
            If Integer.TryParse(line.Split(";"c).Last.Trim, n) Then count += n
        Next
        ' The count is recorded even when it is 0, as long as the file exists.
        Using pe As New slConnect.cProcExec("SetCaissePassage")
            pe.AddParam("idMag", idMag)
            pe.AddParam("date", day)
            pe.AddParam("nbPassages", count)
            pe.Exec()
        End Using
        ' Only the KerViz format with an FTP address set uploads the file, under its own name, to
        ' the configured folder.
        If opt.fileFormat = passageFileType.passageFileKerViz AndAlso Not String.IsNullOrEmpty(opt.ftpAddress) Then
            Try
                Using wc As New WebClient
                    wc.Credentials = New NetworkCredential(opt.ftpUser, opt.ftpPassword)
                    wc.UploadFile(FtpUri(opt.ftpAddress, opt.ftpPort, opt.ftpDirectory, Path.GetFileName(fileName)), fileName)
                End Using
            Catch ex As Exception
                ' A failed upload only warns the user; the count already stored by
                ' SetCaissePassage stays.
                SyvozaMessage.Show("Envoi FTP du fichier de passage impossible", ex.Message, "Compteur de passage", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Nothing is held that needs releasing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
