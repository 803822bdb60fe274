Imports System.IO
Imports C1.Win.C1FlexGrid

''' <summary>
''' What the two import controls share: the file being read and its counters, and the reports to
''' the importer's window (messages, progress, exceptions, end), sent as events.
''' </summary>
Public Class cBaseImport
    Inherits System.Windows.Forms.UserControl

    Public Event AddWarning(ByVal message As String, ByVal level As warningLevelEnum)
    Public Event StepProgress(ByVal count As Integer)
    Public Event RaiseException(ByVal ex As Exception)
    Public Event InitFileProgress(ByVal count As Integer)
    Public Event InitGeneralProgress(ByVal count As Integer)
    Public Event SelectFile(ByVal fileName As String)
    Public Event ProcessingEnded()

    ''' <summary>Size of one record; FileOpen and the record counts use it.</summary>
    Protected recordLength As Integer
    ''' <summary>The first record of a file is a header, not data.</summary>
    Protected skipFirstRecord As Boolean

    ''' <summary>The files to read (full names), for a multiple-file import.</summary>
    Protected fileTable As New ArrayList
    Protected currentFileIndex As Integer = -1
    Protected currentFileName As String
    ''' <summary>File number of FileOpen; -1 when no file is open.</summary>
    Protected currentFileNum As Integer = -1
    ''' <summary>Record being read, from 1.</summary>
    Protected currentRecordNumber As Integer

    Protected addedRecords, changedRecords, deletedRecords As Integer
    Protected totalAddedRecords, totalChangedRecords, totalDeletedRecords As Integer

    ''' <summary>Preview in the importer's window; the importer shows its records in either control.</summary>
    Public Overridable Overloads Sub Display(ByVal lsvResult As ListView, ByVal fgResult As C1FlexGrid)
    End Sub

    ''' <summary>Empties the list view and shows it, for a preview in a list.</summary>
    Public Overloads Sub Display(ByVal lsvResult As ListView)
        ResetCounters()
        lsvResult.Visible = True
        lsvResult.Items.Clear()
        lsvResult.Columns.Clear()
        lsvResult.View = View.Details
    End Sub

    ''' <summary>Empties the grid (its header row stays) and shows it, for a preview in a tree.</summary>
    Public Overloads Sub Display(ByVal fgResult As C1FlexGrid)
        ResetCounters()
        fgResult.Visible = True
        fgResult.Rows.Count = fgResult.Rows.Fixed
        fgResult.Tree.Column = 0
    End Sub

    ''' <summary>Writes the records to the database; the importer reads its files from here.</summary>
    Public Overridable Sub Import()
        ResetCounters()
    End Sub

    Private Sub ResetCounters()
        importMgr.stopNow = False
        currentRecordNumber = 1
        addedRecords = 0 : changedRecords = 0 : deletedRecords = 0
        totalAddedRecords = 0 : totalChangedRecords = 0 : totalDeletedRecords = 0
    End Sub

#Region "Reports"
    Protected Sub DoAddWarning(ByVal message As String, ByVal level As warningLevelEnum)
        If level <= importMgr.warningLevel Then RaiseEvent AddWarning(message, level)
    End Sub

    ''' <summary>Advances the progress by count records (one when count is negative).</summary>
    Protected Sub DoStepProgress(ByVal count As Integer)
        RaiseEvent StepProgress(If(count < 0, 1, count))
    End Sub

    Protected Sub DoRaiseException(ByVal ex As Exception)
        CBaseTrace.GetTracePtr().TraceMsg(ex.ToString(), TraceLevel.Error)
        RaiseEvent RaiseException(ex)
    End Sub

    Protected Sub DoInitFileProgress(ByVal count As Integer)
        RaiseEvent InitFileProgress(count)
    End Sub

    Protected Sub DoInitGeneralProgress(ByVal count As Integer)
        RaiseEvent InitGeneralProgress(count)
    End Sub

    ''' <summary>The file being read (Nothing for the single category file).</summary>
    Protected Sub DoSelectFile(ByVal fileName As String)
        RaiseEvent SelectFile(fileName)
    End Sub

    ''' <summary>The preview or import has ended (the window enables its buttons again).</summary>
    Protected Sub EndProcessing()
        RaiseEvent ProcessingEnded()
    End Sub
#End Region

#Region "Texts of the old till"
    ''' <summary>The old till wrote its texts in the DOS code page 850: the same text in Windows characters.</summary>
    Protected Function ConvertString(ByVal st As String) As String
        Return System.Text.Encoding.GetEncoding(850).GetString(cConvert.ToBytes(st))
    End Function

    ''' <summary>A name as the database keeps it: without the padding (spaces, NUL) around it.</summary>
    Protected Sub NormalizeString(ByRef st As String)
        st = st.Replace(ControlChars.NullChar, " "c).Trim()
    End Sub
#End Region

End Class
