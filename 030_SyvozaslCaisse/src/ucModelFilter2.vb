Imports System.IO
Imports System.Data.SqlClient

''' <summary>
''' Model filter of the offline till: the models with their supplier and category, saved at each
''' synchronisation to Data\DBModelFilter.xml (prodBonFilterFileName) and read back offline. A
''' missing file tells the till that the last synchronisation did not finish.
''' </summary>
Public Class ucModelFilter2
    Inherits UserControl

    Public Shared ReadOnly Property prodBonFilterFileName As String
        Get
            Return Path.Combine(LocalDataPath, "DBModelFilter.xml")
        End Get
    End Property

    Private models As DataTable

    Public ReadOnly Property Modeles As DataTable
        Get
            If models Is Nothing Then LoadXML()
            Return models
        End Get
    End Property

    ''' <summary>Reads the models from the database and saves them for the offline mode.</summary>
    Public Sub SaveXML()
        Dim t As New DataTable("ModelFilter")
        Using cx As New SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            cx.Open()
            Using da As New SqlDataAdapter("SELECT m.id, m.nom, m.idFourn, f.raison_sociale AS nomFourn, m.idSCat, sc.idCat FROM dbo.Model m LEFT JOIN dbo.FournMag f ON f.id = m.idFourn LEFT JOIN dbo.SousCategorie sc ON sc.id = m.idSCat WHERE m.visible = 1", cx)
                da.Fill(t)
            End Using
        End Using
        Directory.CreateDirectory(LocalDataPath)
        t.WriteXml(prodBonFilterFileName, XmlWriteMode.WriteSchema)
        models = t
    End Sub

    Public Sub LoadXML()
        models = New DataTable("ModelFilter")
        If File.Exists(prodBonFilterFileName) Then models.ReadXml(prodBonFilterFileName)
    End Sub

End Class
