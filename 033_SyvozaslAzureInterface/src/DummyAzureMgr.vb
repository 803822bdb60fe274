''' <summary>Returned by AzureLoader when the Azure functions cannot be loaded.</summary>
Public Class DummyAzureMgr
    Implements AzureMgtInterface

    ''' <summary>
    ''' Always True, so a caller can tell this manager apart from a working one before relying on
    ''' the members below.
    ''' </summary>
    Public ReadOnly Property IsDummy As Boolean Implements AzureMgtInterface.IsDummy
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' No storage means no base URL, so Nothing is returned instead of a string ending with "/".
    ''' </summary>
    Public Function GetBaseStorageURL(companyCode As String) As String Implements AzureMgtInterface.GetBaseStorageURL
        Return Nothing
    End Function

    Public Function ContainerExists(companyCode As String) As Boolean Implements AzureMgtInterface.ContainerExists
        ' Callers see every company's container as absent.
        Return False
    End Function

    ''' <summary>
    ''' Does nothing: no file is read or sent, and no error is raised.
    ''' </summary>
    Public Sub UploadFiles(companyCode As String, files As List(Of String)) Implements AzureMgtInterface.UploadFiles
    End Sub
End Class
