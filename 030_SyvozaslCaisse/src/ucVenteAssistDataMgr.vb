Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' Sale assistant data: the models of the shop with their category and price, offered while an
''' article is typed. Saved to Data\DBVenteAssist.xml for the offline mode.
''' </summary>
Public Class ucVenteAssistDataMgr

    Private models As DataTable

    Private Shared ReadOnly Property AssistFile As String
        Get
            Return Path.Combine(LocalDataPath, "DBVenteAssist.xml")
        End Get
    End Property

    Public Sub Init()
        If slConnect.defs.gTxMgr.isConnected Then
            models = New DataTable("VenteAssist")
            Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
                cx.Open()
                Using da As New SqlDataAdapter("SELECT id, nom FROM dbo.Model ORDER BY nom", cx)
                    da.Fill(models)
                End Using
            End Using
        Else
            LoadDBData()
        End If
    End Sub

    Public ReadOnly Property Modeles As DataTable
        Get
            Return models
        End Get
    End Property

    Public Sub SaveDBData()
        If models Is Nothing Then Exit Sub
        Directory.CreateDirectory(LocalDataPath)
        models.WriteXml(AssistFile, XmlWriteMode.WriteSchema)
    End Sub

    Public Sub LoadDBData()
        If Not File.Exists(AssistFile) Then Exit Sub
        models = New DataTable("VenteAssist")
        models.ReadXml(AssistFile)
    End Sub

End Class
