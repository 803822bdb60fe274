Imports Syvoza.slBaseGrid

''' <summary>
''' The detail of one inventory of the operations log (InventLog): each article it changed and
''' the gap found between the counted and the recorded stock.
''' </summary>
Public Class frmInventDetail
    Inherits frmBaseGrid

    ''' <summary>
    ''' Id of the InventLog row to show. FillGrid filters InventLogDetail on it, so it has to be set
    ''' before the grid fills; ShowDialog sets it before calling the base ShowDialog.
    ''' </summary>
    Private idInvent As Integer

    Public Sub New()
        MyBase.New()
        Text = "Détail de l'inventaire"
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc("Article", GetType(Long)), New cGridColDesc("Code-barre", GetType(String)),
            New cGridColDesc("Désignation", GetType(String)), New cGridColDesc("Écart", GetType(Decimal), "N2")}
        hasTotalRow = False
        AutoSearch = True
    End Sub

    Public Overloads Function ShowDialog(ByVal idInvent As Integer) As DialogResult
        Me.idInvent = idInvent
        ' The LEFT JOIN and the ISNULLs keep an inventory with no store or no description, giving
        ' empty strings instead of nulls.
        Dim info = QueryTable("SELECT l.dateOp, ISNULL(l.[desc], ''), ISNULL(m.raison_sociale, '') FROM InventLog l LEFT JOIN FournMag m ON l.idMag = m.id WHERE l.id = @id", "@id", idInvent)
        ' When no InventLog row has this id, the title stays the default one set in New.
        If info.Rows.Count = 1 Then
            Text = String.Format("Inventaire du {0:d} - {1} {2}", info.Rows(0)(0), info.Rows(0)(2), info.Rows(0)(1))
        End If
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function FillGrid() As Integer
        ' The LEFT JOIN keeps lines whose article no longer exists, with an empty barcode and
        ' designation. The column order matches ColList.
        Dim dt = QueryTable("SELECT d.idArt, ISNULL(a.codeB_EAN, ''), ISNULL(a.designation, ''), d.ecart FROM InventLogDetail d LEFT JOIN Article a ON d.idArt = a.id WHERE d.idLog = @id ORDER BY d.idArt", "@id", idInvent)
        Return AddRows(fgResult, dt)
    End Function
End Class
