Imports Syvoza.slBons

''' <summary>
''' Model history (back office cmd_StockHistMod): the history of frmHistArt for every article of
''' the model of the code typed (documents, sales, inventories, deferred sales), with its print,
''' graph and purge. An inventory row opens the stock-taking it comes from (event ShowInvent).
''' </summary>
Public Class frmHistMod
    Inherits frmHistArt

    ' Grid columns of frmHistArt (its colDef): operation text and linked id.
    Private Const colTypeOp As Integer = 2
    Private Const colIdOp As Integer = 5

    Public Event ShowInvent As EventHandler(Of ShowInventEventArgs)

    Public Sub New()
        MyBase.New()
        Me.Text = "Historique modèle"
    End Sub

    Protected Overrides Function ArtFilter(ByVal idArt As Long) As String
        Return "idArt IN (SELECT id FROM Article WHERE idMod = (SELECT idMod FROM Article WHERE id = " & CStr(idArt) & "))"
    End Function

    Protected Overrides Function GetTextReportHeader() As String
        Return "Historique modèle"
    End Function

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        If CStr(gridRow(colTypeOp)) = "Inventaire" AndAlso gridRow(colIdOp) IsNot Nothing AndAlso CInt(gridRow(colIdOp)) > 0 Then
            RaiseEvent ShowInvent(Me, New ShowInventEventArgs(CInt(gridRow(colIdOp))))
        Else
            MyBase.ZoomGrid(gridRow)
        End If
    End Sub
End Class
