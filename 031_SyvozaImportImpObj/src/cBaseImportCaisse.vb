Imports System.IO

''' <summary>
''' Base of the till importer: the till files sc*.?? of a folder (or those chosen in the window),
''' read one after the other, and their dates from their names: scMMYY[store].DD is the till of
''' day DD of month MM of year YY.
''' </summary>
Public Class cBaseImportCaisse
    Inherits cBaseImport

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Lists the files to read in fileTable (the window's choice, else every sc*.?? of dir, in
    ''' name order) and sets the general progress to their record count; False when there is none.
    ''' </summary>
    Protected Function InitMultipleFiles(ByVal dir As String) As Boolean
        fileTable.Clear()
        If importMgr.selectedFiles.Count > 0 Then
            fileTable.AddRange(importMgr.selectedFiles)
        Else
            fileTable.AddRange(TillFiles(dir))
        End If
        currentFileIndex = -1
        currentFileNum = -1
        If fileTable.Count = 0 Then
            DoAddWarning(String.Format("Aucun fichier caisse (sc*.??) dans '{0}'", dir), warningLevelEnum.Basic)
            EndProcessing()
            Return False
        End If
        Dim total As Long = 0
        For Each f As String In fileTable
            total += FileLen(f) \ recordLength
        Next
        DoInitGeneralProgress(CInt(total))
        Return True
    End Function

    ''' <summary>The till files of a folder (sc, then a name, a dot and two characters), as dir\name.</summary>
    Public Shared Function TillFiles(ByVal dir As String) As String()
        Dim list As New List(Of String)
        If Directory.Exists(dir) Then
            For Each f As String In Directory.GetFiles(dir, "sc*.??")
                Dim name As String = Path.GetFileName(f)
                If name.Length - name.LastIndexOf("."c) = 3 Then list.Add(dir & "\" & name)
            Next
        End If
        list.Sort(StringComparer.OrdinalIgnoreCase)
        Return list.ToArray()
    End Function

    Private Shared Function FileDay(ByVal fileName As String) As Date
        Dim name As String = cTools.SubstringAfter(fileName, "\")
        Dim day As Integer = CInt(cTools.SubstringAfter(name, "."))
        Return New Date(FileYear(name), CInt(name.Substring(2, 2)), day)
    End Function

    Private Shared Function FileYear(ByVal name As String) As Integer
        Dim yy As Integer = CInt(name.Substring(4, 2))
        Return If(yy < 80, 2000 + yy, 1900 + yy)
    End Function

    ''' <summary>"MM/yyyy" of a till file, from its name.</summary>
    Protected Function GetFileMonthYear(ByVal fileName As String) As String
        Dim name As String = cTools.SubstringAfter(fileName, "\")
        Return name.Substring(2, 2) & "/" & FileYear(name)
    End Function

    ''' <summary>The start of the file's day as text, month first (or day first when dayFirst).</summary>
    Protected Function GetFileStartDate(ByVal fileName As String, ByVal dayFirst As Boolean) As String
        Return FileDay(fileName).ToString(If(dayFirst, "dd/MM/yyyy", "MM/dd/yyyy"), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The end of the file's day as text, month first (or day first when dayFirst).</summary>
    Protected Function GetFileEndDate(ByVal fileName As String, ByVal dayFirst As Boolean) As String
        Return FileDay(fileName).ToString(If(dayFirst, "dd/MM/yyyy", "MM/dd/yyyy") & " 23:59:59", Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
