' Keeps an in-memory list of category ids read from CategMonoArt and answers membership checks
' against it. It also creates an article for a model, taking its colour and size from the
' category, and reads back an article's id and EAN for a model. Each database call opens its own
' data context. RefreshCategMonoArt must run before IsCatMonoArt, since the list starts as
' Nothing.
Imports System.Data.Linq.SqlClient

''' <summary>
''' retourne 2 info pour l'article mono art  : idart  et code ean
''' </summary>
''' <remarks></remarks>
''' 
Public Class cCategMonoArtMgr

#Region "Struture interne"
    Public Class MonoArtInfo
        Public IdArt As Int64
        Public CodeEan As String
    End Class
#End Region

    ''' <summary>
    ''' Stays Nothing until RefreshCategMonoArt fills it, so IsCatMonoArt with a non-zero id fails
    ''' before that call.
    ''' </summary>
    Private _lstCategMonoArt As List(Of Integer)

    Public Sub new()
    End Sub

    Public Sub RefreshCategMonoArt()
        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            _lstCategMonoArt = Db.CategMonoArt.Select(Function(x) x.id).ToList
        End Using
    End Sub

    Public Function IsCatMonoArt(idCat As Integer) As Boolean
        ' Id 0 returns False without touching the list, so it works even before any refresh.
        If idCat = 0 Then Return False
        Return _lstCategMonoArt.Contains(idCat)
    End Function

    Public Function AddArticle(idMod As Integer, idCat As Integer, EAN As String, pa As Decimal, pv As Decimal) As Int64
        Dim idCoul As Nullable(Of Integer)
        Dim idTail As Nullable(Of Integer)
        Dim idArt As Nullable(Of Int64)

        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            Db.GetCategCoulTail(idCat, idCoul, idTail)
            ' An empty EAN is replaced by a marker so the article can be inserted first. It then
            ' gets a code built from the id the insert returns.
            If EAN = "" Then EAN = "NOUVEAU"
            Db.AddArticle(0, idMod, idCoul, idTail, Nothing, pa, pv, 0, EAN, 0, idArt)
            If EAN = "NOUVEAU" Then
                Db.UpdateEAN(idArt, BuildEAN(idArt.Value))
            End If
            Return idArt.Value
        End Using
    End Function

    ''' <summary>
    ''' Returns the first article of the model, or Nothing when the model has none. No ordering is
    ''' applied.
    ''' </summary>
    Public Function GetMonoArtInfo(idMod As Integer) As MonoArtInfo
        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            Return Db.Articles.Where(Function(a) a.idMod = idMod).Select(Function(a) New MonoArtInfo With {
                                                                   .CodeEan = a.codeB_EAN,
                                                                   .IdArt = a.id
                                                               }).FirstOrDefault
        End Using
    End Function

End Class
