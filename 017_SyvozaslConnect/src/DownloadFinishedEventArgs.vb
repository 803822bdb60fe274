''' <summary>
''' Carries the outcome of one file transfer to DownloadFinished handlers: Success tells whether it
''' worked, FileName names the file, and TransferError holds the error text. The two-argument
''' constructor leaves TransferError as Nothing, so it carries text only when the three-argument
''' constructor was used for a failure.
''' </summary>
Public Class DownloadFinishedEventArgs : Inherits EventArgs

    Private _success As Boolean
    Private _fileName As String
    Private _transferError As String

    Public Property Success As Boolean
        Get
            Return _success
        End Get
        Set(value As Boolean)
            _success = value
        End Set
    End Property

    Public Property FileName As String
        Get
            Return _fileName
        End Get
        Set(value As String)
            _fileName = value
        End Set
    End Property
    
    Public Property TransferError As String
        Get
            Return _transferError
        End Get
        Set(value As String)
            _transferError = value
        End Set
    End Property

    Public Sub New(ByVal isSuccess As Boolean, ByVal file As String)
        Success = isSuccess
        FileName = file
    End Sub
    
     Public Sub New(ByVal isSuccess As Boolean, ByVal file As String, ByVal trError As String)
        Success = isSuccess
        FileName = file
        TransferError = trError
     End Sub
End Class
