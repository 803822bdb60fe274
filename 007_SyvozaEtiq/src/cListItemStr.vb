''' <summary>
''' An entry of a list or combo box whose identifier is a string: the text shown (Value) and its
''' identifier (ID). Lists bind to it with DisplayMember "Value" and ValueMember "ID".
''' </summary>
Public Class cListItemStr

    Private _value As String
    Private _id As String

    Public Sub New(ByVal value As String, ByVal id As String)
        _value = value
        _id = id
    End Sub

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal v As String)
            _value = v
        End Set
    End Property

    Public Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal v As String)
            _id = v
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _value
    End Function

End Class
