' Manages one-letter date shortcuts, each mapping a key to a description and a start and end date,
' looked up without regard to case in a sorted list. Initialize loads user shortcuts from the
' configuration entry "DateShortcuts", then adds the built-in defaults, whose dates are empty and
' which are never saved. SaveShortcuts writes the non-default ones back. The tooltip text is
' rebuilt only by Initialize, InitDefaultShortcuts and SaveShortcuts, so additions and deletions
' show in ToolTipString only after one of those calls.
Imports System.Text

Public Class cDateShortcutMgr
    Private Class cDateShortcut
        Public key As String ' String because Sortedlist dont't compare char (bug)
        Public desc As String
        Public startDate As String
        Public endDate As String
        Public isDefault As Boolean
    End Class
    ''' <summary>
    ''' Keys are the lowercased one-character string of the shortcut key; the sorted order drives
    ''' the tooltip and ShortcutStringList.
    ''' </summary>
    Private shortcutList As Collections.SortedList = New Collections.SortedList
    Private ttString As New StringBuilder
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stored entries go in with Add, which throws on a duplicate key, so this expects an empty
    ''' list. Defaults come afterwards, so a stored shortcut on a default letter keeps that letter.
    ''' </summary>
    Public Sub Initialize()
        Dim lst As New Collections.Hashtable
        lst = CType(Syvoza.slConfigMgr.ConfigurationManager.Read("DateShortcuts"), Collections.Hashtable)
        If lst IsNot Nothing Then
            For Each entry As DictionaryEntry In lst
                Dim keyEntry As String
                keyEntry = CStr(entry.Key).ToLower
                shortcutList.Add(keyEntry, StringToShortcut(CStr(entry.Value)))
            Next
        End If
        AddDefaultShortcuts()
        BuildToolTipString()
    End Sub

    Public Sub InitDefaultShortcuts()
        AddDefaultShortcuts()
        BuildToolTipString()
    End Sub
    Public Sub SaveShortcuts()
        Dim lst As New Collections.Hashtable
        For Each entry As DictionaryEntry In shortcutList
            Dim value As cDateShortcut
            value = CType(entry.Value, cDateShortcut)
            ' Defaults are skipped; the saved string repeats the key at position 0 for
            ' StringToShortcut.
            If Not value.isDefault Then lst.Add(entry.Key, ShortcutToString(value))
        Next
        Syvoza.slConfigMgr.ConfigurationManager.Write("DateShortcuts", lst)
        BuildToolTipString()
    End Sub

    Public Function IsValid(ByVal key As Char) As Boolean
        If Not shortcutList.Contains(key.ToString.ToLower) Then Return False
        Return True
    End Function
    Private Shared Function ShortcutToString(ByVal ds As cDateShortcut) As String
        Return ds.key & "_" & ds.startDate & "_" & ds.endDate & "_" & ds.desc
    End Function
    ''' <summary>
    ''' Reads the layout written by ShortcutToString at fixed offsets: key at 0, a ten-character
    ''' start date at 2, a ten-character end date at 13, and the description from 24 (1 + 1 + 10 + 1
    ''' + 10 + 1). A value shorter than 24 characters throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Shared Function StringToShortcut(ByVal value As String) As cDateShortcut
        Return New cDateShortcut() With {.key = value(0).ToString().ToLower(), _
                                         .startDate = value.Substring(2, 10), _
                                         .endDate = value.Substring(13, 10), _
                                         .isDefault = False, _
                                         .desc = value.Substring(24)}
    End Function
    Public Function GetShortcutFullDesc(ByVal key As Char) As String
        If Not shortcutList.Contains(key.ToString.ToLower) Then Return Nothing
        Dim value As cDateShortcut = CType(shortcutList(key.ToString.ToLower), cDateShortcut)
        ' Unknown keys give Nothing; the resource format receives the line break as argument 0,
        ' then the description, start and end.
        Return String.Format(My.Resources._10DateDeDébut20DateDeFin3, vbCrLf, value.desc, value.startDate, value.endDate)
    End Function
    Public Function IsDefault(ByVal key As Char) As Boolean
        If Not shortcutList.Contains(key.ToString.ToLower) Then Return False
        Return CType(shortcutList(key.ToString.ToLower), cDateShortcut).isDefault
    End Function

    'GetStartDate and GetEndDate are IHM only
    Public Function GetStartDate(ByVal key As Char) As Date
        ' Unknown keys and defaults return Nothing, which is the default Date value, because
        ' default shortcuts hold empty date strings; other values go through Date.Parse with the
        ' current culture.
        If Not shortcutList.Contains(key.ToString.ToLower) Then Return Nothing
        Dim value As cDateShortcut = CType(shortcutList(key.ToString.ToLower), cDateShortcut)
        If value.isDefault Then Return Nothing
        Return Date.Parse(value.startDate)
    End Function
    Public Function GetEndDate(ByVal key As Char) As Date
        If Not shortcutList.Contains(key.ToString.ToLower) Then Return Nothing
        Dim value As cDateShortcut = CType(shortcutList(key.ToString.ToLower), cDateShortcut)
        If value.isDefault Then Return Nothing
        Return Date.Parse(value.endDate)
    End Function

    Public ReadOnly Property ToolTipString() As String
        Get
            Return ttString.ToString()
        End Get
    End Property
    Private Sub BuildToolTipString()
        ' Setting Length to 0 empties the builder before rebuilding; defaults get a "* " prefix
        ' and others two spaces, so the descriptions line up.
        ttString.Length = 0
        ttString.AppendLine(My.Resources.TitleRaccourcisDisponibles)
        For Each key As String In shortcutList.Keys
            Dim value As cDateShortcut = CType(shortcutList(key), cDateShortcut)
            If value.isDefault Then ttString.Append("* ") Else ttString.Append("  ")
            ttString.AppendLine(value.key & ": " & value.desc)
        Next
    End Sub

    'Shortcuts are identified by a key (first char): 
    Public Function AddShortcut(ByVal key As Char, ByVal desc As String, ByVal fromDate As String, ByVal toDate As String) As Boolean
        Return AddShortcut(key, desc, fromDate, toDate, False)
    End Function
    ''' <summary>
    ''' Returns False and changes nothing when the key exists. Dates are stored as given, but after
    ''' saving they are read back at fixed offsets, so each must be ten characters.
    ''' </summary>
    Public Function AddShortcut(ByVal key As Char, ByVal desc As String, ByVal fromDate As String, ByVal toDate As String, ByVal isDefault As Boolean) As Boolean
        Dim dateShortcut As New cDateShortcut
        If Not shortcutList.Contains(key.ToString.ToLower) Then
            dateShortcut.key = key.ToString.ToLower
            dateShortcut.desc = desc
            dateShortcut.isDefault = isDefault
            dateShortcut.startDate = fromDate
            dateShortcut.endDate = toDate
            shortcutList.Add(key.ToString.ToLower, dateShortcut)
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub DeleteShortcut(ByVal key As Char)
        ' Removing a missing key does nothing; defaults can be removed too and come back with
        ' InitDefaultShortcuts.
        shortcutList.Remove(key.ToString.ToLower)
    End Sub

    'default shortcuts are set locked by code and can''t be overrided (except by initializing them again)
    Private Sub AddDefaultShortcuts()
        ' Each call is skipped for a letter already in the list, so running this again only
        ' restores the missing defaults.
        AddShortcut("a"c, My.Resources.TxtDatesAnneeEnCours, "", "", True)
        AddShortcut("m"c, My.Resources.TxtDatesMoisEnCours, "", "", True)
        AddShortcut("s"c, My.Resources.TxtDatesSemaineEnCours, "", "", True)
        AddShortcut("j"c, My.Resources.TxtDatesAujourdHui, "", "", True)
    End Sub

    Public ReadOnly Property ShortcutStringList() As String
        Get
            Dim res As StringBuilder = New StringBuilder
            ' Keys come out in sorted order; with only the defaults this gives "ajms".
            For Each key As String In shortcutList.Keys
                res.Append(key)
            Next
            Return res.ToString()
        End Get
    End Property
End Class
