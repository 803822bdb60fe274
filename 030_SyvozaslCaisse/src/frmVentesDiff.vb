''' <summary>The deferred sales of the till's shop (of the shops the back office selects); Valider picks one for the sale screen.</summary>
Public Class frmVentesDiff
    Inherits frmCaisseListe

    ''' <summary>
    ''' Set only by OnValider, from the sale whose id is in the chosen row. It stays Nothing if no
    ''' row was chosen or that id is not found.
    ''' </summary>
    Private _venteDiff As VenteDiff

    Public Sub New()
        MyBase.New("Ventes différées", False)
        btValider.Visible = True
    End Sub

    Public ReadOnly Property VenteDiff As VenteDiff
        Get
            Return _venteDiff
        End Get
    End Property

    Protected Overrides Function LoadData() As DataTable
        ' On a till, only the workstation's store is listed. Elsewhere, the stores in FilterMag
        ' for the current user are listed, and @idMag is passed but not used. A sale without
        ' detail lines gets a NULL Montant.
        Return Query("SELECT v.id AS [N°], v.dateVente AS [Date], v.nomClient AS Client, v.nomVendeur AS Vendeur, (SELECT SUM(d.qte * d.pv) FROM dbo.VenteDiffDetail d WHERE d.idVteDiff = v.id) AS Montant FROM dbo.VenteDiff v WHERE " &
                     If(slBase.defs.MyPoste.IsCaisse, "v.idMag = @idMag", "v.idMag IN (SELECT id FROM dbo.FilterMag WHERE uId = dbo.FidelUserId())") & " ORDER BY v.dateVente DESC",
                     "@idMag", slBase.defs.MyPoste.IdMag)
    End Function

    Protected Overrides Sub OnValider()
        Dim r As DataRow = SelectedRow
        If r Is Nothing Then Exit Sub
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' Reloads the whole sale through the N° column; the grid row holds only the listed
            ' columns.
            _venteDiff = dc.VenteDiffs.FirstOrDefault(Function(x) x.id = CInt(r("N°")))
        End Using
        ' Setting DialogResult to OK closes the modal dialog. A sale not found leaves the dialog
        ' open.
        If _venteDiff IsNot Nothing Then DialogResult = DialogResult.OK
    End Sub

End Class
