Imports System.Text
Imports Azure
Imports Azure.Core
Imports Azure.Storage.Blobs
Imports Azure.Storage.Blobs.Models

''' <summary>
''' The model images of a company in a blob container of the storage account, named from the
''' company code. The container is readable anonymously blob by blob, so the back office and the
''' till download an image with a plain HTTP GET of GetBaseStorageURL(code) &amp; fileName
''' (slConnect frmFileTransfer/BatchDownloader).
''' </summary>
Public Class AzureBlobMgr
    Implements AzureMgtInterface

    Private ReadOnly _service As BlobServiceClient

    Public Sub New(connectionString As String)
        If String.IsNullOrEmpty(connectionString) Then
            Throw New ArgumentException("Chaîne de connexion Azure Storage vide.", NameOf(connectionString))
        End If
        Dim options As New BlobClientOptions()
        ' A storage account that does not answer must not keep the programs waiting for minutes.
        options.Retry.MaxRetries = 1
        options.Retry.NetworkTimeout = TimeSpan.FromSeconds(30)
        _service = New BlobServiceClient(connectionString, options)
    End Sub

    Public ReadOnly Property IsDummy As Boolean Implements AzureMgtInterface.IsDummy
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Container name of a company: the code in lower case, every character other than a-z/0-9
    ''' turned into a hyphen (no double, leading or trailing hyphen), padded with "0" to the
    ''' 3 characters Azure requires and cut at 63.
    ''' </summary>
    Public Shared Function ContainerName(companyCode As String) As String
        If companyCode Is Nothing OrElse companyCode.Trim().Length = 0 Then
            Throw New ArgumentException("Code société vide : pas de conteneur Azure.", NameOf(companyCode))
        End If
        Dim sb As New StringBuilder()
        For Each c As Char In companyCode.Trim().ToLowerInvariant()
            If (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "0"c AndAlso c <= "9"c) Then
                sb.Append(c)
            ElseIf sb.Length > 0 AndAlso sb(sb.Length - 1) <> "-"c Then
                sb.Append("-"c)
            End If
        Next
        Dim name As String = sb.ToString().TrimEnd("-"c)
        If name.Length = 0 Then
            Throw New ArgumentException("Code société sans lettre ni chiffre : pas de conteneur Azure.", NameOf(companyCode))
        End If
        If name.Length > 63 Then name = name.Substring(0, 63).TrimEnd("-"c)
        Return name.PadRight(3, "0"c)
    End Function

    Private Function Container(companyCode As String) As BlobContainerClient
        Return _service.GetBlobContainerClient(ContainerName(companyCode))
    End Function

    Public Function GetBaseStorageURL(companyCode As String) As String Implements AzureMgtInterface.GetBaseStorageURL
        Dim url As String = Container(companyCode).Uri.AbsoluteUri
        If Not url.EndsWith("/") Then url &= "/"
        Return url
    End Function

    ''' <summary>False also when the storage account cannot be reached (the error is traced).</summary>
    Public Function ContainerExists(companyCode As String) As Boolean Implements AzureMgtInterface.ContainerExists
        Try
            Return Container(companyCode).Exists().Value
        Catch ex As Exception When TypeOf ex Is RequestFailedException OrElse TypeOf ex Is AggregateException
            Trace.WriteLine("slAzureInterface: ContainerExists(" & companyCode & "): " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the company's container if needed (anonymous read of blobs) and uploads each file
    ''' under its file name, replacing an older blob of that name. Every file is tried; the files
    ''' that could not be sent are then named in one IOException.
    ''' </summary>
    Public Sub UploadFiles(companyCode As String, files As List(Of String)) Implements AzureMgtInterface.UploadFiles
        If files Is Nothing OrElse files.Count = 0 Then Exit Sub
        Dim c As BlobContainerClient = Container(companyCode)
        c.CreateIfNotExists(PublicAccessType.Blob)

        Dim failures As New List(Of String)
        For Each file As String In files
            Try
                Dim localPath As String = LocalFilePath(file)
                Dim headers As New BlobHttpHeaders With {.ContentType = ContentTypeOf(localPath)}
                Using s As Stream = IO.File.OpenRead(localPath)
                    c.GetBlobClient(BlobName(file)).Upload(s, New BlobUploadOptions With {.HttpHeaders = headers})
                End Using
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse
                                        TypeOf ex Is RequestFailedException OrElse TypeOf ex Is AggregateException
                Trace.WriteLine("slAzureInterface: envoi de " & file & " : " & ex.Message)
                failures.Add(file & " (" & ex.Message & ")")
            End Try
        Next
        If failures.Count > 0 Then
            Throw New IOException("Fichiers non envoyés sur Azure : " & String.Join(", ", failures))
        End If
    End Sub

    ' The callers join folder and name with "\" (Windows paths); the blob gets the name alone.
    Private Shared Function BlobName(file As String) As String
        Dim i As Integer = file.LastIndexOfAny({"\"c, "/"c})
        Return file.Substring(i + 1)
    End Function

    ' Under Mono without MONO_IOMAP a "\" is not a separator: try the path with "/" as well.
    Private Shared Function LocalFilePath(file As String) As String
        If Not IO.File.Exists(file) AndAlso Path.DirectorySeparatorChar = "/"c AndAlso file.Contains("\") Then
            Dim unixPath As String = file.Replace("\"c, "/"c)
            If IO.File.Exists(unixPath) Then Return unixPath
        End If
        Return file
    End Function

    Private Shared Function ContentTypeOf(file As String) As String
        Select Case Path.GetExtension(file).ToLowerInvariant()
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case ".png" : Return "image/png"
            Case ".gif" : Return "image/gif"
            Case ".bmp" : Return "image/bmp"
            Case ".tif", ".tiff" : Return "image/tiff"
            Case Else : Return "application/octet-stream"
        End Select
    End Function
End Class
