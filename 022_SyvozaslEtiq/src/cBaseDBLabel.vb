''' <summary>
''' Base for labels bound to a database field, holding an editable size in tmp_maxSize that
''' PreserveWindowsControl commits to m_maxSize. GetOptions appends the field id and the committed
''' size to the label options, and subclass SetOptions read them back at positions 7 and 8.
''' </summary>
Public MustInherit Class cBaseDBLabel

    Inherits cEtiqLabel

    Public MustOverride ReadOnly Property IntDBId() As Integer

    Protected m_maxSize As Integer

    Protected Sub New()
    End Sub

    Public Property MaxSize() As Integer
        Get
            Return tmp_maxSize
        End Get

        Set(ByVal Value As Integer)
            tmp_maxSize = Value
        End Set
    End Property

    Private tmp_maxSize As Integer

    Public Shadows ReadOnly Property WindowsControl() As Label
        Get
            Return CType(m_windowsCtrl, Label)
        End Get
    End Property

    Public MustOverride Function GetDisplayText() As String

    ''' <summary>
    ''' Pads or cuts the name to the size, then upper-cases it. With size 4, "abc" gives "[ABCX]"
    ''' and "abcdef" gives "[ABCD]".
    ''' </summary>
    Protected Function GetDisplayText(ByVal text As String) As String
        If tmp_maxSize < text.Length Then
            text = text.Substring(0, tmp_maxSize)
        Else
            text = text.PadRight(tmp_maxSize, "X"c)
        End If
        Return "[" & text.ToUpper & "]"
    End Function

    Public Function GetMaxChars() As String

        Return "".PadRight(tmp_maxSize, "W"c)
    End Function

    Public Overrides Sub PreserveWindowsControl()
        MyBase.PreserveWindowsControl()
        m_maxSize = tmp_maxSize
    End Sub

    Public Overrides Function GetOptions() As String

        Return String.Format("{0}^{1:d}^{2}", MyBase.GetOptions(), Me.IntDBId, m_maxSize)
    End Function

End Class
