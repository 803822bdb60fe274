' Shows debug messages captured by a DebugListener in a rich text box, keeping those whose sending
' process has a name in a fixed list. The listener raises DebugMessageAvailable on its own thread,
' and the handler hands each message and process id to UpdateUIProc on the UI thread through
' Invoke. UpdateUIProc resolves the sender's name with GetProcessName before appending. The
' listener starts on Load and the menu can stop and restart it. FormClosing raises a flag that
' blocks further Invoke calls, then FormClosed stops the listener.
Imports Syvoza.slMiscCS

Public Class frmListener
    Private WithEvents _debugListener As DebugListener
    Private isClosing As Boolean = False
    ''' <summary>
    ''' When True, UpdateUIProc drops any message whose sender's name is not in its list.
    ''' </summary>
    Private filterProcess As Boolean = True

    Private Delegate Sub UpdateUIHandler(ByVal message As String, ByVal procId As Integer)
    Private Sub UpdateUIProc(ByVal message As String, ByVal procId As Integer)
        ' InStr gives the 1-based position of the name in the list, or zero when absent, so any
        ' name that is a substring of the list passes, whatever its case (detail.exe runs as
        ' "detail"). "<exited>" never does.
        If Not filterProcess OrElse InStr(1, "Detail,Caisse,Admin,Import,Etiq", Me.GetProcessName(procId), CompareMethod.Text) Then
            ' Static, so it keeps its value between calls. A message that is exactly one space is
            ' held back and prepended to the next message. For example, " ", " ", "x" appends "
            ' x".
            Static buf As String = ""
            If message = " " Then
                buf &= " " : Exit Sub
            End If

            rtbTrace.AppendText(buf & message)
            rtbTrace.ScrollToCaret()
            buf = ""
        End If
    End Sub

    ''' <summary>
    ''' A pid of -1 gives this program's own name. A process that has exited or cannot be queried
    ''' throws, which gives "&lt;exited&gt;".
    ''' </summary>
    Private Function GetProcessName(ByVal pid As Integer) As String
        If pid = -1 Then
            Return Process.GetCurrentProcess.ProcessName
        End If

        Try
            Dim name As String = Process.GetProcessById(pid).ProcessName
            ' Under Mono another program shows as the runtime ("mono-sgen"): its name is that of
            ' the .exe on its command line.
            If name.StartsWith("mono") AndAlso IO.File.Exists("/proc/" & pid & "/cmdline") Then
                ' The cmdline file separates arguments with NUL characters. The first one ending
                ' in .exe gives the name; if none does, the runtime's name is returned.
                For Each arg As String In IO.File.ReadAllText("/proc/" & pid & "/cmdline").Split(ChrW(0))
                    If arg.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then Return IO.Path.GetFileNameWithoutExtension(arg)
                Next
            End If
            Return name
        Catch
            Return "<exited>"
        End Try
    End Function

    Private Sub frmListener_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the listener once the window is closed, so no capture outlives the form.
        _debugListener.Stop()
    End Sub

    Private Sub frmListener_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Set before the form is torn down so the message handler no longer calls Invoke on it.
        isClosing = True
    End Sub

    Private Sub frmListener_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _debugListener = New DebugListener
        _debugListener.Start()
    End Sub

    Private Sub mniStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniStop.Click
        ' The menu text names the action the next click will take.
        If _debugListener.IsRunning Then
            _debugListener.Stop()
            mniStop.Text = "Démarrer"
        Else
            _debugListener.Start()
            mniStop.Text = "Arrêter"
        End If
    End Sub

    Private Sub _debugListener_DebugMessageAvailable(ByVal sender As Object, ByVal e As slMiscCS.DebugMessageAvailableEventArgs) Handles _debugListener.DebugMessageAvailable
        ' Invoke runs UpdateUIProc on the UI thread and waits for it, so messages reach the box in
        ' the order they arrive.
        If Not isClosing Then Me.Invoke(New UpdateUIHandler(AddressOf UpdateUIProc), New Object() {e.Message, e.ProcId})
    End Sub

    Private Sub mniClean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniClean.Click
        rtbTrace.Clear()
    End Sub

    Private Sub mniQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniQuit.Click
        Me.Close()
    End Sub

    Private Sub mniSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniSave.Click
        Using aDlg As New SaveFileDialog
            aDlg.InitialDirectory = Application.StartupPath
            aDlg.Filter = "Fichier RTF(*.rtf)|*.rtf"
            aDlg.Title = "Sélection du fichier"
            If aDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' With only a file name, SaveFile writes the content as RTF.
                rtbTrace.SaveFile(aDlg.FileName)
            End If
        End Using
    End Sub

    Private Sub mniCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniCopy.Click
        ' The length check matters because Clipboard.SetText throws on an empty string.
        If rtbTrace.Text.Length > 0 Then My.Computer.Clipboard.SetText(rtbTrace.Text, TextDataFormat.Text)
    End Sub

    Private Sub mniSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniSelectAll.Click
        rtbTrace.SelectAll()
    End Sub

End Class
