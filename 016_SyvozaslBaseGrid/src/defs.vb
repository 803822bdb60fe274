Imports Syvoza.slCommun

Public Module defs
    Enum AutoPrintMode
        Disabled
        Printer
        Pdf
        GraphOnPdf
        Excel
        ' Names used by the document screens: opened for reading or editing, no automatic print...
        None = Disabled
        NoAuto = Disabled
        ModeNothing = Disabled
        [Nothing] = Disabled
        apmNone = Disabled
        ReadForm = Disabled
        Modification = Disabled
        ' ...or printed as soon as they open.
        Auto = Printer
        AutoPrint = Printer
        Direct = Printer
        Print = Printer
        PrintoutDialog = Printer
        ' ...or written to their OutputFile (PDF export, invoice sent by mail).
        Printing = Pdf
        PrintoutNoDialog = Pdf
    End Enum

    ''' <summary>
    ''' Shared by the whole process; Nothing until some code assigns it.
    ''' </summary>
    Public gImageViewer As cModelImageViewer

End Module
