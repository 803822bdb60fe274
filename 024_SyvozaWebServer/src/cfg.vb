Imports System.Data.SqlClient
Imports System.IO
Imports Syvoza.slConfigMgr
Imports Syvoza.slConnect

''' <summary>
''' Configuration of the server. The database comes from the workstation's connection settings
''' (gDBConfigMgr, DBConfig.xml beside the program), or from the command line (-d name) for a
''' second instance; the server's own settings and last results are kept under "ServerConfig"
''' (or "ServerConfig_name" for a second instance) by slConfigMgr. The image folder is the one
''' Admin uses for this database; whether images are on Azure is a shop option.
''' </summary>
Public Module cfg

    ''' <summary>What SaveConfig keeps, field by field.</summary>
    Public Structure ServerConfig
        Dim backupDirectory As String
        Dim fullBackupHour As Integer
        Dim incBackupInterval As Integer
        Dim lastFullBackupDate As Date
        Dim lastIncBackupDate As Date
        Dim lastFullBackupResult As String
        Dim lastIncBackupResult As String
        Dim lastTransferBackupResult As String
        Dim lastZipFile As String
        Dim lastTransferredZipDate As Date
        Dim shouldTransferBackupToPoste As Boolean
        Dim transferBackupPosteId As Integer
        Dim shouldTransferBackupToSyvoza As Boolean
        Dim shouldPublishWeb As Boolean
        Dim shouldPublishiPhone As Boolean
        Dim webCode As String
        Dim iPhoneCode As String
    End Structure

    Private configName As String = "ServerConfig"

    Public dbName As String = ""
    Public CxString As String = ""
    Public isAzure As Boolean
    Public imagesOnAzure As Boolean
    Public imageDirectory As String = ""

    ''' <summary>Folder of the backup files; empty gives the Sauvegardes folder beside the program.</summary>
    Public backupDirectory As String = ""
    ''' <summary>Hour of the day of the daily full backup.</summary>
    Public fullBackupHour As Integer = 1
    ''' <summary>Minutes between two regular (differential) backups; 0 turns them off.</summary>
    Public incBackupInterval As Integer = 60
    Public lastFullBackupDate As Date
    Public lastIncBackupDate As Date

    ''' <summary>", date, result" texts shown in the backup list at the next start.</summary>
    Public lastFullBackupResult As String = ""
    Public lastIncBackupResult As String = ""
    Public lastTransferBackupResult As String = ""
    ''' <summary>The compressed full backup; empty when none was made.</summary>
    Public lastZipFile As String = ""
    Public lastTransferredZipDate As Date

    Public shouldTransferBackupToPoste As Boolean
    ''' <summary>The workstation (Poste id) the compressed backups are offered to.</summary>
    Public transferBackupPosteId As Integer
    Public shouldTransferBackupToSyvoza As Boolean
    Public ShouldPublishWeb As Boolean
    Public ShouldPublishiPhone As Boolean
    Public webCode As String = ""
    ''' <summary>The company's code at Syvoza (iPhone publishing, backup transfer, maintenance check).</summary>
    Public iPhoneCode As String = ""

    ''' <summary>
    ''' False when no server or database is configured on this machine. name is the database of
    ''' a second instance, "" for the main one.
    ''' </summary>
    Public Function Init(ByVal name As String) As Boolean
        gDBConfigMgr.LoadOptions()
        If name.Length > 0 Then
            ' The other database is used without changing the machine's settings.
            gDBConfigMgr.saveOptionsToFile = False
            gDBConfigMgr.database = name
            configName = "ServerConfig_" & name
        End If
        If String.IsNullOrEmpty(gDBConfigMgr.server) OrElse String.IsNullOrEmpty(gDBConfigMgr.database) Then Return False

        dbName = gDBConfigMgr.database
        isAzure = gDBConfigMgr.AzureDB
        CxString = gDBConfigMgr.saCxString

        Dim stored As Object = Nothing
        Try
            stored = ConfigurationManager.Read(configName)
        Catch ex As System.Configuration.ConfigurationErrorsException
            ' An unreadable file gives the defaults; the next SaveConfig writes it again.
        End Try
        If stored IsNot Nothing Then
            Dim c As ServerConfig = CType(stored, ServerConfig)
            backupDirectory = If(c.backupDirectory, "")
            fullBackupHour = c.fullBackupHour
            incBackupInterval = c.incBackupInterval
            lastFullBackupDate = c.lastFullBackupDate
            lastIncBackupDate = c.lastIncBackupDate
            lastFullBackupResult = If(c.lastFullBackupResult, "")
            lastIncBackupResult = If(c.lastIncBackupResult, "")
            lastTransferBackupResult = If(c.lastTransferBackupResult, "")
            lastZipFile = If(c.lastZipFile, "")
            lastTransferredZipDate = c.lastTransferredZipDate
            shouldTransferBackupToPoste = c.shouldTransferBackupToPoste
            transferBackupPosteId = c.transferBackupPosteId
            shouldTransferBackupToSyvoza = c.shouldTransferBackupToSyvoza
            ShouldPublishWeb = c.shouldPublishWeb
            ShouldPublishiPhone = c.shouldPublishiPhone
            webCode = If(c.webCode, "")
            iPhoneCode = If(c.iPhoneCode, "")
        End If

        imageDirectory = GetSetting("Syvoza", "DB" & dbName, "ImageDirectory", Application.StartupPath & "\Images")
        imagesOnAzure = ReadImagesOnAzure()
        Return True
    End Function

    Public Sub SaveConfig()
        Dim c As New ServerConfig
        c.backupDirectory = backupDirectory
        c.fullBackupHour = fullBackupHour
        c.incBackupInterval = incBackupInterval
        c.lastFullBackupDate = lastFullBackupDate
        c.lastIncBackupDate = lastIncBackupDate
        c.lastFullBackupResult = lastFullBackupResult
        c.lastIncBackupResult = lastIncBackupResult
        c.lastTransferBackupResult = lastTransferBackupResult
        c.lastZipFile = lastZipFile
        c.lastTransferredZipDate = lastTransferredZipDate
        c.shouldTransferBackupToPoste = shouldTransferBackupToPoste
        c.transferBackupPosteId = transferBackupPosteId
        c.shouldTransferBackupToSyvoza = shouldTransferBackupToSyvoza
        c.shouldPublishWeb = ShouldPublishWeb
        c.shouldPublishiPhone = ShouldPublishiPhone
        c.webCode = webCode
        c.iPhoneCode = iPhoneCode
        ConfigurationManager.Write(configName, c)
    End Sub

    ''' <summary>
    ''' The shop option "images on Azure", read from the options row as the shop programs read it
    ''' (slCommun.cGlobalOptions); False when the database can't be read.
    ''' </summary>
    Private Function ReadImagesOnAzure() As Boolean
        Try
            Using cx As New SqlConnection(CxString)
                cx.Open()
                Using cmd As New SqlCommand("SELECT optionStr FROM dbo.Options WHERE id = @id", cx)
                    cmd.Parameters.AddWithValue("@id", 1)
                    Dim optionStr As Object = cmd.ExecuteScalar()
                    If optionStr Is Nothing OrElse TypeOf optionStr Is DBNull Then Return False
                    Dim opt As New Syvoza.slCommun.cGlobalOptions
                    opt.SetOptions(CStr(optionStr))
                    Return opt.ImagesOnAzure
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
