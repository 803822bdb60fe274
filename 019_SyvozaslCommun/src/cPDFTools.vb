' Merges PDF files into one by drawing each source page onto a new page of an in-memory document,
' then writes the bytes to the destination file. Each dictionary entry gives a title (key) and a
' source path (value), taken in enumeration order. Any failure is rethrown as a SyvozaException
' wrapping the original, and the buffer and every opened reader are disposed either way.
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Syvoza.slTools.cTools

Public Class cPDFTools

    Public Shared Function MergeFiles(fileList As Dictionary(Of String, String), destFile As String) As Boolean
        Dim doc As New Document()
        Dim mem As New System.IO.MemoryStream
        Dim pdfInput As New List(Of PdfReader)

        Try
            Dim wri As PdfWriter = PdfWriter.GetInstance(doc, mem)
            doc.Open()

            Dim cb As PdfContentByte = wri.DirectContent

            For Each pdfFile In fileList

                Dim readPdf = New PdfReader(pdfFile.Value)
                pdfInput.Add(readPdf)

                For n As Integer = 1 To readPdf.NumberOfPages
                    ' Each output page takes its source page's size with rotation applied, so
                    ' landscape pages keep their shape.
                    doc.SetPageSize(readPdf.GetPageSizeWithRotation(n))
                    doc.NewPage()

                    ' The key becomes an auto-numbered chapter title, added on each file's first
                    ' page only.
                    If n = 1 Then
                        Dim ptitle As New Paragraph(pdfFile.Key)
                        Dim ch As New ChapterAutoNumber(ptitle)
                        doc.Add(ch)
                    End If

                    Dim page = wri.GetImportedPage(readPdf, n)
                    Dim rotates = readPdf.GetPageRotation(n)

                    ' Pages rotated 90 or 270 degrees are drawn with a quarter-turn transform,
                    ' offset by the rotated page height so the content lands inside the page.
                    If rotates = 90 Or rotates = 270 Then
                        cb.AddTemplate(page, 0, -1, 1, 0, 0, readPdf.GetPageSizeWithRotation(n).Height)
                    Else
                        cb.AddTemplate(page, 1, 0, 0, 1, 0, 0)
                    End If
                Next
            Next

            doc.Close()
            File.WriteAllBytes(destFile, mem.ToArray)
            Return True
        Catch ex As Exception
            Throw New SyvozaException(My.Resources.ErreurDurantLaGénérationDuPDF, ex)
        Finally
            mem.Dispose()
            For Each reader In pdfInput
                reader.Dispose()
            Next
        End Try
    End Function
End Class
