''' <summary>
''' What the programs ask of the Azure storage: one blob container per company (named from the
''' company code), holding the model images.
''' </summary>
Public Interface AzureMgtInterface
    ''' <summary>True when the Azure functions could not be loaded; every other member then does nothing.</summary>
    ReadOnly Property IsDummy As Boolean
    ''' <summary>Base URL of the company's container, ending with "/", to which an image file name is appended.</summary>
    Function GetBaseStorageURL(companyCode As String) As String
    ''' <summary>True when the company's container exists on the storage account.</summary>
    Function ContainerExists(companyCode As String) As Boolean
    ''' <summary>Uploads each file (full path) into the company's container under its file name, replacing any older one.</summary>
    Sub UploadFiles(companyCode As String, files As List(Of String))
End Interface
