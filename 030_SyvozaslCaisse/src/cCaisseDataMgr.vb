Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' What the till needs of the database to sell offline: the VAT rates, saved to Data\DBTVA.xml
''' and read back from it when the till starts offline.
''' </summary>
Public Class cCaisseDataMgr

    Private idMag As Integer
    ''' <summary>
    ''' Nothing when the till starts offline and no DBTVA.xml exists yet.
    ''' </summary>
    Private tvaTable As DataTable

    Private Shared ReadOnly Property TVAFile As String
        Get
            Return Path.Combine(LocalDataPath, "DBTVA.xml")
        End Get
    End Property

    Public Sub New(ByVal idMag As Integer)
        Me.idMag = idMag
        ' When connected, the table is read fresh but the file is not rewritten; only SaveDBData
        ' refreshes DBTVA.xml for later offline starts.
        If slConnect.defs.gTxMgr.isConnected Then RefreshDataFromDB() Else LoadDBData()
    End Sub

    Public Sub RefreshDataFromDB()
        Dim t As New DataTable("TVA")
        Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            Using da As New SqlDataAdapter("SELECT id, tva FROM dbo.TVA ORDER BY id", cx)
                da.Fill(t)
            End Using
        End Using
        ' The field is assigned only after Fill succeeds, so a failed read leaves the previous
        ' table in place.
        tvaTable = t
    End Sub

    Public ReadOnly Property TVAList As C1.Data.C1DataView
        Get
            Dim v As New C1.Data.C1DataView()
            ' Each call builds a new view, over an empty TVA table when nothing is loaded.
            v.Table = If(tvaTable, New DataTable("TVA"))
            Return v
        End Get
    End Property

    Public Sub SaveDBData()
        If tvaTable Is Nothing Then Exit Sub
        Directory.CreateDirectory(LocalDataPath)
        ' WriteSchema stores the column types with the rows, so ReadXml restores id and tva as
        ' typed columns.
        tvaTable.WriteXml(TVAFile, XmlWriteMode.WriteSchema)
    End Sub

    Public Sub LoadDBData()
        If Not File.Exists(TVAFile) Then Exit Sub
        tvaTable = New DataTable("TVA")
        tvaTable.ReadXml(TVAFile)
    End Sub

End Class
