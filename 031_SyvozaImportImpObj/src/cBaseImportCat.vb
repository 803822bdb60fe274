''' <summary>
''' Base of the category importer: the single file categ.dat in defs.rootDir and the data set of
''' the category tables (DSImportCat2) with one view per table, sorted on the keys the importer
''' looks rows up by.
''' </summary>
Public Class cBaseImportCat
    Inherits cBaseImport

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        currentFileName = "categ.dat"
    End Sub

    ''' <summary>Opens currentFileName (relative to defs.rootDir) with records of recordLength.</summary>
    Protected Overridable Function CategOpenSingleFile() As Boolean
        Dim st As String = If(currentFileName.IndexOf("\"c) = -1, defs.rootDir & "\" & currentFileName, currentFileName)
        If Not IO.File.Exists(st) Then Return False
        currentFileNum = FreeFile()
        FileOpen(currentFileNum, st, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, recordLength)
        DoInitFileProgress(CInt(FileLen(st) \ recordLength))
        Return True
    End Function

    Protected Overridable Sub CategTerminateSingleFile()
        FileClose(currentFileNum)
        currentFileNum = -1
        EndProcessing()
    End Sub

End Class
