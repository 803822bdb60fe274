' Declares the Windows print-spooler and window-visibility functions used elsewhere in the
' program, with .NET signatures. A print job goes through a handle from OpenPrinter, then
' StartDocPrinter, StartPagePrinter, WritePrinter, EndPagePrinter, EndDocPrinter and finally
' ClosePrinter, which releases that handle.
Imports System.Runtime.InteropServices

Friend NotInheritable Class NativeMethods
    ''' <summary>
    ''' The private constructor stops instances from being created, so only the shared members are
    ''' used.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Sequential layout with Unicode strings matches the level-1 document info structure that
    ''' StartDocPrinter reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Friend Structure DOCINFOW
        <MarshalAs(UnmanagedType.LPWStr)> Public pDocName As String
        <MarshalAs(UnmanagedType.LPWStr)> Public pOutputFile As String
        <MarshalAs(UnmanagedType.LPWStr)> Public pDataType As String
    End Structure

    <DllImport("winspool.Drv", EntryPoint:="OpenPrinterW", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function OpenPrinterNative(ByVal src As String, ByRef hPrinter As IntPtr, ByVal pd As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' New IntPtr(pd) throws an OverflowException in a 32-bit process if pd does not fit in 32
    ''' bits. A value of zero passes a null default-settings pointer.
    ''' </summary>
    Friend Shared Function OpenPrinter(ByVal src As String, ByRef hPrinter As IntPtr, ByVal pd As Int64) As Boolean
        Return OpenPrinterNative(src, hPrinter, New IntPtr(pd))
    End Function
    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Friend Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="StartDocPrinterW", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Friend Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal level As Integer, ByRef pDI As DOCINFOW) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="EndDocPrinter", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Friend Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="StartPagePrinter", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Friend Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="EndPagePrinter", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Friend Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' pBytes must point to unmanaged memory holding dwCount bytes, and dwWritten receives the
    ''' number of bytes actually sent. When the call fails, Marshal.GetLastWin32Error gives the
    ''' cause because SetLastError is True.
    ''' </summary>
    <DllImport("winspool.Drv", EntryPoint:="WritePrinter", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> _
    Friend Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal pBytes As IntPtr, ByVal dwCount As Integer, ByRef dwWritten As Integer) As Boolean
    End Function

    ''' <summary>
    ''' This declaration has no SetLastError, and its result is the window's previous visibility
    ''' rather than a success flag.
    ''' </summary>
    <DllImport("User32", EntryPoint:="ShowWindow")> _
    Friend Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function
End Class
