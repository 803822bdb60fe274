''' <summary>
''' Static text element of a label, holding text, font, border, colour and alignment.
''' LoadWindowsControl applies them to a Label, and PreserveWindowsControl reads them back after
''' editing. GetOptions and SetOptions use a seven-part caret string, and Dispose releases the held
''' Font.
''' </summary>
Public Class cEtiqLabel
    Inherits cEtiqControl
    Implements IDisposable

    Private lblText As String
    Private lblFont As Font
    Private hasBorder As Boolean
    Private lblColor As Color
    Private lblAlign As ContentAlignment = ContentAlignment.TopLeft

    Public Shadows ReadOnly Property WindowsControl() As Label
        Get
            Return CType(m_windowsCtrl, Label)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.label
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If lblFont IsNot Nothing Then
                lblFont.Dispose()
            End If
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Overrides Sub LoadWindowsControl(ByVal value As Control)
        MyBase.LoadWindowsControl(value)
        With CType(value, Label)
            .Text = lblText
            .Font = lblFont
            If hasBorder Then
                .BorderStyle = BorderStyle.FixedSingle
            Else
                .BorderStyle = BorderStyle.None
            End If
            value.ForeColor = lblColor
            .TextAlign = lblAlign
        End With
    End Sub

    Public Overrides Sub PreserveWindowsControl()
        MyBase.PreserveWindowsControl()
        Me.lblText = m_windowsCtrl.Text
        ' The reference is the control's own Font object, which Dispose then disposes.
        Me.lblFont = m_windowsCtrl.Font
        hasBorder = (Me.WindowsControl.BorderStyle = BorderStyle.FixedSingle)
        lblColor = Me.WindowsControl.ForeColor
        lblAlign = Me.WindowsControl.TextAlign
    End Sub
    Public Overrides Function GetOptions() As String
        ' The same culture parses the size in SetOptions, so a size such as 10.5 round-trips.
        ' Style and alignment are written as integers, and subclasses append fields 7 and 8 after
        ' these.
        Return String.Format(slCommun.defs.FrenchCulture, "{0}^{1}^{2}^{3:d}^{4}^{5}^{6:d}", _
            Me.lblText, Me.lblFont.Name, Me.lblFont.Size, Me.lblFont.Style, hasBorder, lblColor.ToArgb, lblAlign)
    End Function

    Public Overrides Sub SetOptions(ByVal dataStr As String)
        Dim tabData() As String = dataStr.Split("^"c)
        Me.lblText = CStr(tabData(0))
        ' Style and alignment come back from their integer values, and the colour from its ARGB
        ' integer.
        Me.lblFont = New Font(CStr(tabData(1)), Single.Parse(CStr(tabData(2)), slCommun.defs.FrenchCulture), CType(CInt(tabData(3)), FontStyle))
        hasBorder = CBool(tabData(4))
        lblColor = Color.FromArgb(CInt(tabData(5)))
        Me.lblAlign = CType(CInt(tabData(6)), ContentAlignment)
    End Sub

End Class
