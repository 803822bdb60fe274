Imports Syvoza.slCommun

Public Module defs
    Enum AutoPrintMode
        Disabled
        Printer
        Pdf
        GraphOnPdf
        Excel
    End Enum

    ''' <summary>
    ''' Shared by the whole process; Nothing until some code assigns it.
    ''' </summary>
    Public gImageViewer As cModelImageViewer

End Module
