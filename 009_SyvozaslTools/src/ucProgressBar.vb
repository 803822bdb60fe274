''' <summary>
''' Progress bar drawn in a color of its own, with the percentage written in its middle.
''' </summary>
Public Class ucProgressBar
    Inherits UserControl

    Private _minimum As Integer = 0
    Private _maximum As Integer = 100
    Private _value As Integer = 0
    Private _barColor As Color = Color.Blue
    Private _barFont As Font

    Public Sub New()
        ' UserPaint with double buffering makes OnPaint do all the drawing without flicker, and
        ' ResizeRedraw repaints the whole control when it is resized.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.Size = New Size(200, 20)
        ' If this is later set to Nothing, OnPaint falls back to the control's Font.
        _barFont = Me.Font
    End Sub

    Public Property Minimum() As Integer
        Get
            Return _minimum
        End Get
        Set(ByVal value As Integer)
            ' Changing a limit does not clamp the current Value again.
            _minimum = value
            Invalidate()
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return _maximum
        End Get
        Set(ByVal value As Integer)
            _maximum = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Current value, kept between Minimum and Maximum.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal v As Integer)
            ' With the range 0..100, setting 130 stores 100.
            _value = Math.Max(_minimum, Math.Min(_maximum, v))
            Invalidate()
        End Set
    End Property

    Public Property ProgressBarColor() As Color
        Get
            Return _barColor
        End Get
        Set(ByVal value As Color)
            _barColor = value
            Invalidate()
        End Set
    End Property

    Public Property ProgressBarFont() As Font
        Get
            Return _barFont
        End Get
        Set(ByVal value As Font)
            _barFont = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The range is at least 1, so Minimum equal to Maximum does not divide by zero. For
        ' example, with 0..200 and a value of 50, the ratio is 0.25: 50 of 200 pixels are filled
        ' and "25 %" is written.
        Dim range As Integer = Math.Max(1, _maximum - _minimum)
        Dim ratio As Double = (_value - _minimum) / range
        Dim r As Rectangle = Me.ClientRectangle
        Using b As New SolidBrush(_barColor)
            e.Graphics.FillRectangle(b, New Rectangle(r.X, r.Y, CInt(r.Width * ratio), r.Height))
        End Using
        Dim text As String = CInt(ratio * 100).ToString & " %"
        ' From half full onwards the filled part reaches the centre, so the text turns white to
        ' stay readable on the bar.
        TextRenderer.DrawText(e.Graphics, text, If(_barFont, Me.Font), r, If(ratio >= 0.5, Color.White, Color.Black), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

End Class
