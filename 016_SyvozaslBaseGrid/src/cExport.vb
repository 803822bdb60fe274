Imports System.IO
Imports System.Text
Imports C1.Win.C1FlexGrid
Imports Syvoza.slCommun

''' <summary>
''' Export of a result grid to a file the user chooses: the printed grid as a PDF file
''' (ExportGrid), or the cells as a CSV file that Excel opens (ExportExcelGrid).
''' </summary>
Public NotInheritable Class cExport
    Private Sub New()
    End Sub

    Private Shared Function AskFileName(ByVal filter As String, ByVal ext As String) As String
        Using dlg As New SaveFileDialog
            dlg.Filter = filter
            dlg.DefaultExt = ext
            dlg.AddExtension = True
            If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return dlg.FileName
        End Using
    End Function

    ''' <summary>
    ''' Writes the grid, laid out as printed, to a PDF file.
    ''' </summary>
    Public Shared Sub ExportGrid(ByVal fg As C1FlexGrid)
        Dim fileName As String = AskFileName("PDF (*.pdf)|*.pdf", "pdf")
        If fileName Is Nothing Then Return
        Using exp As New cGridExport
            exp.ExportGrid(fg, fileName)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the visible columns of the grid, header rows included, as they are displayed, to a
    ''' CSV file separated by semicolons.
    ''' </summary>
    Public Shared Sub ExportExcelGrid(ByVal fg As C1FlexGrid)
        Dim fileName As String = AskFileName("Excel (*.csv)|*.csv", "csv")
        If fileName Is Nothing Then Return
        WriteCsv(fg, fileName)
    End Sub

    Public Shared Sub WriteCsv(ByVal fg As C1FlexGrid, ByVal fileName As String)
        Using sw As New StreamWriter(fileName, False, New UTF8Encoding(True))
            For r As Integer = 0 To fg.Rows.Count - 1
                If Not fg.Rows(r).Visible Then Continue For
                Dim cells As New List(Of String)
                For c As Integer = 0 To fg.Cols.Count - 1
                    If Not fg.Cols(c).Visible Then Continue For
                    Dim txt As String = If(fg.GetDataDisplay(r, c), "")
                    If txt.IndexOfAny(New Char() {";"c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                        txt = """" & txt.Replace("""", """""") & """"
                    End If
                    cells.Add(txt)
                Next
                sw.WriteLine(String.Join(";", cells))
            Next
        End Using
    End Sub
End Class
