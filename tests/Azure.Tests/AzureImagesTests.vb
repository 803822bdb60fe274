Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Net
Imports Syvoza.slConnect

''' <summary>
''' The model images on Azure storage (Azurite here): Admin uploads them (frmTransfer
''' SendSelectionToAzure: AzureLoader.LoadAzureAssembly().UploadFiles(gCompanyCode, folder &amp; "\" &amp; name)),
''' the back office and the till load them from GetBaseStorageURL(gCompanyCode) &amp; name through
''' slConnect's frmFileTransfer (cTransferMgr), and Admin's options enable "images on Azure"
''' only when ContainerExists(gCompanyCode).
''' </summary>
Public Class AzureImagesTests
    Implements IClassFixture(Of AzuriteFixture)
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new instance of this class, so each test gets its own image folder and
    ''' company code, and tests never see each other's files or containers.
    ''' </summary>
    Private ReadOnly _imageDir As String
    Private ReadOnly _companyCode As String

    Public Sub New(fixture As AzuriteFixture)
        _imageDir = Path.Combine(Path.GetTempPath(), "azure-img-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(_imageDir)
        ' "TST" plus the first 8 hex digits of a new Guid, upper-cased (for example
        ' "TST3F9A0C1B"), makes a company code no earlier test or run has used. That is why the
        ' container can be asserted absent before the first upload.
        _companyCode = "TST" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpperInvariant()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears the connection string set by the last two tests, so the next test loads the
        ' manager from the normal setting and not from a broken one.
        AzureLoader.ConnectionString = Nothing
        Directory.Delete(_imageDir, True)
    End Sub

    ''' <summary>
    ''' Writes a 6×4 PNG of one colour into the image folder and returns the bytes of that file.
    ''' Downloads are compared with these bytes. Calling it again with the same name overwrites the
    ''' file.
    ''' </summary>
    Private Function MakeImage(name As String, color As Color) As Byte()
        Using bmp As New Bitmap(6, 4)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(color)
            End Using
            bmp.Save(Path.Combine(_imageDir, name), ImageFormat.Png)
        End Using
        Return File.ReadAllBytes(Path.Combine(_imageDir, name))
    End Function

    ' Admin joins the image folder and the checked names with a backslash.
    Private Function AdminPath(name As String) As String
        Return _imageDir & "\" & name
    End Function

    <Fact>
    Public Sub AdminUploadCreatesTheCompanyContainerAndPublishesTheImage()
        Dim bytes As Byte() = MakeImage("MOD001.png", Color.Red)
        ' Here the loader must give the real manager, not the dummy one that an unusable setting
        ' produces.
        Dim mgr As AzureMgtInterface = AzureLoader.LoadAzureAssembly()
        Assert.False(mgr.IsDummy)
        Assert.False(mgr.ContainerExists(_companyCode))

        mgr.UploadFiles(_companyCode, New List(Of String) From {AdminPath("MOD001.png")})

        Assert.True(mgr.ContainerExists(_companyCode))
        ' Read anonymously, as the stations do.
        Using wc As New WebClient()
            ' The blob must come back byte for byte over an unauthenticated GET and be served as
            ' image/png, so the upload has to set the content type.
            Assert.Equal(bytes, wc.DownloadData(mgr.GetBaseStorageURL(_companyCode) & "MOD001.png"))
            Assert.Equal("image/png", wc.ResponseHeaders(HttpResponseHeader.ContentType))
        End Using
    End Sub

    <Fact>
    Public Sub BackOfficeAndTillLoadTheUploadedImageFromTheStorageURL()
        ' The space in the name checks that the name survives the upload, the URL built from the
        ' base storage URL, and the download to the station folder.
        Dim bytes As Byte() = MakeImage("MOD 002.png", Color.Blue)
        AzureLoader.LoadAzureAssembly().UploadFiles(_companyCode, New List(Of String) From {AdminPath("MOD 002.png")})

        ' frmDetail/frmCaisse2 start-up: myTransferMgr.AzureStorageURL = gAzureMgr.GetBaseStorageURL(gCompanyCode)
        Dim baseUrl As String = AzureLoader.LoadAzureAssembly().GetBaseStorageURL(_companyCode)
        ' The container is the lower-cased company code under Azurite's devstoreaccount1 account.
        ' The trailing slash lets callers append a bare file name.
        Assert.Equal("http://127.0.0.1:10000/devstoreaccount1/" & _companyCode.ToLowerInvariant() & "/", baseUrl)

        ' cTransferMgr.StartImageTransfer/StartTransfer: New frmFileTransfer(AzureStorageURL), Show,
        ' StartDownload(queued file name -> queue id, image folder), results through DownloadFinished.
        Dim stationImages As String = Path.Combine(_imageDir, "station")
        Dim results As New List(Of DownloadFinishedEventArgs)
        Using frm As New frmFileTransfer(baseUrl)
            AddHandler frm.DownloadFinished, Sub(s, e) results.Add(e)
            frm.Show()
            ' The Hashtable maps each queued file name to its queue id (12 here). DownloadFinished
            ' reports each file back by name.
            frm.StartDownload(New Hashtable From {{"MOD 002.png", 12L}}, stationImages)
            frm.Hide()
        End Using

        ' Exactly one event is expected for the one queued file.
        Dim result As DownloadFinishedEventArgs = Assert.Single(results)
        Assert.True(result.Success)
        Assert.Equal("MOD 002.png", result.FileName)
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(stationImages, "MOD 002.png")))
        Using img As Image = Image.FromFile(Path.Combine(stationImages, "MOD 002.png"))
            Assert.Equal(New Size(6, 4), img.Size)
        End Using
    End Sub

    <Fact>
    Public Sub SendingAnImageAgainReplacesTheStoredOne()
        Dim mgr As AzureMgtInterface = AzureLoader.LoadAzureAssembly()
        MakeImage("MOD003.png", Color.Red)
        mgr.UploadFiles(_companyCode, New List(Of String) From {AdminPath("MOD003.png")})
        ' Same file name, new colour: the second upload must overwrite the blob, not keep the red
        ' one or fail because it already exists.
        Dim newer As Byte() = MakeImage("MOD003.png", Color.Green)

        mgr.UploadFiles(_companyCode, New List(Of String) From {AdminPath("MOD003.png")})

        Using wc As New WebClient()
            Assert.Equal(newer, wc.DownloadData(mgr.GetBaseStorageURL(_companyCode) & "MOD003.png"))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingFileIsNamedAfterTheOthersAreSent()
        Dim mgr As AzureMgtInterface = AzureLoader.LoadAzureAssembly()
        Dim bytes As Byte() = MakeImage("MOD004.png", Color.Yellow)

        ' The missing file comes first in the list. UploadFiles must still send MOD004.png and
        ' only then raise one IOException naming just the missing file.
        Dim ex As IOException = Assert.Throws(Of IOException)(
            Sub() mgr.UploadFiles(_companyCode, New List(Of String) From {AdminPath("ABSENT.png"), AdminPath("MOD004.png")}))

        Assert.Contains("ABSENT.png", ex.Message)
        Assert.DoesNotContain("MOD004.png", ex.Message)
        Using wc As New WebClient()
            Assert.Equal(bytes, wc.DownloadData(mgr.GetBaseStorageURL(_companyCode) & "MOD004.png"))
        End Using
    End Sub

    <Fact>
    Public Sub TheContainerNameIsTheCompanyCodeMadeValidForAzure()
        Dim mgr As AzureMgtInterface = AzureLoader.LoadAzureAssembly()
        ' Worked cases: " Syv_ 01 " is trimmed and lower-cased, and its "_ " becomes a single
        ' hyphen, giving "syv-01". "AB" is padded to "ab0" to reach Azure's three-character
        ' minimum for container names. An empty code is rejected with ArgumentException.
        Assert.EndsWith("/devstoreaccount1/syv-01/", mgr.GetBaseStorageURL(" Syv_ 01 "))
        Assert.EndsWith("/devstoreaccount1/ab0/", mgr.GetBaseStorageURL("AB"))
        Assert.Throws(Of ArgumentException)(Function() mgr.GetBaseStorageURL(""))
    End Sub

    <Fact>
    Public Sub AnUnusableStorageSettingGivesTheDummyManager()
        ' A string that cannot be parsed as a connection string makes the loader fall back to the
        ' dummy manager instead of throwing.
        AzureLoader.ConnectionString = "ceci n'est pas une chaîne de connexion"

        Dim mgr As AzureMgtInterface = AzureLoader.LoadAzureAssembly()

        ' The programs then show "Les fonctionnalités Azure ne peuvent pas être chargées." and
        ' leave the storage URL unset.
        Assert.True(mgr.IsDummy)
        ' The dummy returns Nothing for the URL and False for the container check, which keeps
        ' "images on Azure" off.
        Assert.Null(mgr.GetBaseStorageURL(_companyCode))
        Assert.False(mgr.ContainerExists(_companyCode))
    End Sub

    <Fact>
    Public Sub AnUnreachableStorageAccountLeavesImagesOnAzureDisabled()
        ' This string parses, but its blob endpoint is not on the Azurite port. The manager is
        ' therefore real, and ContainerExists must answer False without throwing.
        AzureLoader.ConnectionString = "DefaultEndpointsProtocol=http;AccountName=devstoreaccount1;AccountKey=AAAAAAAA;BlobEndpoint=http://127.0.0.1:9/devstoreaccount1;"

        Dim mgr As AzureMgtInterface = AzureLoader.LoadAzureAssembly()

        Assert.False(mgr.IsDummy)
        Assert.False(mgr.ContainerExists(_companyCode))
    End Sub
End Class
