Imports System.Runtime.InteropServices

''' <summary>
''' Plays the user's keys in another program's windows on the same X display (Xvfb): finds a
''' shown top-level window by its title and sends it key events, as a user typing in it would.
''' </summary>
Public NotInheritable Class XKeys
    Implements IDisposable

    Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11" (display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11" (display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11" (display As IntPtr, w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11" (display As IntPtr, w As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XGetWindowAttributes Lib "libX11" (display As IntPtr, w As IntPtr, attributes As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11" (data As IntPtr) As Integer
    Private Declare Function XKeysymToKeycode Lib "libX11" (display As IntPtr, keysym As IntPtr) As Integer
    Private Declare Function XSendEvent Lib "libX11" (display As IntPtr, w As IntPtr, propagate As Boolean, mask As IntPtr, ev As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11" (display As IntPtr) As Integer

    Public Const Tab As Integer = &HFF09
    Public Const Enter As Integer = &HFF0D
    Public Const Down As Integer = &HFF54
    Public Const Up As Integer = &HFF52

    Private ReadOnly display As IntPtr

    Public Sub New()
        ' Mono's Windows Forms sets the process's X error handler, which reports an error on a
        ' window closed meanwhile instead of ending the process as Xlib's default handler does.
        Using New Form()
        End Using
        display = XOpenDisplay(IntPtr.Zero)
        If display = IntPtr.Zero Then Throw New InvalidOperationException("no X display")
    End Sub

    ''' <summary>The shown top-level window of the program whose title starts with title, waited for until the limit.</summary>
    Public Function WaitWindow(program As Process, title As String, limit As Date) As IntPtr
        Do
            If program.HasExited Then Throw New InvalidOperationException("no window " & title & ": the program ended with code " & program.ExitCode)
            Dim shown As New List(Of String)
            Dim w As IntPtr = FindWindow(title, shown)
            If w <> IntPtr.Zero Then
                ' The form gives the focus to its first field once shown.
                Threading.Thread.Sleep(1000)
                Return w
            End If
            If Date.Now > limit Then Throw New TimeoutException("no window " & title & "; shown: " & String.Join(" | ", shown))
            Threading.Thread.Sleep(200)
        Loop
    End Function

    Private Function FindWindow(title As String, shown As List(Of String)) As IntPtr
        Dim root, parent, children As IntPtr, count As Integer
        If XQueryTree(display, XDefaultRootWindow(display), root, parent, children, count) = 0 Then Return IntPtr.Zero
        Dim attributes As IntPtr = Marshal.AllocHGlobal(256)
        Try
            For i As Integer = count - 1 To 0 Step -1
                Dim w As IntPtr = Marshal.ReadIntPtr(children, i * IntPtr.Size)
                Dim name As IntPtr
                If XFetchName(display, w, name) = 0 OrElse name = IntPtr.Zero Then Continue For
                Dim text As String = Marshal.PtrToStringAnsi(name)
                XFree(name)
                ' map_state (offset 92 of XWindowAttributes on 64 bits): 2 = shown.
                If XGetWindowAttributes(display, w, attributes) = 0 OrElse Marshal.ReadInt32(attributes, 92) <> 2 Then Continue For
                If text.StartsWith(title, StringComparison.Ordinal) Then Return w
                shown.Add(text)
            Next
        Finally
            Marshal.FreeHGlobal(attributes)
            If children <> IntPtr.Zero Then XFree(children)
        End Try
        Return IntPtr.Zero
    End Function

    ''' <summary>Types the text, then the keys (Down, Up, Tab, Enter) in the window.</summary>
    Public Sub Send(w As IntPtr, text As String, ParamArray keys As Integer())
        For Each c As Char In text
            Press(w, AscW(Char.ToLowerInvariant(c)), If(Char.IsUpper(c), 1, 0))
        Next
        For Each k As Integer In keys
            Press(w, k, 0)
        Next
    End Sub

    Private Sub Press(w As IntPtr, keysym As Integer, state As Integer)
        ' XKeyEvent in a 192-byte XEvent (64 bits): type, serial, send_event, display, window, root,
        ' subwindow, time, x, y, x_root, y_root, state, keycode, same_screen.
        Dim ev As IntPtr = Marshal.AllocHGlobal(192)
        Try
            For Each type As Integer In {2, 3}
                For i As Integer = 0 To 191 Step 4
                    Marshal.WriteInt32(ev, i, 0)
                Next
                Marshal.WriteInt32(ev, 0, type)
                Marshal.WriteInt32(ev, 16, 1)
                Marshal.WriteIntPtr(ev, 24, display)
                Marshal.WriteIntPtr(ev, 32, w)
                Marshal.WriteIntPtr(ev, 40, XDefaultRootWindow(display))
                Marshal.WriteInt32(ev, 80, state)
                Marshal.WriteInt32(ev, 84, XKeysymToKeycode(display, New IntPtr(keysym)))
                Marshal.WriteInt32(ev, 88, 1)
                ' KeyPressMask = 1, KeyReleaseMask = 2
                XSendEvent(display, w, False, New IntPtr(type - 1), ev)
                XFlush(display)
            Next
            ' The focus moves once the program has handled the key.
            Threading.Thread.Sleep(300)
        Finally
            Marshal.FreeHGlobal(ev)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        XCloseDisplay(display)
    End Sub
End Class
