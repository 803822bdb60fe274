''' <summary>
''' Builds a list of elements joined by a separator, between an optional prefix and suffix:
''' with "," and prefix "id in (", elements 1 and 2 and Build(")") give "id in (1,2)".
''' </summary>
Public Class cStringSeparator
    Implements IDisposable

    Private ReadOnly separator As String
    Private ReadOnly prefix As String
    Private ReadOnly elements As New List(Of String)

    Public Sub New(ByVal separator As String)
        Me.New(separator, "")
    End Sub

    Public Sub New(ByVal separator As String, ByVal prefix As String)
        Me.separator = separator
        Me.prefix = prefix
    End Sub

    Public Sub AddElement(ByVal element As Object)
        elements.Add(Convert.ToString(element))
    End Sub

    Public Sub AddElementFormat(ByVal format As String, ByVal ParamArray args As Object())
        elements.Add(String.Format(format, args))
    End Sub

    Public Sub AddElements(ByVal list As IEnumerable)
        For Each element As Object In list
            AddElement(element)
        Next
    End Sub

    ''' <summary>
    ''' Adds the text (Value) of each item.
    ''' </summary>
    Public Sub AddElementsFromValue(ByVal list As IEnumerable(Of ListItem))
        For Each item As ListItem In list
            elements.Add(item.Value)
        Next
    End Sub

    Public Function Build() As String
        Return Build("")
    End Function

    Public Function Build(ByVal suffix As String) As String
        Return prefix & String.Join(separator, elements.ToArray) & suffix
    End Function

    Public Sub Clean()
        elements.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        elements.Clear()
    End Sub

End Class
