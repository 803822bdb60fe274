Imports System.Data.Linq

' Tables of dcStockDataContext that the history print (frmHistArt) and the stock-on-order
' screen (frmStockComRecherche) query.
Partial Public Class dcStockDataContext

    Public ReadOnly Property Articles() As Table(Of Article)
        Get
            Return Me.GetTable(Of Article)()
        End Get
    End Property

    Public ReadOnly Property StockMags() As Table(Of StockMag)
        Get
            Return Me.GetTable(Of StockMag)()
        End Get
    End Property

End Class
