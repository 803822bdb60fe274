''' <summary>
''' Small skinned window that rises above the task bar, stays a while and goes down again, showing
''' a title and a text (new messages, images waiting). The text and the close button can be
''' clicked.
''' </summary>
Public Class TaskBarNotifier
    Inherits Form

    ''' <summary>
    ''' timer_Tick moves Hidden to Appearing, then Visible, then Disappearing and back to Hidden;
    ''' Show can restart the stay period or pull a falling window back up.
    ''' </summary>
    Private Enum TaskbarStates
        Hidden
        Appearing
        Visible
        Disappearing
    End Enum

    Private backgroundBitmap As Bitmap
    Private closeBitmap As Bitmap
    Private closeBitmapLocation As Point
    Private closeBitmapSize As Size
    Private titleText As String = ""
    Private contentText_ As String = ""
    Private taskbarState As TaskbarStates = TaskbarStates.Hidden
    Private WithEvents timer As New Timer
    ''' <summary>
    ''' showEvents and hideEvents are the timer interval in ms while rising or falling (1 or 10).
    ''' incShow and incHide are the pixels moved per tick.
    ''' </summary>
    Private showEvents, hideEvents As Integer
    Private incShow, incHide As Integer
    Private stayTime As Integer
    ''' <summary>
    ''' Set by the mouse handlers and read by OnPaint, OnMouseUp and timer_Tick.
    ''' </summary>
    Private mouseOver, mouseOverClose, mouseOverTitle, mouseOverText, mouseDownClose As Boolean

    ''' <summary>
    ''' Client coordinates, used both to draw the title and text and to hit-test clicks on them.
    ''' </summary>
    Public TitleRectangle As Rectangle
    Public TextRectangle As Rectangle
    Public NormalTitleColor As Color = Color.Black
    Public HoverTitleColor As Color = Color.Black
    Public NormalContentColor As Color = Color.Black
    Public HoverContentColor As Color = Color.Black
    Public NormalTitleFont As New Font("Arial", 9, FontStyle.Bold)
    Public NormalContentFont As New Font("Arial", 9, FontStyle.Regular)
    Public HoverContentFont As New Font("Arial", 9, FontStyle.Underline)
    Public CloseButtonClickEnabled As Boolean = True
    Public TitleClickEnabled As Boolean
    Public TextClickEnabled As Boolean = True
    Public DrawTextFocusRect As Boolean
    Public KeepVisibleOnMouseOver As Boolean = True
    Public ReShowOnMouseOver As Boolean

    Public Event CloseClick As EventHandler
    Public Event TitleClick As EventHandler
    Public Event TextClick As EventHandler

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        TopMost = True
        MaximizeBox = False
        MinimizeBox = False
        ControlBox = False
        StartPosition = FormStartPosition.Manual
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    Public Property ContentText As String
        Get
            Return contentText_
        End Get
        Set(value As String)
            ' Repaints at once, so the text can change while the window is up.
            contentText_ = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Shows the window: it rises during timeToShow ms, stays timeToStay ms, and goes down during
    ''' timeToHide ms.
    ''' </summary>
    Public Overloads Sub Show(ByVal title As String, ByVal content As String, ByVal timeToShow As Integer, ByVal timeToStay As Integer, ByVal timeToHide As Integer)
        Dim workArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        titleText = title
        contentText_ = content
        stayTime = timeToStay
        ' Example: timeToShow 500 with a Height of 150 gives showEvents 10 and 500\10 = 50 ticks,
        ' so incShow = 150\50 = 3 px per tick. With timeToShow 5, showEvents 1 and incShow = 150\5
        ' = 30. The Math.Max calls keep the divisor and the step at least 1.
        showEvents = If(timeToShow > 10, 10, 1)
        hideEvents = If(timeToHide > 10, 10, 1)
        incShow = Math.Max(1, Height \ Math.Max(1, timeToShow \ showEvents))
        incHide = Math.Max(1, Height \ Math.Max(1, timeToHide \ hideEvents))

        ' A call while already shown only replaces the texts. When Visible it restarts the stay
        ' period; when Disappearing it first jumps back to full height.
        Select Case taskbarState
            Case TaskbarStates.Hidden
                taskbarState = TaskbarStates.Appearing
                ' Starts with zero height on the bottom edge of the working area, 17 px in from
                ' its right edge; the ticks then grow it upward.
                SetBounds(workArea.Right - Width - 17, workArea.Bottom - 1, Width, 0)
                timer.Interval = showEvents
                timer.Start()
                ShowNoActivate()
            Case TaskbarStates.Appearing
                Refresh()
            Case TaskbarStates.Visible
                timer.Stop()
                timer.Interval = stayTime
                timer.Start()
                Refresh()
            Case TaskbarStates.Disappearing
                timer.Stop()
                taskbarState = TaskbarStates.Visible
                ' Reads backgroundBitmap.Height, so SetBackgroundBitmap must have been called
                ' before.
                SetBounds(workArea.Right - Width - 17, workArea.Bottom - backgroundBitmap.Height - 1, Width, backgroundBitmap.Height)
                timer.Interval = stayTime
                timer.Start()
                Refresh()
        End Select
    End Sub

    ''' <summary>
    ''' Shows the window without taking the focus from the main window.
    ''' </summary>
    Private Sub ShowNoActivate()
        ' The Win32 ShowWindow command that shows a window without activating it.
        Const SW_SHOWNOACTIVATE As Integer = 4
        Try
            NativeMethods.ShowWindow(Handle, SW_SHOWNOACTIVATE)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            ' Fallback when the native call cannot be bound; Form.Show activates the window.
            MyBase.Show()
        End Try
        ' Also shows the form when the form still reports itself as not visible after the native
        ' call.
        If Not Visible Then MyBase.Show()
    End Sub

    Public Overloads Sub Hide()
        If taskbarState <> TaskbarStates.Hidden Then
            ' Stopping the timer first keeps a pending tick from moving the window again.
            timer.Stop()
            taskbarState = TaskbarStates.Hidden
            MyBase.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Hides the window; it is kept for the next Show.
    ''' </summary>
    Public Overloads Sub Close()
        ' The form is not disposed, so the same instance can be shown again.
        Hide()
    End Sub

    Public Sub SetBackgroundBitmap(ByVal image As Image, ByVal transparencyColor As Color)
        ' The form takes the bitmap's size, which is also the full height the rise aims for.
        backgroundBitmap = New Bitmap(image)
        Width = backgroundBitmap.Width
        Height = backgroundBitmap.Height
        TransparencyKey = transparencyColor
    End Sub

    Public Sub SetCloseBitmap(ByVal image As Image, ByVal transparencyColor As Color, ByVal position As Point)
        closeBitmap = New Bitmap(image)
        ' Only the close image is made transparent this way; the background relies on the form's
        ' TransparencyKey.
        closeBitmap.MakeTransparent(transparencyColor)
        ' The image holds three states side by side: normal, hover and pressed.
        closeBitmapSize = New Size(Math.Max(1, closeBitmap.Width \ 3), closeBitmap.Height)
        ' Example: a 48×16 image gives 16×16 cells drawn at this point.
        closeBitmapLocation = position
    End Sub

    Private Function CloseRectangle() As Rectangle
        Return New Rectangle(closeBitmapLocation, closeBitmapSize)
    End Function

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        ' Without a background bitmap, the current height is taken as full height.
        Dim fullHeight As Integer = If(backgroundBitmap Is Nothing, Height, backgroundBitmap.Height)
        Select Case taskbarState
            Case TaskbarStates.Appearing
                If Height < fullHeight Then
                    ' Top moves up by the same step as the height grows, so the bottom edge stays
                    ' put. Math.Min caps the last step: Height 147, step 5, full 150 gives 150.
                    SetBounds(Left, Top - incShow, Width, Math.Min(fullHeight, Height + incShow))
                Else
                    timer.Stop()
                    Height = fullHeight
                    ' The next tick comes after the stay time and starts the fall.
                    timer.Interval = stayTime
                    taskbarState = TaskbarStates.Visible
                    timer.Start()
                End If
            Case TaskbarStates.Visible
                timer.Stop()
                timer.Interval = hideEvents
                ' While the mouse is over the window it stays up.
                If Not (KeepVisibleOnMouseOver AndAlso mouseOver) Then
                    ' While the mouse is over the window the state stays Visible, so the check
                    ' repeats every hideEvents ms until the mouse leaves.
                    taskbarState = TaskbarStates.Disappearing
                End If
                timer.Start()
            Case TaskbarStates.Disappearing
                If ReShowOnMouseOver AndAlso mouseOver Then
                    ' The following ticks grow the window back to full height, then it stays
                    ' again.
                    taskbarState = TaskbarStates.Appearing
                ElseIf Top < Screen.PrimaryScreen.WorkingArea.Bottom AndAlso Height > incHide Then
                    ' Shrinks from the top while the window is above the bottom of the working
                    ' area and more than one step of height remains; otherwise it hides.
                    SetBounds(Left, Top + incHide, Width, Height - incHide)
                Else
                    Hide()
                End If
        End Select
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        mouseOver = True
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        mouseOver = False
        mouseOverClose = False
        mouseOverTitle = False
        mouseOverText = False
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Each hit flag also needs its click switch, so a disabled area neither shows the hand
        ' cursor nor raises its event.
        mouseOverClose = CloseButtonClickEnabled AndAlso CloseRectangle().Contains(e.Location)
        mouseOverTitle = TitleClickEnabled AndAlso TitleRectangle.Contains(e.Location)
        mouseOverText = TextClickEnabled AndAlso TextRectangle.Contains(e.Location)
        Cursor = If(mouseOverClose OrElse mouseOverTitle OrElse mouseOverText, Cursors.Hand, Cursors.Default)
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The pressed image is used only when the button goes down over the close area.
        mouseDownClose = mouseOverClose
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        mouseDownClose = False
        ' Close takes priority over title and text. The window is hidden before CloseClick is
        ' raised.
        If mouseOverClose Then
            Hide()
            RaiseEvent CloseClick(Me, EventArgs.Empty)
        ElseIf mouseOverTitle Then
            RaiseEvent TitleClick(Me, EventArgs.Empty)
        ElseIf mouseOverText Then
            RaiseEvent TextClick(Me, EventArgs.Empty)
        End If
    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        If backgroundBitmap Is Nothing Then
            MyBase.OnPaintBackground(e)
        Else
            ' The bitmap is drawn instead of the default background; pixels of the TransparencyKey
            ' colour show through.
            e.Graphics.DrawImage(backgroundBitmap, 0, 0, backgroundBitmap.Width, backgroundBitmap.Height)
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        If closeBitmap IsNot Nothing AndAlso CloseButtonClickEnabled Then
            ' Picks cell 0, 1 or 2 of the strip. For example, pressed with 16-px cells reads the
            ' source at x = 32.
            Dim state As Integer = If(mouseDownClose, 2, If(mouseOverClose, 1, 0))
            g.DrawImage(closeBitmap, CloseRectangle(), New Rectangle(state * closeBitmapSize.Width, 0, closeBitmapSize.Width, closeBitmapSize.Height), GraphicsUnit.Pixel)
        End If
        ' Both strings are centred in their rectangles and cut at a word with an ellipsis when too
        ' long.
        Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisWord}
            Using b As New SolidBrush(If(mouseOverTitle, HoverTitleColor, NormalTitleColor))
                g.DrawString(titleText, NormalTitleFont, b, TitleRectangle, sf)
            End Using
            Using b As New SolidBrush(If(mouseOverText, HoverContentColor, NormalContentColor))
                ' With the default fonts, hovering underlines the text.
                g.DrawString(contentText_, If(mouseOverText, HoverContentFont, NormalContentFont), b, TextRectangle, sf)
            End Using
        End Using
        If DrawTextFocusRect AndAlso mouseOverText Then
            ' Drawn only while the mouse is over the text area.
            ControlPaint.DrawFocusRectangle(g, TextRectangle)
        End If
    End Sub

End Class
