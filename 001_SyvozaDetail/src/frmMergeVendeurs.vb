' Lets a manager merge one seller into another, picking the source in fgVendeurs and the target in
' fgVendeurs2. On load the dataset is configured and filled once, then both grids are built from
' the same name-sorted view, so equal row indexes mean the same seller. Fusion passes the two
' hidden ids to the stored procedure MergeVendeurs, then reloads the dataset and rebuilds both
' grids.
Imports Syvoza.slTools

Public Class frmMergeVendeurs

    Private DSVendeurs As New C1.Data.C1DataSet
    Private dvVendeurs As New C1.Data.C1DataView

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        RequiredAccess = slBase.UserAccess.Manager
        SetIcon(My.Resources.CaisseMergeVendeurs_16)
    End Sub

    Private Sub frmMergeVendeurs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DSVendeurs.CaseSensitive = False
        DSVendeurs.DataLibrary = "slDataLibrary"
        DSVendeurs.DataSetDef = "DSVendeurs"
        DSVendeurs.FillOnRequest = False
        DSVendeurs.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        dvVendeurs.DataSet = DSVendeurs
        dvVendeurs.TableViewName = "Vendeur"
        dvVendeurs.Sort = "nom"

        DSVendeurs.Fill()

        FillGrid(fgVendeurs)
        FillGrid(fgVendeurs2)
    End Sub

    Private Sub FillGrid(fg As C1.Win.C1FlexGrid.C1FlexGrid)

        ' Grey text marks inactive sellers, which stay selectable.
        Dim cs As C1.Win.C1FlexGrid.CellStyle = fg.Styles.Add("Inactif")
        cs.ForeColor = Color.Gray
        ' With zero rows there is no header row, so grid row i is the i-th kept seller, and a
        ' refill replaces rather than appends.
        fg.Rows.Count = 0
        ' Column 0 keeps the id for the merge call while only the name in column 1 shows.
        fg.Cols(0).Visible = False
        For i As Integer = 0 To dvVendeurs.Count - 1
            Dim dr As C1.Data.C1DataRow = dvVendeurs(i)
            ' Sellers with id 0 are left out of both grids.
            If CInt(dr("id")) <> 0 Then
                Dim r As C1.Win.C1FlexGrid.Row = fg.Rows.Add
                r(0) = CInt(dr("id"))
                r(1) = String.Format("{0} {1}", dr("nom"), dr("prenom"))
                If Not CBool(dr("actif")) Then
                    r.Style = cs
                End If
            End If
        Next
        fg.AutoSizeCols()
    End Sub

    Private Sub Fusion()
        ' Both grids list sellers in the same order, so matching row indexes mean the same seller
        ' was picked twice.
        If fgVendeurs.Row = fgVendeurs2.Row Then
            SyvozaMessage.Show("Vous devez choisir deux noms de vendeurs différents", "Fusion de vendeurs")
            Return
        End If
        Dim msg = SyvozaMessage.Show _
            (String.Format("Le vendeur {0} va être fusionné avec le vendeur {1}.", fgVendeurs(fgVendeurs.Row, 1), fgVendeurs2(fgVendeurs2.Row, 1)),
             String.Format("Le vendeur {0} sera ensuite effacé.", fgVendeurs(fgVendeurs.Row, 1)),
             "Confirmez-vous l'opération ?",
            "Fusion de vendeurs",
            SyvozaMessageBoxButtons.YesNo,
            MessageBoxIcon.Question)

        ' Any answer other than No goes ahead.
        If msg <> DialogResult.No Then
            Try
                Using p As New slConnect.cProcExec("MergeVendeurs")
                    p.AddParam("from", CInt(fgVendeurs(fgVendeurs.Row, 0)))
                    p.AddParam("to", CInt(fgVendeurs2(fgVendeurs2.Row, 0)))
                    p.Exec()
                End Using
                ' Clearing first keeps rows from the previous fill from staying in the grids.
                DSVendeurs.Clear()
                DSVendeurs.Fill()
                FillGrid(fgVendeurs)
                FillGrid(fgVendeurs2)
            Catch ex As Exception
                SyvozaMessage.Show("Le fusion a échoué:", ex.ToString, "Fusion de vendeurs")
            End Try
        End If
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btFusionner_Click(sender As Object, e As EventArgs) Handles btFusionner.Click
        Fusion()
    End Sub
End Class
