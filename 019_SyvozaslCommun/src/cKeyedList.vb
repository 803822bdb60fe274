' Keeps key/value pairs in two stores: a Hashtable for lookup by key and an ArrayList of
' DictionaryEntry for insertion order. Every mutator updates both stores so they hold the same
' entries. Key lookups go to the table, while position access, Keys, Values and enumeration go to
' the list and so follow insertion order. KeyedListEnumerator walks the live list rather than a
' snapshot, so changes made during enumeration appear in it.
Imports System.Collections.Generic
Imports System.Collections.Specialized

#Region "Keyed list"
<Serializable()>
Public Class cKeyedList ' Liste associative
    Implements ICollection, IDictionary, IEnumerable, IOrderedDictionary
    Private objectTable As New Hashtable()
    Private objectList As New ArrayList()

    ''' <summary>
    ''' The table is written first, so a duplicate or Nothing key makes Hashtable.Add throw before
    ''' the list is touched, and the two stores stay in step.
    ''' </summary>
    Public Sub Add(ByVal key As Object, ByVal value As Object) Implements IDictionary.Add
        objectTable.Add(key, value)
        objectList.Add(New DictionaryEntry(key, value))
    End Sub 'Add

    Public Sub Clear() Implements IDictionary.Clear
        objectTable.Clear()
        objectList.Clear()
    End Sub 'Clear

    Public Function Contains(ByVal key As Object) As Boolean Implements IDictionary.Contains
        Return objectTable.Contains(key)
    End Function 'Contains

    ''' <summary>
    ''' Copies from the Hashtable, so the DictionaryEntry values arrive in hash order, not in the
    ''' insertion order the rest of the class keeps.
    ''' </summary>
    Public Sub CopyTo(ByVal array As Array, _
    ByVal idx As Integer) Implements ICollection.CopyTo
        objectTable.CopyTo(array, idx)
    End Sub 'CopyTo

    ''' <summary>
    ''' idx may equal Count, which appends: with 3 entries, Insert(3, ...) adds at the end and
    ''' Insert(4, ...) throws.
    ''' </summary>
    Public Sub Insert(ByVal idx As Integer, _
    ByVal key As Object, _
    ByVal value As Object) Implements IOrderedDictionary.Insert
        If idx > Count Then
            Throw New ArgumentOutOfRangeException("index")
        End If
        objectTable.Add(key, value)
        objectList.Insert(idx, New DictionaryEntry(key, value))
    End Sub 'Insert

    ''' <summary>
    ''' A missing key changes neither store. IndexOf scans the list, so removal by key takes time
    ''' proportional to Count.
    ''' </summary>
    Public Sub Remove(ByVal key As Object) Implements IDictionary.Remove
        objectTable.Remove(key)
        Dim idx As Integer = IndexOf(key)
        If idx >= 0 Then objectList.RemoveAt(idx)
    End Sub 'Remove

    ''' <summary>
    ''' Reads the key from the list entry first so the table can drop the matching pair.
    ''' </summary>
    Public Sub RemoveAt(ByVal idx As Integer) _
    Implements IOrderedDictionary.RemoveAt
        If idx >= Count Then
            Throw New ArgumentOutOfRangeException("index")
        End If
        Dim entry As DictionaryEntry = _
            CType(objectList(idx), DictionaryEntry)
        objectTable.Remove(entry.Key)
        objectList.RemoveAt(idx)
    End Sub 'RemoveAt

    ''' <summary>
    ''' Retourne l'énumérateur, version non générique (typée) de la liste
    ''' </summary>
    Public Function GetEnumerator1() As IDictionaryEnumerator _
        Implements IDictionary.GetEnumerator
        Return New KeyedListEnumerator(objectList)
    End Function 'GetEnumerator

    ''' <summary>
    ''' Retourne l'énumérateur, version non générique (typée) de la liste
    ''' </summary>
    Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New KeyedListEnumerator(objectList)
    End Function

    ReadOnly Property Count() As Integer _
        Implements ICollection.Count
        Get
            Return objectList.Count
        End Get
    End Property 'Count

    ReadOnly Property IsFixedSize() As Boolean _
        Implements IDictionary.IsFixedSize
        Get
            Return False
        End Get
    End Property 'IsFixedSize

    ReadOnly Property IsReadOnly() As Boolean _
        Implements IDictionary.IsReadOnly
        Get
            Return False
        End Get
    End Property 'IsReadOnly

    ReadOnly Property IsSynchronized() As Boolean _
        Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property 'IsSynchronized

    ''' <summary>
    ''' In this positional indexer, the getter relies on the ArrayList to reject a bad index and the
    ''' setter checks its own. Both keep the key at that position, and the setter changes its value
    ''' in both stores.
    ''' </summary>
    Default Property Item(ByVal idx As Integer) As Object
        Get
            Dim e As DictionaryEntry = _
                CType(objectList(idx), DictionaryEntry)
            Return e.Value
        End Get
        Set(ByVal value As Object)
            If idx < 0 OrElse idx >= Count Then
                Throw New ArgumentOutOfRangeException("index")
            End If
            Dim e As DictionaryEntry = _
                CType(objectList(idx), DictionaryEntry)
            Dim key As Object = e.Key
            objectList(idx) = New DictionaryEntry(key, value)
            objectTable(key) = value
        End Set
    End Property 'this

    ''' <summary>
    ''' Reading a missing key returns Nothing, as Hashtable does. Writing a missing key appends a
    ''' new entry at the end, and writing an existing key replaces its value in place, keeping its
    ''' position.
    ''' </summary>
    Default Property Item(ByVal key As Object) As Object _
        Implements IDictionary.Item
        Get
            Return objectTable(key)
        End Get
        Set(ByVal value As Object)
            If objectTable.Contains(key) Then
                objectTable(key) = value
                objectList(IndexOf(key)) = _
                    New DictionaryEntry(key, value)
            Else
                Add(key, value)
            End If
        End Set
    End Property 'this

    ''' <summary>
    ''' Needed for integer keys, because Item with an Integer argument resolves to the positional
    ''' indexer. The key is boxed as Integer, so it matches keys stored as Integer but not ones
    ''' stored as Long.
    ''' </summary>
    Public Function ValueForKey(ByVal key As Integer) As Object
        Return objectTable(key)
    End Function

    Public Function KeyAt(ByVal idx As Integer) As Object
        Dim e As DictionaryEntry = _
            CType(objectList(idx), DictionaryEntry)
        Return e.Key
    End Function

    ''' <summary>
    ''' Builds a new ArrayList in insertion order on each call; later changes to the dictionary do
    ''' not show in it.
    ''' </summary>
    ReadOnly Property Keys() As ICollection _
        Implements IDictionary.Keys
        Get
            Dim keyList As New ArrayList()
            Dim idx As Integer = 0
            While idx < objectList.Count
                Dim e As DictionaryEntry = _
                    CType(objectList(idx), DictionaryEntry)
                keyList.Add(e.Key)
                idx += 1
            End While
            Return keyList
        End Get
    End Property 'Keys

    ReadOnly Property Values() As ICollection _
        Implements IDictionary.Values
        Get
            Dim valueList As New ArrayList()
            Dim idx As Integer = 0
            While idx < objectList.Count
                Dim e As DictionaryEntry = _
                    CType(objectList(idx), DictionaryEntry)
                valueList.Add(e.Value)
                idx += 1
            End While
            Return valueList
        End Get
    End Property 'Values

    ReadOnly Property SyncRoot() As Object _
        Implements ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property 'SyncRoot

    ''' <summary>
    ''' Linear scan that compares with each stored key's Equals and returns the first match, or -1.
    ''' </summary>
    Private Function IndexOf(ByVal key As Object) As Integer
        Dim idx As Integer = 0
        While idx < objectList.Count
            Dim e As DictionaryEntry = _
                CType(objectList(idx), DictionaryEntry)
            If e.Key.Equals(key) = True Then
                Return idx
            End If
            idx += 1
        End While
        Return -1
    End Function 'IndexOf
End Class 'END CLASS DEFINITION KeyedList
#End Region

#Region "Keyed list Enumerator"
'The IDictionary interface dictates that Dictionary implements
'GetEnumerator from IEnumarable
'That that function returns an IEnumerator
'The inplementation below addresses specifics of
'KeyedList enumeration, supports IEnumerator,
'and is returned from GetEnumerator
Friend Class KeyedListEnumerator
    Implements IDictionaryEnumerator

    ''' <summary>
    ''' -1 puts the cursor before the first entry; MoveNext must be called before Current is valid.
    ''' </summary>
    Private index As Integer = -1
    Private objs As ArrayList ' list of DictionaryEntry

    Friend Sub New(ByVal list As ArrayList)
        objs = list
    End Sub 'New

    ''' <summary>
    ''' Keeps counting past the end, so each further call returns False and Current throws until
    ''' Reset.
    ''' </summary>
    Public Function MoveNext() As Boolean _
        Implements IDictionaryEnumerator.MoveNext
        index += 1
        If index >= objs.Count Then
            Return False
        Else
            Return True
        End If
    End Function 'MoveNext

    Public Sub Reset() Implements IDictionaryEnumerator.Reset
        index = -1
    End Sub 'Reset

    ''' <summary>
    ''' Returns the boxed DictionaryEntry itself, which is what For Each over the collection yields.
    ''' </summary>
    ReadOnly Property _
    Current() As Object Implements IDictionaryEnumerator.Current
        Get
            If index < 0 OrElse index >= objs.Count Then
                Throw New InvalidOperationException()
            Else
                Return objs(index)
            End If
        End Get
    End Property 'Current

    ''' <summary>
    ''' Unboxes Current, so it throws the same InvalidOperationException outside a valid position;
    ''' Key and Value read through it.
    ''' </summary>
    ReadOnly Property _
    Entry() As DictionaryEntry Implements IDictionaryEnumerator.Entry
        Get
            Dim ret As Object = Me.Current
            If ret Is Nothing Then
                Return Nothing
            Else
                Return CType(ret, DictionaryEntry)
            End If

        End Get
    End Property 'Entry

    ReadOnly Property _
    Key() As Object Implements IDictionaryEnumerator.Key
        Get
            Return Entry.Key
        End Get
    End Property 'Key

    ReadOnly Property _
    Value() As Object Implements IDictionaryEnumerator.Value
        Get
            Return Entry.Value
        End Get
    End Property 'Value
End Class 'END CLASS DEFINITION KeyedListEnumerator
#End Region
