''' <summary>
''' An entry of a list or combo box: the text shown (Value) and its identifier (ID). Lists bind
''' to it with DisplayMember "Value" and ValueMember "ID".
''' </summary>
Public Class ListItem

    Private _value As String
    Private _id As Integer

    Public Sub New(ByVal value As String, ByVal id As Integer)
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

    Public Property ID() As Integer
        Get
            Return _id
        End Get
        Set(ByVal v As Integer)
            _id = v
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _value
    End Function

End Class
