Imports System.Threading

''' <summary>
''' Modal window showing the progress of a task that runs on another thread. The task receives
''' the window as an IProgressCallback: Begin, SetText, StepTo/Increment, IsAborting (Cancel
''' pressed) and End, which closes the window.
''' </summary>
Public Class ProgressWindow
    Inherits Form
    Implements IProgressCallback

    ''' <summary>
    ''' Any value other than Printer or Database shows no picture.
    ''' </summary>
    Public Enum progressIcon
        ProgressOnly
        Printer
        Database
    End Enum

    Protected WithEvents pbIcon As PictureBox
    Protected WithEvents lblText As Label
    Protected WithEvents pbProgress As ProgressBar
    Protected WithEvents btCancel As Button

    ''' <summary>
    ''' Signalled by OnShown. Updates coming from the task's thread wait on it, so they never run
    ''' against a window that is not yet on screen.
    ''' </summary>
    Private ReadOnly windowShown As New ManualResetEvent(False)
    ''' <summary>
    ''' Set on the UI thread by Cancel and read by the task through IsAborting. The task must poll
    ''' it and still call End, because Cancel does not close the window.
    ''' </summary>
    Private abortRequested As Boolean

    Public Sub New()
        pbIcon = New PictureBox With {.Name = "pbIcon", .Location = New Point(12, 12), .Size = New Size(32, 32), .SizeMode = PictureBoxSizeMode.Zoom, .Visible = False, .TabIndex = 0}
        lblText = New Label With {.Name = "lblText", .Text = "Traitement en cours ...", .Location = New Point(12, 12), .Size = New Size(336, 32), .TextAlign = ContentAlignment.MiddleLeft, .TabIndex = 1}
        pbProgress = New ProgressBar With {.Name = "pbProgress", .Location = New Point(12, 50), .Size = New Size(336, 20), .TabIndex = 2}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .Location = New Point(273, 78), .Size = New Size(75, 25), .TabIndex = 3, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {pbIcon, lblText, pbProgress, btCancel})
        Me.Name = "ProgressWindow"
        Me.Text = "Traitement en cours"
        Me.ClientSize = New Size(360, 115)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' With no title-bar buttons and no CancelButton, the window closes only through End.
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    ''' <summary>
    ''' Image shown beside the text; ProgressOnly shows none.
    ''' </summary>
    Public Sub DisplayIcon(ByVal icon As progressIcon)
        Select Case icon
            Case progressIcon.Printer : pbIcon.Image = My.Resources.Print
            Case progressIcon.Database : pbIcon.Image = My.Resources.DB
            Case Else : pbIcon.Image = Nothing
        End Select
        pbIcon.Visible = pbIcon.Image IsNot Nothing
        ' The label starts at 52 beside the icon or at 12 without it, and its width is 348 minus
        ' that (296 or 336). Its right edge therefore stays at 348, level with the progress bar
        ' (12 + 336).
        lblText.Left = If(pbIcon.Visible, 52, 12)
        lblText.Width = 348 - lblText.Left
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        windowShown.Set()
    End Sub

    ''' <summary>
    ''' Runs an update on the window's thread once the window is up.
    ''' </summary>
    Private Sub RunUpdate(ByVal action As MethodInvoker)
        ' From another thread, or before the handle exists, the call blocks until the window has
        ' been shown. Invoke then runs the update on the UI thread and waits for it to finish. On
        ' the UI thread with a handle, the update runs at once.
        If Me.InvokeRequired OrElse Not Me.IsHandleCreated Then
            windowShown.WaitOne()
            ' The window may have been closed and disposed while the caller was waiting; the
            ' update is then dropped.
            If Me.IsDisposed Then Exit Sub
            Me.Invoke(action)
        Else
            action()
        End If
    End Sub

    Public Sub Begin(ByVal minimum As Integer, ByVal maximum As Integer) Implements IProgressCallback.Begin
        RunUpdate(Sub()
                   pbProgress.Minimum = minimum
                   ' A maximum below the minimum is raised to it, e.g. Begin(10, 5) gives the
                   ' range 10..10.
                   pbProgress.Maximum = Math.Max(minimum, maximum)
                   pbProgress.Value = minimum
               End Sub)
    End Sub

    Public Sub Begin() Implements IProgressCallback.Begin
        RunUpdate(Sub() pbProgress.Value = pbProgress.Minimum)
    End Sub

    Public Sub SetRange(ByVal minimum As Integer, ByVal maximum As Integer) Implements IProgressCallback.SetRange
        RunUpdate(Sub()
                   pbProgress.Minimum = minimum
                   pbProgress.Maximum = Math.Max(minimum, maximum)
               End Sub)
    End Sub

    Public Sub SetText(ByVal text As String) Implements IProgressCallback.SetText
        RunUpdate(Sub() lblText.Text = text)
    End Sub

    Public Sub StepTo(ByVal val As Integer) Implements IProgressCallback.StepTo
        ' Clamped into the range. With 0..100, StepTo(150) shows 100 and StepTo(-5) shows 0.
        RunUpdate(Sub() pbProgress.Value = Math.Max(pbProgress.Minimum, Math.Min(pbProgress.Maximum, val)))
    End Sub

    Public Sub Increment(ByVal val As Integer) Implements IProgressCallback.Increment
        ' The same clamp is applied after adding: at 95 of 100, Increment(10) stops at 100.
        RunUpdate(Sub() pbProgress.Value = Math.Max(pbProgress.Minimum, Math.Min(pbProgress.Maximum, pbProgress.Value + val)))
    End Sub

    Public ReadOnly Property IsAborting() As Boolean Implements IProgressCallback.IsAborting
        Get
            Return abortRequested
        End Get
    End Property

    ''' <summary>
    ''' The task is over: the window closes and ShowDialog returns.
    ''' </summary>
    Public Sub [End]() Implements IProgressCallback.End
        RunUpdate(Sub() Me.Close())
    End Sub

    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCancel.Click
        abortRequested = True
        btCancel.Enabled = False
        lblText.Text = "Annulation en cours ..."
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases the wait handle along with the form.
        If disposing Then windowShown.Close()
        MyBase.Dispose(disposing)
    End Sub

End Class
