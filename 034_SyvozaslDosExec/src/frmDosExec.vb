Imports System.Collections.Specialized
Imports System.Threading

''' <summary>
''' Runs a list of command lines (caption → command, in order, e.g. the SQL script runner that
''' cAdminTools.GetSQLScriptCommand builds) through the system shell and shows their output as
''' it comes. The list stops at the first command that ends with a non-zero exit code: HasError
''' is then True and the window stays open so the output can be read; otherwise it closes itself.
''' </summary>
Public Class frmDosExec
    Private commands As New List(Of KeyValuePair(Of String, String))
    Private worker As Thread
    Private _hasError As Boolean
    Private running As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>True when a command could not start or returned a non-zero exit code.</summary>
    Public ReadOnly Property HasError() As Boolean
        Get
            Return _hasError
        End Get
    End Property

    ''' <summary>The text the commands wrote (standard output and error).</summary>
    Public ReadOnly Property Output() As String
        Get
            Return tbOutput.Text
        End Get
    End Property

    ''' <summary>Runs the commands of the list (key: caption, value: command line) in their order.</summary>
    Public Overloads Function ShowDialog(ByVal commandList As IDictionary) As DialogResult
        commands.Clear()
        For Each entry As DictionaryEntry In commandList
            commands.Add(New KeyValuePair(Of String, String)(CStr(entry.Key), CStr(entry.Value)))
        Next
        _hasError = False
        Return MyBase.ShowDialog()
    End Function

    Private Sub frmDosExec_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        running = True
        worker = New Thread(AddressOf RunAll)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub RunAll()
        For Each cmd As KeyValuePair(Of String, String) In commands
            ShowStep(cmd.Key)
            ' The caption only: the command line may carry a password.
            AppendText("> " & cmd.Key & vbCrLf)
            Dim exitCode As Integer
            Try
                exitCode = RunCommand(cmd.Value)
            Catch ex As Exception
                AppendText(ex.Message & vbCrLf)
                exitCode = -1
            End Try
            If exitCode <> 0 Then
                _hasError = True
                AppendText(String.Format("Erreur: code de retour {0}", exitCode) & vbCrLf)
                Exit For
            End If
        Next
        Me.BeginInvoke(New MethodInvoker(AddressOf Finished))
    End Sub

    ''' <summary>cmd.exe /c on Windows, /bin/sh -c elsewhere; output and errors go to the window.</summary>
    Private Function RunCommand(ByVal commandLine As String) As Integer
        Dim psi As New ProcessStartInfo
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            psi.FileName = "cmd.exe"
            psi.Arguments = "/c " & commandLine
        Else
            psi.FileName = "/bin/sh"
            psi.Arguments = "-c """ & commandLine.Replace("\", "\\").Replace("""", "\""") & """"
        End If
        psi.UseShellExecute = False
        psi.CreateNoWindow = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Using p As New Process
            p.StartInfo = psi
            AddHandler p.OutputDataReceived, AddressOf DataReceived
            AddHandler p.ErrorDataReceived, AddressOf DataReceived
            p.Start()
            p.BeginOutputReadLine()
            p.BeginErrorReadLine()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Private Sub DataReceived(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        If e.Data IsNot Nothing Then AppendText(e.Data & vbCrLf)
    End Sub

    Private Sub AppendText(ByVal text As String)
        If tbOutput.InvokeRequired Then
            tbOutput.BeginInvoke(New Action(Of String)(AddressOf AppendText), text)
        Else
            tbOutput.AppendText(text)
        End If
    End Sub

    Private Sub ShowStep(ByVal caption As String)
        If lblStep.InvokeRequired Then
            lblStep.BeginInvoke(New Action(Of String)(AddressOf ShowStep), caption)
        Else
            lblStep.Text = caption
        End If
    End Sub

    Private Sub Finished()
        running = False
        btClose.Enabled = True
        If _hasError Then
            lblStep.Text = "Erreur d'exécution: voir le détail ci-dessous"
            Me.DialogResult = DialogResult.None
        Else
            lblStep.Text = "Terminé"
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClose.Click
        Me.DialogResult = If(_hasError, DialogResult.Abort, DialogResult.OK)
        Me.Close()
    End Sub

    Private Sub frmDosExec_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The window stays until every command has ended.
        If running Then e.Cancel = True
    End Sub
End Class
