Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml.Linq

''' <summary>
''' Local configuration of the programs: each named configuration object (a structure, a Hashtable,
''' a string...) is kept in an XML file beside the program. The file is named after the key without
''' its trailing version number: "CaisseConfig2" is kept in CaisseConfig.xml, "ModuleList" in
''' ModuleList.xml, "GlobalConfig" in GlobalConfig.xml. A file may hold several keys.
''' Read returns Nothing for a key never written; a file that can't be read back throws a
''' ConfigurationErrorsException (the callers restore their backup copy on it).
''' </summary>
Public NotInheritable Class ConfigurationManager

    ''' <summary>
    ''' One lock shared by Read and Write, so within this process no thread loads a file while
    ''' another replaces it; other processes are not held back by it.
    ''' </summary>
    Private Shared ReadOnly fileLock As New Object
    ''' <summary>
    ''' Numbers, dates and enum values are all written and parsed with the invariant culture, so a
    ''' file written under one regional setting reads back the same under another.
    ''' </summary>
    Private Shared ReadOnly inv As CultureInfo = CultureInfo.InvariantCulture

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Resolves the file from the key and returns Nothing when the file or the key's element is
    ''' missing. Otherwise it rebuilds the object from that element.
    ''' </summary>
    Public Shared Function Read(ByVal name As String) As Object
        Dim fileName As String = GetFileName(name)
        SyncLock fileLock
            If Not File.Exists(fileName) Then Return Nothing
            Try
                Dim doc As XDocument = XDocument.Load(fileName)
                Dim entry As XElement = FindEntry(doc, name)
                If entry Is Nothing Then Return Nothing
                Return ReadValue(entry)
            Catch ex As Exception
                ' Any failure to load the XML or to rebuild the value, an unknown type included,
                ' reaches the caller as this one exception type, with the file name.
                Throw New ConfigurationErrorsException(String.Format("Configuration {0} illisible", name), ex, fileName, 0)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Loads the file, or starts an empty Configuration root, and drops the key's old element. It
    ''' then appends a new one and saves, so the other keys of the same file are kept.
    ''' </summary>
    Public Shared Sub Write(ByVal name As String, ByVal value As Object)
        Dim fileName As String = GetFileName(name)
        SyncLock fileLock
            Dim doc As XDocument = Nothing
            If File.Exists(fileName) Then
                ' A file that can't be read is replaced by a new one.
                Try
                    doc = XDocument.Load(fileName)
                Catch ex As Exception
                    doc = Nothing
                End Try
            End If
            If doc Is Nothing OrElse doc.Root Is Nothing Then
                doc = New XDocument(New XElement("Configuration"))
            End If
            Dim entry As XElement = FindEntry(doc, name)
            ' Removing the old element keeps each key to a single element; the rewritten key moves
            ' to the end of the root.
            If entry IsNot Nothing Then entry.Remove()
            entry = New XElement("Object", New XAttribute("name", name))
            WriteValue(entry, value)
            doc.Root.Add(entry)
            ' Written beside and then copied over, so that an interrupted write leaves the previous file.
            Dim tmpName As String = fileName & ".tmp"
            doc.Save(tmpName)
            ' The overwrite flag is needed because the target normally exists already.
            File.Copy(tmpName, fileName, True)
            File.Delete(tmpName)
        End SyncLock
    End Sub

    Private Shared Function GetFileName(ByVal name As String) As String
        ' Only trailing digits go: "CaisseConfig2" gives "CaisseConfig", "Config10" gives
        ' "Config", while digits inside the key stay.
        Dim baseName As String = name.TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c)
        ' A key made only of digits, such as "123", would trim to nothing, so it keeps its whole
        ' name and is stored in 123.xml.
        If baseName.Length = 0 Then baseName = name
        ' The file sits in the application base directory, whatever the current directory is.
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, baseName & ".xml")
    End Function

    Private Shared Function FindEntry(ByVal doc As XDocument, ByVal name As String) As XElement
        If doc.Root Is Nothing Then Return Nothing
        ' Only the first Object element with that name is returned.
        Return doc.Root.Elements("Object").FirstOrDefault(Function(e) CStr(e.Attribute("name")) = name)
    End Function

