''' <summary>
''' Lets the user move and resize one control at a time inside its parent, drawing eight small
''' square handles around it. SelectControl hooks the control's mouse events for dragging it and
''' places the handles as siblings in the parent. Dragging a handle resizes the control and dragging
''' the control moves it. Both kinds of drag share the dragging flag, hide the handles while active,
''' and on left mouse up re-place the handles and raise ControlFormChanged. Every move or resize
''' also sets a changed flag that callers read through HasChanges and clear with CancelChanges.
''' </summary>
Public Class PickBox
    ''' <summary>
    ''' Side length in pixels of each square handle; MoveHandles also uses it to centre the handles
    ''' on the control's edges.
    ''' </summary>
    Const BOX_SIZE As Integer = 6
    Private BOX_COLOR As Color = Color.White
    Private m_control As Control
    ''' <summary>
    ''' Set by every drag move or resize and cleared only by CancelChanges; SelectControl does not
    ''' reset it, so it carries over from one selection to the next.
    ''' </summary>
    Private m_controlChanged As Boolean = False
    ''' <summary>
    ''' When False the handle mouse handlers do nothing, but the control itself can still be dragged
    ''' to a new position.
    ''' </summary>
    Private m_controlSizeable As Boolean = True
    ''' <summary>
    ''' Handles are numbered clockwise from the top-left corner (0 NW through 7 W); each index is
    ''' copied to TabIndex so lbl_MouseMove can tell which handle is being dragged.
    ''' </summary>
    Private lbl(7) As Label
    ''' <summary>
    ''' startl/startt/startw/starth hold the control's bounds when a handle drag begins;
    ''' startx/starty hold the grab point inside the control when a move begins.
    ''' </summary>
    Private startl, startt, startw, starth, startx, starty As Integer
    Private dragging As Boolean
    Private arrArrow() As Cursor
    Private oldCursor As Cursor

    ''' <summary>
    ''' Smallest width or height a handle resize can produce.
    ''' </summary>
    Const MIN_SIZE As Integer = 10

    Public Event ControlFormChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        ' Cursor order follows the handle numbering, so opposite corners share the same diagonal
        ' cursor and opposite edges share the same straight one.
        arrArrow = New Cursor() {Cursors.SizeNWSE, Cursors.SizeNS, Cursors.SizeNESW, Cursors.SizeWE, Cursors.SizeNWSE, Cursors.SizeNS, Cursors.SizeNESW, Cursors.SizeWE}
        For i As Integer = 0 To 7
            lbl(i) = New Label()
            With lbl(i)
                .TabIndex = i
                .FlatStyle = FlatStyle.Flat
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = BOX_COLOR
                .Cursor = arrArrow(i)
                .Text = ""
            End With
            lbl(i).BringToFront()
            ' All eight handles share one set of handlers, which tell the handles apart through
            ' the sender.
            AddHandler lbl(i).MouseDown, AddressOf lbl_MouseDown
            AddHandler lbl(i).MouseMove, AddressOf lbl_MouseMove
            AddHandler lbl(i).MouseUp, AddressOf lbl_MouseUp
        Next
    End Sub


    ''' <summary>
    ''' Requires ctrl to have a Parent, because the handles are added to the parent's Controls.
    ''' Returns False and changes nothing when ctrl is already selected; otherwise any previous
    ''' selection is released first, so only one control is hooked at a time.
    ''' </summary>
    Public Function SelectControl(ByVal ctrl As Control, Optional ByVal allowSizeChange As Boolean = True) As Boolean
        If Not m_control Is Nothing Then
            If m_control Is ctrl Then
                Return False
            Else
                UnselectControl()
            End If
        End If
        m_control = ctrl
        m_controlSizeable = allowSizeChange
        AddHandler m_control.MouseDown, AddressOf ctl_MouseDown
        AddHandler m_control.MouseMove, AddressOf ctl_MouseMove
        AddHandler m_control.MouseUp, AddressOf ctl_MouseUp
        For i As Integer = 0 To 7
            ' Handles sit in the parent beside the control rather than inside it, so they can
            ' straddle its edges; BringToFront keeps them drawn above it.
            m_control.Parent.Controls.Add(lbl(i))
            lbl(i).BringToFront()
        Next
        MoveHandles()
        ShowHandles()
        ' The control's own cursor is kept so UnselectControl can restore it after the move cursor
        ' is shown.
        oldCursor = m_control.Cursor
        m_control.Cursor = Cursors.SizeAll
        Return True
    End Function

    ''' <summary>
    ''' With nothing selected this only hides the handles. The handles stay hidden in the former
    ''' parent's Controls until the next SelectControl adds them to a parent again.
    ''' </summary>
    Public Sub UnselectControl()
        HideHandles()
        If Not m_control Is Nothing Then
            m_control.Select()
            m_control.Cursor = oldCursor
            RemoveHandler m_control.MouseDown, AddressOf ctl_MouseDown
            RemoveHandler m_control.MouseMove, AddressOf ctl_MouseMove
            RemoveHandler m_control.MouseUp, AddressOf ctl_MouseUp
            m_control = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Needed whenever the control's bounds change outside a drag, because handles are otherwise
    ''' positioned only on selection and on mouse up.
    ''' </summary>
    Public Sub RefreshControl()
        MoveHandles()
    End Sub

    Public ReadOnly Property HasChanges() As Boolean
        Get
            Return m_controlChanged
        End Get
    End Property

    Public Sub CancelChanges()
        m_controlChanged = False ' reset changed flag
    End Sub

    Public Function GetSelectedControl() As Control
        Return m_control
    End Function

    Private Sub ShowHandles()
        If Not m_control Is Nothing Then
            For i As Integer = 0 To 7
                lbl(i).Visible = True
            Next
        End If
    End Sub

    Private Sub HideHandles()
        For i As Integer = 0 To 7
            lbl(i).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' The box is grown by BOX_SIZE and each handle is shifted by loc = 3, which centres every
    ''' 6-pixel handle on an edge or corner. Example: with Left = 100 and Width = 50, left = 94 and
    ''' width = 56, so x is 97, 122 and 147, and the handles span 97–103, 122–128 and 147–153,
    ''' centred on 100, 125 and 150.
    ''' </summary>
    Private Sub MoveHandles()
        If Not m_control Is Nothing Then
            Dim offset As Integer = BOX_SIZE * -1
            Dim left As Integer = m_control.Left + offset
            Dim top As Integer = m_control.Top + offset
            Dim width As Integer = m_control.Width - offset
            Dim height As Integer = m_control.Height - offset
            Dim loc As Integer = 3

            'Locations...vert(above the control), horz(left of control)
            '7 0 1
            '6 c 2
            '5 4 3
            Dim x() As Integer = {left + loc, left + width \ 2, left + width - loc, left + width - loc, left + width - loc, left + width \ 2, left + loc, left + loc}
            Dim y() As Integer = {top + loc, top + loc, top + loc, top + height \ 2, top + height - loc, top + height - loc, top + height - loc, top + height \ 2}
            For i As Integer = 0 To 7
                lbl(i).SetBounds(x(i), y(i), BOX_SIZE, BOX_SIZE)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Records the starting bounds that lbl_MouseMove computes from and hides the handles; they are
    ''' not re-placed until mouse up.
    ''' </summary>
    Private Sub lbl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If m_controlSizeable Then
                dragging = True
                startl = m_control.Left
                startt = m_control.Top
                startw = m_control.Width
                starth = m_control.Height
                HideHandles()
            End If
        End If
    End Sub

    Private Sub lbl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_controlSizeable Then
            Dim nl As Integer, nw As Integer, nt As Integer, nh As Integer
            nl = m_control.Left
            nw = m_control.Width
            nt = m_control.Top
            nh = m_control.Height
            ' The handle does not move during the drag, so e.X and e.Y act as the pointer's offset
            ' from where the handle sat when the drag began.
            If dragging Then
                ' For a left or top handle the opposite edge stays fixed, and the dragged edge is
                ' clamped so the size stays at least MIN_SIZE. Example: startl = 100, startw = 50
                ' and e.X = 45 give 145, which is clamped to 140, leaving width 10. A right or
                ' bottom handle instead adds the offset to the starting size, with a floor of
                ' MIN_SIZE.
                Select Case CType(sender, Label).TabIndex
                    Case 0 'NW
                        nl = If(startl + e.X < startl + startw - MIN_SIZE, startl + e.X, startl + startw - MIN_SIZE)
                        nt = If(startt + e.Y < startt + starth - MIN_SIZE, startt + e.Y, startt + starth - MIN_SIZE)
                        nw = startl + startw - nl
                        nh = startt + starth - nt
                    Case 1 'N
                        nt = If(startt + e.Y < startt + starth - MIN_SIZE, startt + e.Y, startt + starth - MIN_SIZE)
                        nh = startt + starth - nt
                    Case 2 'NE
                        nw = If(startw + e.X > MIN_SIZE, startw + e.X, MIN_SIZE)
                        nt = If(startt + e.Y < startt + starth - MIN_SIZE, startt + e.Y, startt + starth - MIN_SIZE)
                        nh = startt + starth - nt
                    Case 3 'E
                        nw = If(startw + e.X > MIN_SIZE, startw + e.X, MIN_SIZE)
                    Case 4 'SE
                        nw = If(startw + e.X > MIN_SIZE, startw + e.X, MIN_SIZE)
                        nh = If(starth + e.Y > MIN_SIZE, starth + e.Y, MIN_SIZE)
                    Case 5 'S
                        nh = If(starth + e.Y > MIN_SIZE, starth + e.Y, MIN_SIZE)
                    Case 6 'SW
                        nl = If(startl + e.X < startl + startw - MIN_SIZE, startl + e.X, startl + startw - MIN_SIZE)
                        nw = startl + startw - nl
                        nh = If(starth + e.Y > MIN_SIZE, starth + e.Y, MIN_SIZE)
                    Case 7 'W
                        nl = If(startl + e.X < startl + startw - MIN_SIZE, startl + e.X, startl + startw - MIN_SIZE)
                        nw = startl + startw - nl
                End Select

                ' Clamps at the parent's top-left corner by taking the overshoot from the width or
                ' height, so the right or bottom edge stays put; the right and bottom are not
                ' limited.
                If nl < 0 Then
                    nw += nl
                    nl = 0
                End If
                If nt < 0 Then
                    nh += nt
                    nt = 0
                End If

                m_control.SetBounds(nl, nt, nw, nh)
                m_controlChanged = True
            End If
        End If
    End Sub

    Private Sub lbl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If m_controlSizeable Then
                dragging = False
                MoveHandles()
                ShowHandles()
                ' The sender passed on is the handle label that was released.
                RaiseEvent ControlFormChanged(sender, e)
            End If
        End If
    End Sub
    Private Sub ctl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            dragging = True
            ' Grab point in the control's own coordinates.
            startx = e.X
            starty = e.Y
            HideHandles()
        End If
    End Sub

    Private Sub ctl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If dragging Then
            Dim nl As Integer, nt As Integer, nw As Integer, nh As Integer
            ' The control moves on each event, so e.X - startx is the movement since the last
            ' event, which keeps the grab point under the pointer.
            nl = m_control.Left + e.X - startx
            nt = m_control.Top + e.Y - starty
            nw = m_control.Width
            nh = m_control.Height

            ' Keeps the control inside the parent's client area, with the negative check taking
            ' precedence. Example: client width 300, nw 50 and nl 280 give 250.
            nl = If(nl < 0, 0, If(nl + nw > m_control.Parent.ClientRectangle.Width, m_control.Parent.ClientRectangle.Width - nw, nl))
            nt = If(nt < 0, 0, If(nt + nh > m_control.Parent.ClientRectangle.Height, m_control.Parent.ClientRectangle.Height - nh, nt))
            m_control.Left = nl
            m_control.Top = nt
            m_controlChanged = True
        End If
    End Sub

    Private Sub ctl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            dragging = False
            MoveHandles()
            ShowHandles()
            ' The sender passed on is the moved control.
            RaiseEvent ControlFormChanged(sender, e)
        End If
    End Sub
End Class
