''' <summary>
''' Small window telling that a long operation is running: an image, a message, an optional
''' progress bar and an optional Cancel button (CancelPressed). It may be updated from another thread.
''' </summary>
Public Class frmStatus
    Inherits Form

    Public Enum StatusImageEnum
        InProgress
        None
        ''' <summary>
        ''' NoImage has the same value as None, so both make DisplayImage show no picture.
        ''' </summary>
        NoImage = None
        Database
        Exclamation
        Questions
        celleDisque24
        doAction
        loupe24
        sInfo
        siEnvoiMail
    End Enum

    ''' <summary>
    ''' Only raised when Cancel is clicked: the window neither closes nor stops anything itself, so
    ''' the listener must do so.
    ''' </summary>
    Public Event CancelPressed(ByVal sender As Object, ByVal e As EventArgs)

    Protected WithEvents pbImage As PictureBox
    Protected WithEvents lblMessage As Label
    Protected WithEvents pbProgress As ProgressBar
    Protected WithEvents btCancel As Button

    Private _displayImage As StatusImageEnum = StatusImageEnum.InProgress
    Private _allowClose As Boolean = True
    Private _showProgress As Boolean
    Private _allowCancel As Boolean

    ''' <summary>
    ''' Centers the window on the active window instead of the screen.
    ''' </summary>
    Public CenterParent As Boolean

    ' The thread that made the window, and its message loop: a change made on another thread
    ' before the window has its handle (a search that ends before Show) is run there too.
    Private ReadOnly uiThread As Threading.Thread = Threading.Thread.CurrentThread
    ''' <summary>
    ''' Captured while New runs. If it is not a WindowsFormsSynchronizationContext, RunOnUI does not
    ''' marshal through it.
    ''' </summary>
    Private ReadOnly uiContext As Threading.SynchronizationContext = Threading.SynchronizationContext.Current

    Public Sub New()
        pbImage = New PictureBox With {.Name = "pbImage", .Location = New Point(12, 12), .Size = New Size(32, 32), .SizeMode = PictureBoxSizeMode.Zoom, .TabIndex = 0}
        lblMessage = New Label With {.Name = "lblMessage", .Text = "Opération en cours ...", .Location = New Point(52, 12), .Size = New Size(296, 32), .TextAlign = ContentAlignment.MiddleLeft, .TabIndex = 1}
        pbProgress = New ProgressBar With {.Name = "pbProgress", .Location = New Point(12, 52), .Size = New Size(336, 18), .Minimum = 0, .Maximum = 100, .Visible = False, .TabIndex = 2}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .Location = New Point(273, 76), .Size = New Size(75, 25), .Visible = False, .TabIndex = 3, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {pbImage, lblMessage, pbProgress, btCancel})
        Me.Name = "frmStatus"
        Me.Text = "Veuillez patienter"
        ' A height of 56 fits only the image and the message; ResizeToContent makes it taller when
        ' the bar or the button is shown.
        Me.ClientSize = New Size(360, 56)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' Without a control box there is no close button. Alt+F4 is still possible and is handled
        ' in OnFormClosing.
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = defs.gDialogsBackColor
        ' Goes through the property setter so that the picture is loaded.
        DisplayImage = StatusImageEnum.InProgress
    End Sub

    Public Property DisplayImage() As StatusImageEnum
        Get
            Return _displayImage
        End Get
        Set(ByVal value As StatusImageEnum)
            _displayImage = value
            Dim img As Image
            ' Database and celleDisque24 show the same image. None, and any value not listed,
            ' gives Nothing, which hides the picture box.
            Select Case value
                Case StatusImageEnum.Database : img = My.Resources.DB
                Case StatusImageEnum.Exclamation : img = My.Resources.Alert
                Case StatusImageEnum.Questions : img = My.Resources.Question
                Case StatusImageEnum.celleDisque24 : img = My.Resources.DB
                Case StatusImageEnum.doAction : img = My.Resources.exec
                Case StatusImageEnum.loupe24 : img = My.Resources.find
                Case StatusImageEnum.sInfo : img = My.Resources.Information
                Case StatusImageEnum.siEnvoiMail : img = My.Resources.mail
                Case StatusImageEnum.InProgress : img = My.Resources.Sync
                Case Else : img = Nothing
            End Select
            ' The image is chosen on the calling thread; only the change to the controls is run on
            ' the window's thread.
            RunOnUI(Sub()
                        pbImage.Image = img
                        pbImage.Visible = img IsNot Nothing
                    End Sub)
        End Set
    End Property

    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal value As String)
            RunOnUI(Sub()
                        lblMessage.Text = value
                        ' Refresh paints at once, because the UI thread may be busy with the long
                        ' operation and not reach its paint messages.
                        lblMessage.Refresh()
                    End Sub)
        End Set
    End Property

    ''' <summary>
    ''' Progress in percent (kept within 0 to 100).
    ''' </summary>
    Public Property Progress() As Integer
        Get
            Return pbProgress.Value
        End Get
        Set(ByVal value As Integer)
            RunOnUI(Sub()
                        ' The value is clamped before it is assigned, because a ProgressBar
                        ' rejects values outside Minimum..Maximum. For example, 150 becomes 100
                        ' and -5 becomes 0.
                        pbProgress.Value = Math.Max(0, Math.Min(100, value))
                        pbProgress.Refresh()
                    End Sub)
        End Set
    End Property

    Public Property ShowProgress() As Boolean
        Get
            Return _showProgress
        End Get
        Set(ByVal value As Boolean)
            _showProgress = value
            ' This setter and AllowCancel change controls and the size directly, without RunOnUI,
            ' so they belong on the window's own thread.
            pbProgress.Visible = value
            ResizeToContent()
        End Set
    End Property

    Public Property AllowCancel() As Boolean
        Get
            Return _allowCancel
        End Get
        Set(ByVal value As Boolean)
            _allowCancel = value
            btCancel.Visible = value
            ResizeToContent()
        End Set
    End Property

    ''' <summary>
    ''' When False, the user cannot close the window (Alt+F4).
    ''' </summary>
    Public Property AllowClose() As Boolean
        Get
            Return _allowClose
        End Get
        Set(ByVal value As Boolean)
            _allowClose = value
        End Set
    End Property

    Private Sub ResizeToContent()
        ' Sizes: 56 for the base and 78 with the bar. Cancel adds 29, with the button 2 pixels
        ' above the old bottom. With both, the button top is 76 and the height 107; with Cancel
        ' only, the top is 54 and the height 85.
        Dim h As Integer = 56
        If _showProgress Then h = 78
        If _allowCancel Then
            btCancel.Top = h - 2
            h += 29
        End If
        Me.ClientSize = New Size(360, h)
    End Sub

    ''' <summary>
    ''' Shows the window (not modal) with a message and paints it at once.
    ''' </summary>
    Public Overloads Sub Show(ByVal msg As String)
        RunOnUI(Sub()
                    lblMessage.Text = msg
                    If Not Me.Visible Then
                        ' The window is centred on the active form only when CenterParent is set
                        ' and another form is active. Otherwise the CenterScreen position set in
                        ' New applies. For example, an owner at Left 100 and 800 wide, with this
                        ' window 366 wide, gives Left 317.
                        If CenterParent AndAlso Form.ActiveForm IsNot Nothing AndAlso Form.ActiveForm IsNot Me Then
                            Dim owner As Form = Form.ActiveForm
                            Me.StartPosition = FormStartPosition.Manual
                            Me.Location = New Point(owner.Left + (owner.Width - Me.Width) \ 2, owner.Top + (owner.Height - Me.Height) \ 2)
                        End If
                        ' Shown modeless, and only while hidden, so later calls only update the
                        ' message.
                        MyBase.Show()
                    End If
                    Me.Refresh()
                End Sub)
        ' Pending messages on the calling thread are processed so that the window paints before
        ' the caller goes on with its work.
        Application.DoEvents()
    End Sub

    Private Sub RunOnUI(ByVal action As MethodInvoker)
        ' Once the handle exists, Invoke runs the action synchronously on the thread that owns it.
        If Me.IsHandleCreated AndAlso Me.InvokeRequired Then
            Me.Invoke(action)
        ElseIf Threading.Thread.CurrentThread IsNot uiThread AndAlso TypeOf uiContext Is WindowsFormsSynchronizationContext Then
            uiContext.Send(Sub(state) action(), Nothing)
        Else
            ' Runs directly when on the UI thread, or when no Windows Forms context was captured.
            action()
        End If
    End Sub

    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCancel.Click
        RaiseEvent CancelPressed(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' With AllowClose False, only a close reported as UserClosing is cancelled; other close
        ' reasons go through.
        If Not _allowClose AndAlso e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        MyBase.OnFormClosing(e)
    End Sub

End Class
