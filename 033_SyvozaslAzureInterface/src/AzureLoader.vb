Imports System.Runtime.CompilerServices

''' <summary>
''' Builds the Azure manager the programs use. When the Azure libraries cannot be loaded or the
''' storage setting is unusable, a dummy manager is returned (IsDummy = True) and the callers show
''' "Les fonctionnalités Azure ne peuvent pas être chargées.".
''' </summary>
Public Class AzureLoader

    Private Shared _connectionString As String

    ''' <summary>
    ''' Connection string of the storage account. By default My.Settings.AzureStorageConnectionString
    ''' (section applicationSettings/Syvoza.slAzureInterface.My.MySettings of the program's .config;
    ''' "UseDevelopmentStorage=true" = Azurite on http://127.0.0.1:10000).
    ''' </summary>
    Public Shared Property ConnectionString As String
        Get
            If String.IsNullOrEmpty(_connectionString) Then
                Return My.Settings.AzureStorageConnectionString
            End If
            Return _connectionString
        End Get
        Set(value As String)
            _connectionString = value
        End Set
    End Property

    Public Shared Function LoadAzureAssembly() As AzureMgtInterface
        Try
            Return CreateBlobMgr(ConnectionString)
        Catch ex As Exception
            ' Missing Azure.* assemblies surface here as FileNotFoundException/TypeLoadException
            ' when CreateBlobMgr is compiled; a malformed connection string as FormatException.
            Trace.WriteLine("slAzureInterface: Azure non disponible: " & ex.ToString())
            Return New DummyAzureMgr()
        End Try
    End Function

    ' Kept apart so that the Azure types are only resolved inside the Try above.
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Shared Function CreateBlobMgr(connectionString As String) As AzureMgtInterface
        Return New AzureBlobMgr(connectionString)
    End Function
End Class
