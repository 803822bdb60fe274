Imports System.ComponentModel

''' <summary>
''' Checked list of ListItem entries (bound with DisplayMember "Value" and ValueMember "ID"),
''' read and set through the IDs of the checked entries.
''' </summary>
Public Class CheckedListItemBox
    Inherits CheckedListBox

    Public Sub New()
        MyBase.New()
        Me.CheckOnClick = True
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    ''' <summary>
    ''' Checks the entries whose ID is in the list; the others are left as they are.
    ''' </summary>
    Public Sub CheckListItems(ByVal ids As IEnumerable(Of Integer))
        If ids Is Nothing Then Exit Sub
        Dim wanted As New HashSet(Of Integer)(ids)
        For i As Integer = 0 To Items.Count - 1
            Dim li As ListItem = TryCast(Items(i), ListItem)
            If li IsNot Nothing AndAlso wanted.Contains(li.ID) Then SetItemChecked(i, True)
        Next
    End Sub

    Public Function CheckedListItems() As List(Of ListItem)
        Dim result As New List(Of ListItem)
        For Each o As Object In CheckedItems
            Dim li As ListItem = TryCast(o, ListItem)
            If li IsNot Nothing Then result.Add(li)
        Next
        Return result
    End Function

    Public Function CheckedListItemIds() As List(Of Integer)
        Return CheckedListItems().Select(Function(li) li.ID).ToList
    End Function

    Public Sub UncheckAll()
        For i As Integer = 0 To Items.Count - 1
            SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' True when an entry shows this text (case ignored).
    ''' </summary>
    Public Function ContainsValue(ByVal value As String) As Boolean
        For Each o As Object In Items
            If String.Equals(GetItemText(o), value, StringComparison.CurrentCultureIgnoreCase) Then Return True
        Next
        Return False
    End Function

End Class

''' <summary>
''' Checked list whose boxes change on a single click.
''' </summary>
Public Class DirectCheckedListBox
    Inherits CheckedListBox

    Public Sub New()
        MyBase.New()
        Me.CheckOnClick = True
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

End Class
