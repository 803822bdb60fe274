' Declares the Win32 PostMessageW call from user32.dll, and a private constructor keeps the class
' from being instantiated.
Imports System.Runtime.InteropServices
Friend NotInheritable Class NativeMethods
    Private Sub New()
    End Sub

    <DllImport("user32.dll", EntryPoint:="PostMessageW", SetLastError:=True)> _
    Friend Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    End Function
End Class
