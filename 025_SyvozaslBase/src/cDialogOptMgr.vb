' Keeps per-dialog settings in memory, keyed by control or form name: window state, position and
' size, plus named string options. LoadOptions fills this table from the "DialogOptions"
' configuration entry and SaveOptions writes it back. Each dialog is turned into one
' underscore-separated string by DialogOptionsToString and parsed back by StringToDialogOptions.
' In between, forms call SaveDlgState and LoadDlgState for geometry, and the SetOption/GetOption
' overloads for check boxes, integer lists and plain strings, all sharing the dlgs table. Options
' read before LoadOptions only return their defaults.
Imports Syvoza.slConfigMgr
Imports Syvoza.slTools
Public Class cDialogOptMgr
    ''' <summary>
    ''' Integer geometry of one dialog, where Width and Height are -1 for forms that cannot be
    ''' resized, and OtherOptions maps option names to string values.
    ''' </summary>
    Private Class cDialogOptions
        Public Property WinState As Integer
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public ReadOnly Property OtherOptions As New Hashtable
    End Class
    ''' <summary>
    ''' Maps a dialog name to its cDialogOptions, so dialogs with the same Name share one entry.
    ''' </summary>
    Private dlgs As Hashtable = New Hashtable()
    ''' <summary>
    ''' True on OS version 6.2 or later, and drives the 5-pixel size correction applied in both
    ''' SaveDlgState and LoadDlgState.
    ''' </summary>
    Private isW8 As Boolean = (System.Environment.OSVersion.Version.Major > 6) OrElse ((System.Environment.OSVersion.Version.Major = 6) AndAlso (System.Environment.OSVersion.Version.Minor >= 2))
    Public Sub LoadOptions()
        Dim lstOptions As New Hashtable
        lstOptions = ConfigurationManager.Read("DialogOptions")
        If lstOptions IsNot Nothing Then
            Dim k As String
            For Each kv As DictionaryEntry In lstOptions
                k = kv.Key
                ' Entries already in memory are kept, so stored values never overwrite settings
                ' made before this call.
                If Not dlgs.Contains(k) Then
                    dlgs.Add(k, StringToDialogOptions(kv.Value))
                End If
            Next
        End If
        ' Besides reading options, this normalizes the global visual style: Custom is replaced by
        ' Office2007Blue before being copied to gVisualStyle.
        If MyPoste.GlobalVisualStyle = C1.Win.C1Ribbon.VisualStyle.Custom Then _
            MyPoste.GlobalVisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        gVisualStyle = MyPoste.GlobalVisualStyle
        gDialogsBackColor = Utils.GetBackColor
    End Sub
    Public Sub SaveOptions()
        Dim lstOptions As New Hashtable
        ' Rebuilds the whole stored entry from memory, so dialogs that were loaded but never
        ' touched are written back unchanged.
        For Each kv As DictionaryEntry In dlgs
            Dim dlgCfg As cDialogOptions = kv.Value
            lstOptions.Add(kv.Key, DialogOptionsToString(dlgCfg))
        Next
        ConfigurationManager.Write("DialogOptions", lstOptions)
    End Sub
    '==================================================================================
    '== OBJ / CHK / VALUE
    '==================================================================================
    Public Overloads Sub SetOption(dlg As Control, optionName As String, OptionValue As String)
        Dim dlgCfg As cDialogOptions
        ' Creates the dialog entry on first use, and the lookup below then finds either the new
        ' entry or the existing one.
        If Not dlgs.Contains(dlg.Name) Then
            dlgCfg = New cDialogOptions
            dlgs.Add(dlg.Name, dlgCfg)
        End If
        dlgCfg = dlgs.Item(dlg.Name)
        If dlgCfg.OtherOptions.Contains(optionName) Then
            dlgCfg.OtherOptions.Item(optionName) = OptionValue
        Else
            dlgCfg.OtherOptions.Add(optionName, OptionValue)
        End If
    End Sub
    Public Function GetOption(dlg As Control, optionName As String, defaultValue As String) As String
        ' With no dialog the result is an empty string, not defaultValue.
        If dlg Is Nothing Then Return ""
        If dlgs.Contains(dlg.Name) Then
            Dim dlgCfg As cDialogOptions = dlgs.Item(dlg.Name)
            If dlgCfg.OtherOptions Is Nothing Then Return defaultValue
            If dlgCfg.OtherOptions.Contains(optionName) Then Return dlgCfg.OtherOptions.Item(optionName)
        End If
        Return defaultValue
    End Function
    '==================================================================================
    '== OBJ / CHK
    '==================================================================================
    Public Overloads Sub SetOption(dlg As Control, chkB As CheckBox)
        SetOption(dlg, chkB.Name, chkB.Checked.ToString)
    End Sub
    Public Sub GetOption(dlg As Control, chkB As CheckBox, defaultValue As Boolean)
        ' Stored values are those written by Checked.ToString, "True" or "False", which CBool
        ' converts back.
        If chkB IsNot Nothing Then _
           chkB.Checked = If(dlg Is Nothing, defaultValue, CBool(GetOption(dlg, chkB.Name, defaultValue.ToString)))
    End Sub
    '==================================================================================
    '== OBJ / LST
    '==================================================================================
    Public Overloads Sub SetOption(dlg As Control, optionName As String, lst As List(Of Integer))

        ' Stores the list as one comma-separated string built by cStringSeparator, which
        ' GetLstOption reads back.
        Using ss As New cStringSeparator(",")
            ss.AddElements(lst)
            SetOption(dlg, optionName, ss.Build)
        End Using

    End Sub
    Public Function GetLstOption(dlg As Control, optionName As String) As List(Of Integer)
        Dim strList As String = GetOption(dlg, optionName, "")
        Dim lst As New List(Of Integer)
        ' An unset option gives an empty list.
        If Len(strList) = 0 Then Return lst
        Dim lstSeparated() As String = strList.Split({","c})
        For Each s As String In lstSeparated
            ' Each piece is converted implicitly to Integer, so "3,7,12" gives 3, 7 and 12.
            lst.Add(s)
        Next
        Return lst
    End Function

    Public Sub SaveDlgState(dlg As Form)
        Dim dlgCfg As cDialogOptions
        If dlgs.Contains(dlg.Name) Then
            dlgCfg = dlgs.Item(dlg.Name)
        Else
            dlgCfg = New cDialogOptions
            dlgs.Add(dlg.Name, dlgCfg)
        End If
        ' WinState, Left and Top are stored even when the form is maximized, but LoadDlgState then
        ' ignores them and only maximizes.
        dlgCfg.WinState = dlg.WindowState
        dlgCfg.Left = dlg.Left
        dlgCfg.Top = dlg.Top
        ' Only resizable forms keep a size; others store -1 so that LoadDlgState keeps the
        ' designed size.
        If dlg.FormBorderStyle = FormBorderStyle.Sizable OrElse dlg.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
            ' The 5 pixels removed here are added back at the end of LoadDlgState, so a save and
            ' load round trip keeps the same size.
            dlgCfg.Width = dlg.Width - If(isW8, 5, 0)
            dlgCfg.Height = dlg.Height - If(isW8, 5, 0)
        Else
            dlgCfg.Width = -1
            dlgCfg.Height = -1
        End If
    End Sub

    Public Sub LoadDlgState(dlg As Form)
        If dlgs.Contains(dlg.Name) Then
            Dim dlgEmplacementCorrect As Boolean = False
            Dim dlgCfg As cDialogOptions = dlgs.Item(dlg.Name)
            If dlgCfg.WinState = FormWindowState.Maximized Then
                dlg.WindowState = FormWindowState.Maximized
            Else
                If dlg.FormBorderStyle = FormBorderStyle.Sizable OrElse dlg.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
                    ' The saved rectangle is accepted only if it overlaps some screen's working
                    ' area by more than 50 pixels in both directions. For example, Left 1900, Top
                    ' 100 and 800x600 on a single 1920x1040 working area overlap only 20 pixels in
                    ' width, so the form keeps its default place.
                    For Each s In Screen.AllScreens
                        Dim rt As Rectangle = Rectangle.Intersect(New Rectangle(dlgCfg.Left, dlgCfg.Top, dlgCfg.Width, dlgCfg.Height), s.WorkingArea)
                        If (Not rt.IsEmpty) AndAlso rt.Width > 50 AndAlso rt.Height > 50 Then
                            dlgEmplacementCorrect = True
                            Exit For
                        End If
                    Next
                Else
                    For Each s In Screen.AllScreens
                        ' Non-resizable forms stored -1 as their size, so this test uses the
                        ' form's current size instead.
                        Dim rt As Rectangle = Rectangle.Intersect(New Rectangle(dlgCfg.Left, dlgCfg.Top, dlg.Width, dlg.Height), s.WorkingArea)
                        If Not rt.IsEmpty AndAlso rt.Width > 50 AndAlso rt.Height > 50 Then
                            dlgEmplacementCorrect = True
                            Exit For
                        End If
                    Next
                End If
                If dlgEmplacementCorrect Then
                    dlg.Location = New Point(dlgCfg.Left, dlgCfg.Top)
                    If dlg.FormBorderStyle = FormBorderStyle.Sizable OrElse dlg.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
                        dlg.Size = New Size(dlgCfg.Width, dlgCfg.Height)
                    End If
                    dlg.WindowState = dlgCfg.WinState
                End If
            End If
        End If
        ' Runs whether or not a saved state was found, growing the form by 5 pixels in each
        ' direction on these OS versions.
        If isW8 Then
            dlg.Size = New Size(dlg.Width + 5, dlg.Height + 5)
        End If
    End Sub
    Private Shared Function DialogOptionsToString(dlgOpt As cDialogOptions) As String
        ' Layout is WinState_Left_Top_Width_Height followed by key_value pairs, e.g.
        ' "0_100_50_800_600_chkA_True". In keys and values "%" is written as "%25" and "_" as
        ' "%5F", so reading splits on the separators only.
        Dim res As String = dlgOpt.WinState & "_" & dlgOpt.Left & "_" & dlgOpt.Top & "_" & dlgOpt.Width & "_" & dlgOpt.Height
        If dlgOpt.OtherOptions IsNot Nothing Then
            For Each kv As DictionaryEntry In dlgOpt.OtherOptions
                ' Escaping replaces "%" first, so the "%" introduced by "%5F" is not escaped a
                ' second time.
                res &= "_" & Replace(Replace(kv.Key, "%", "%25"), "_", "%5F") & "_" & Replace(Replace(kv.Value, "%", "%25"), "_", "%5F")
            Next
        End If
        Return res
    End Function

    Private Shared Function StringToDialogOptions(value As String) As cDialogOptions
        Dim res As New cDialogOptions
        ' A value with fewer than five fields makes the indexing below throw, and fields 0 to 4
        ' are converted implicitly to Integer.
        Dim lstElem() As String = value.Split(New Char() {"_"c})
        res.WinState = lstElem(0)
        res.Left = lstElem(1)
        res.Top = lstElem(2)
        res.Width = lstElem(3)
        res.Height = lstElem(4)
        If lstElem.Length > 5 Then
            ' Pairs are read two at a time, with the key at i and the value at i+1.
            For i As Integer = 5 To lstElem.Length - 1 Step 2
                ' Decoding runs in reverse order of encoding, "%5F" before "%25". The literal text
                ' "%5F" is stored as "%255F", and decoding "%25" first would turn it into "%5F"
                ' and then into "_".
                res.OtherOptions.Add(Replace(Replace(lstElem(i), "%5F", "_"), "%25", "%"), Replace(Replace(lstElem(i + 1), "%5F", "_"), "%25", "%"))
            Next
        End If
        Return res
    End Function
End Class
