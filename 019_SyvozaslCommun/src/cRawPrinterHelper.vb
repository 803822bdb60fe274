Imports System.Runtime.InteropServices

''' <summary>
''' Sends a file as it stands (RAW data type, e.g. ESC/POS commands) to a printer queue through
''' the spooler, bypassing the printer driver.
''' </summary>
Public NotInheritable Class cRawPrinterHelper
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Throws a Win32Exception when the printer can't be opened or the data can't be written.
    ''' </summary>
    Public Shared Sub SendFileToPrinter(ByVal printerName As String, ByVal fileName As String)
        SendBytesToPrinter(printerName, IO.File.ReadAllBytes(fileName), IO.Path.GetFileName(fileName))
    End Sub

    Public Shared Sub SendBytesToPrinter(ByVal printerName As String, ByVal bytes() As Byte, ByVal docName As String)
        Dim hPrinter As IntPtr
        If Not NativeMethods.OpenPrinter(printerName.Normalize(), hPrinter, 0) Then
            Throw New ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
        End If
        Dim pBytes As IntPtr = Marshal.AllocCoTaskMem(bytes.Length)
        Try
            Marshal.Copy(bytes, 0, pBytes, bytes.Length)
            Dim di As New NativeMethods.DOCINFOW With {.pDocName = docName, .pDataType = "RAW"}
            Dim written As Integer
            Dim ok As Boolean = NativeMethods.StartDocPrinter(hPrinter, 1, di)
            If ok Then
                ok = NativeMethods.StartPagePrinter(hPrinter)
                If ok Then
                    ok = NativeMethods.WritePrinter(hPrinter, pBytes, bytes.Length, written) AndAlso written = bytes.Length
                    NativeMethods.EndPagePrinter(hPrinter)
                End If
                NativeMethods.EndDocPrinter(hPrinter)
            End If
            If Not ok Then Throw New ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
        Finally
            Marshal.FreeCoTaskMem(pBytes)
            NativeMethods.ClosePrinter(hPrinter)
        End Try
    End Sub
End Class