#Region "XML form of a value"
    Private Shared Sub WriteValue(ByVal el As XElement, ByVal value As Object)
        ' Nothing and DBNull are both stored as null="true" with no type, and ReadValue returns
        ' Nothing for both, so a DBNull comes back as Nothing.
        If value Is Nothing OrElse TypeOf value Is DBNull Then
            el.SetAttributeValue("null", "true")
            Return
        End If
        Dim t As Type = value.GetType
        ' Every non-null element carries its own type, the items of arrays, lists and dictionaries
        ' included, so a list of Object restores each item with its own type.
        el.SetAttributeValue("type", GetTypeName(t))
        If TypeOf value Is String Then
            el.Value = CStr(value)
        ElseIf t.IsEnum Then
            ' An enum is stored as its underlying number, not its member name: an Integer-based
            ' value 3 is written "3". Renaming members keeps old files readable; renumbering does
            ' not.
            el.Value = Convert.ToString(Convert.ChangeType(value, [Enum].GetUnderlyingType(t), inv), inv)
        ElseIf TypeOf value Is Date Then
            ' The round-trip format keeps the ticks and the Kind, which ReadValue restores with
            ' RoundtripKind.
            el.Value = CDate(value).ToString("o", inv)
        ElseIf TypeOf value Is TimeSpan Then
            el.Value = CType(value, TimeSpan).ToString("c", inv)
        ElseIf TypeOf value Is Guid Then
            el.Value = value.ToString
        ElseIf TypeOf value Is Double Then
            ' "R" writes enough digits for the Double or Single to parse back to the same value.
            el.Value = CDbl(value).ToString("R", inv)
        ElseIf TypeOf value Is Single Then
            el.Value = CSng(value).ToString("R", inv)
        ElseIf t.IsPrimitive OrElse TypeOf value Is Decimal Then
            el.Value = Convert.ToString(value, inv)
        ElseIf TypeOf value Is Array Then
            For Each item As Object In CType(value, Array)
                Dim itemEl As New XElement("Item")
                WriteValue(itemEl, item)
                el.Add(itemEl)
            Next
        ElseIf TypeOf value Is IDictionary Then
            For Each kv As DictionaryEntry In CType(value, IDictionary)
                Dim keyEl As New XElement("Key")
                WriteValue(keyEl, kv.Key)
                Dim valueEl As New XElement("Value")
                WriteValue(valueEl, kv.Value)
                el.Add(New XElement("Entry", keyEl, valueEl))
            Next
        ElseIf TypeOf value Is IList Then
            For Each item As Object In CType(value, IList)
                Dim itemEl As New XElement("Item")
                WriteValue(itemEl, item)
                el.Add(itemEl)
            Next
        Else
            ' Any other type is written field by field, public or private, recursing into each
            ' field's value.
            For Each fi As FieldInfo In GetFields(t)
                Dim fieldEl As New XElement("Field", New XAttribute("name", fi.Name))
                WriteValue(fieldEl, fi.GetValue(value))
                el.Add(fieldEl)
            Next
        End If
    End Sub

    Private Shared Function ReadValue(ByVal el As XElement) As Object
        ' The null attribute is tested only for its presence; its text is not checked.
        If el.Attribute("null") IsNot Nothing Then Return Nothing
        Dim t As Type = ResolveType(CStr(el.Attribute("type")))
        Dim text As String = el.Value
        If t Is GetType(String) Then
            Return text
        ElseIf t.IsEnum Then
            Return [Enum].ToObject(t, Convert.ChangeType(text, [Enum].GetUnderlyingType(t), inv))
        ElseIf t Is GetType(Date) Then
            ' RoundtripKind brings back the Utc or Local Kind written by the "o" format.
            Return Date.Parse(text, inv, DateTimeStyles.RoundtripKind)
        ElseIf t Is GetType(TimeSpan) Then
            Return TimeSpan.ParseExact(text, "c", inv)
        ElseIf t Is GetType(Guid) Then
            Return New Guid(text)
        ElseIf t.IsPrimitive OrElse t Is GetType(Decimal) Then
            Return Convert.ChangeType(text, t, inv)
        ElseIf t.IsArray Then
            Dim items As List(Of XElement) = el.Elements("Item").ToList
            ' The array is sized from the number of Item elements, and each item is rebuilt
            ' through its own type attribute.
            Dim arr As Array = Array.CreateInstance(t.GetElementType, items.Count)
            For i As Integer = 0 To items.Count - 1
                arr.SetValue(ReadValue(items(i)), i)
            Next
            Return arr
        ElseIf GetType(IDictionary).IsAssignableFrom(t) Then
            ' The True flag allows a non-public parameterless constructor. Entries are added one
            ' by one, so a duplicate key in the file makes Add throw, and Read reports it.
            Dim dict As IDictionary = CType(Activator.CreateInstance(t, True), IDictionary)
            For Each entry As XElement In el.Elements("Entry")
                dict.Add(ReadValue(entry.Element("Key")), ReadValue(entry.Element("Value")))
            Next
            Return dict
        ElseIf GetType(IList).IsAssignableFrom(t) Then
            Dim lst As IList = CType(Activator.CreateInstance(t, True), IList)
            For Each item As XElement In el.Elements("Item")
                lst.Add(ReadValue(item))
            Next
            Return lst
        Else
            Dim obj As Object
            ' Value types and classes with any parameterless constructor are built through it.
            ' Other classes are created without running a constructor, so fields absent from the
            ' file stay at zero or Nothing.
            If t.IsValueType OrElse t.GetConstructor(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Type.EmptyTypes, Nothing) IsNot Nothing Then
                obj = Activator.CreateInstance(t, True)
            Else
                obj = FormatterServices.GetUninitializedObject(t)
            End If
            ' A structure is filled through a ValueType reference: passed as Object it would be
            ' copied and the copy filled.
            Dim box As ValueType = TryCast(obj, ValueType)
            Dim fields As List(Of FieldInfo) = GetFields(t)
            For Each fieldEl As XElement In el.Elements("Field")
                Dim fieldName As String = CStr(fieldEl.Attribute("name"))
                ' Fields are matched by name only; the file's order does not matter.
                Dim fi As FieldInfo = fields.FirstOrDefault(Function(f) f.Name = fieldName)
                ' A field that the type no longer has is skipped; new fields keep their default.
                If fi Is Nothing Then Continue For
                If box IsNot Nothing Then
                    fi.SetValue(box, ReadValue(fieldEl))
                Else
                    fi.SetValue(obj, ReadValue(fieldEl))
                End If
            Next
            ' The filled boxed copy is returned, not the original obj reference.
            If box IsNot Nothing Then Return box
            Return obj
        End If
    End Function

    ''' <summary>The instance fields of a type and its base types, delegates (events) left out.</summary>
    Private Shared Function GetFields(ByVal t As Type) As List(Of FieldInfo)
        Dim result As New List(Of FieldInfo)
        Dim current As Type = t
        ' Walks from the type up through its base types, most derived first, and stops before
        ' Object or ValueType.
        While current IsNot Nothing AndAlso current IsNot GetType(Object) AndAlso current IsNot GetType(ValueType)
            For Each fi As FieldInfo In current.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                ' NonSerialized fields and delegate fields, such as event backing fields, are
                ' neither written nor restored.
                If fi.IsNotSerialized OrElse GetType([Delegate]).IsAssignableFrom(fi.FieldType) Then Continue For
                ' When a base type declares a field with the same name as a derived one, only the
                ' derived field is kept.
                If result.Exists(Function(f) f.Name = fi.Name) Then Continue For
                result.Add(fi)
            Next
            current = current.BaseType
        End While
        Return result
    End Function

    Private Shared Function GetTypeName(ByVal t As Type) As String
        ' Types of the core library are written by full name alone, which Type.GetType resolves.
        ' Other types get the assembly's simple name without a version, so a rebuilt assembly
        ' still matches.
        If t.Assembly Is GetType(Object).Assembly Then Return t.FullName
        Return t.FullName & ", " & t.Assembly.GetName.Name
    End Function

    Private Shared Function ResolveType(ByVal typeName As String) As Type
        Dim t As Type = Type.GetType(typeName, False)
        If t IsNot Nothing Then Return t
        ' Assemblies loaded from elsewhere than the probing path (a test host, a plug-in).
        Dim fullName As String = typeName
        Dim asmName As String = Nothing
        ' A generic name carries commas inside its brackets, so the split is made at the first
        ' comma after the last "]": "A`1[[B, C]], D" gives type "A`1[[B, C]]" and assembly "D".
        Dim sep As Integer = If(typeName.Contains("]"), typeName.IndexOf(","c, typeName.LastIndexOf("]"c)), typeName.IndexOf(","c))
        If sep > 0 Then
            fullName = typeName.Substring(0, sep).Trim
            asmName = typeName.Substring(sep + 1).Trim
        End If
        ' Searches the loaded assemblies, comparing simple names case-insensitively when one was
        ' given, and searching every assembly otherwise.
        For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies
            If asmName IsNot Nothing AndAlso Not String.Equals(asm.GetName.Name, asmName, StringComparison.OrdinalIgnoreCase) Then Continue For
            t = asm.GetType(fullName, False)
            If t IsNot Nothing Then Return t
        Next
        ' Read turns this into a ConfigurationErrorsException for the key.
        Throw New TypeLoadException("Type inconnu: " & typeName)
    End Function
#End Region

End Class
