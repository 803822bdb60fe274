''' <summary>
''' Stock against sales: per model, the stock of the selected stores and what they sold in the period, with the sell-through rate.
''' </summary>
Public Class frmStockStatV

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Modèle", cGridColDesc.gridColType.tString),
            Col("Fournisseur", cGridColDesc.gridColType.tString),
            Col("Stock", cGridColDesc.gridColType.tDecimal, True),
            Col("Vendus", cGridColDesc.gridColType.tDecimal, True),
            Col("Taux d'écoulement", cGridColDesc.gridColType.tPercent)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_StockStatV"
        End Get
    End Property
End Class
