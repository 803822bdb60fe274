''' <summary>
'''Common interface for all sales/purchase documents
''' SalesOrderDetail, InvoiceDetail, DeliveryNoteDetail, ...
''' </summary>
Public Interface IOrderSummaryLine

End Interface
