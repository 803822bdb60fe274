''' <summary>
''' Ticket fiscal EPSON ou entête imprimante
''' </summary>
Public Enum EpsonFiscalTicketMode
    ''' <summary>
    ''' Zero is the default, so an unset mode reads as Undefined.
    ''' </summary>
    Undefined = 0
    FiscalReceipt = 1
    NonFiscal = 2
End Enum
