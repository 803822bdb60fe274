''' <summary>
''' Stock on supplier order by store (back office cmd_StockComRepartMag, cmd_StockComFournRepartMag):
''' the screen of the client-order distribution, with its chart, over the outstanding supplier
''' orders of each store (view RepartStockComMag of DSRepartStockComGC).
''' </summary>
Public Class frmRepartStockComMag
    Inherits frmRepartStockComClient

    Public Sub New()
        MyBase.New()
        Me.dvRepartStockComClient.TableViewName = "RepartStockComMag"
        Me.Text = "Répartition du stock en commande fournisseur par magasin"
    End Sub

End Class
