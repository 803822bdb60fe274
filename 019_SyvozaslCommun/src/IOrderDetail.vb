Imports Syvoza.slBase
''' <summary>
'''Common interface for all sales/purchase documents detail
''' </summary>
Public Interface IOrderDetail
    Inherits IOrderSummaryLine
End Interface
