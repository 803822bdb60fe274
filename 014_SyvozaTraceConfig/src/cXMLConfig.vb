Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Reads and writes a configuration object as an XML file (XmlSerializer). The trace levels per
''' module are kept this way in defs.gTraceFileName, which slTools' CBaseTrace reads back.
''' </summary>
Public NotInheritable Class cXMLConfig

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The object read from fileName, of the type of config; config itself when the file doesn't
    ''' exist. A file that can't be read throws.
    ''' </summary>
    Public Shared Function LoadConfig(ByVal fileName As String, ByVal config As Object) As Object
        If Not File.Exists(fileName) Then Return config
        Using reader As New StreamReader(fileName)
            Return New XmlSerializer(config.GetType).Deserialize(reader)
        End Using
    End Function

    Public Shared Sub SaveConfig(ByVal fileName As String, ByVal config As Object)
        Using writer As New StreamWriter(fileName, False)
            Dim serializer As New XmlSerializer(config.GetType)
            serializer.Serialize(writer, config)
        End Using
    End Sub

End Class
