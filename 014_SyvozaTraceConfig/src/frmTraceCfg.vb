' Lets the user switch tracing on or off per module, with modules grouped by project and shown in
' two lists. Loading builds projectList from the "ModuleList" configuration entry, keyed by
' project, where each value is a sorted map of module name to trace level. Saved levels are then
' overlaid from the trace file, and the project list's second column counts modules with a saved
' entry. The projectModuleList field is shared by nearly every method as the current project's
' map, so each method reassigns it before use. Saving writes only the nonzero levels back to the
' trace file.
Imports Syvoza.slTools
Imports Syvoza.slConfigMgr

Public Class frmTraceCfg

    Dim projectList As New Collections.SortedList
    Dim projectModuleList As Collections.SortedList

    ''' <summary>
    ''' One serialized trace entry, holding a full "project.module" name and its level.
    ''' </summary>
    Public Class cLine
        Public className As String
        Public value As Integer
    End Class

    Private Sub frmTraceConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadData()
    End Sub

    ''' <summary>
    ''' LoadLists must run before LoadTraceConfig, because saved levels are only applied to modules
    ''' already in projectList and counts are only added to project rows that already exist.
    ''' </summary>
    Private Sub LoadData()
        LoadLists()
        LoadTraceConfig()
        lstProj.SelectedIndex = 0
        RefreshModuleList()
    End Sub

    Private Sub LoadLists()
        Dim pos, displayWidth0, displayWidth1 As Integer
        Dim projectName, moduleName, className As String

        Dim moduleList As Hashtable = Nothing
        ' Column widths are captured here and put back after the rows are added, so filling the
        ' list leaves them as they were.
        displayWidth0 = lstProj.Splits(0).DisplayColumns(0).Width
        displayWidth1 = lstProj.Splits(0).DisplayColumns(1).Width
        Try
            moduleList = CType(slConfigMgr.ConfigurationManager.Read("ModuleList"), Hashtable)
        Catch ex As Exception
        End Try
        If Not moduleList Is Nothing Then
            For Each className In moduleList.Keys
                ' The split is at the last dot, so "A.B.C" gives project "A.B" and module "C".
                ' Names with no dot are skipped.
                pos = className.LastIndexOf(".")
                If pos <> -1 Then
                    projectName = className.Substring(0, pos)
                    moduleName = className.Substring(pos + 1)
                    If projectList.Contains(projectName) Then
                        projectModuleList = CType(projectList(projectName), Collections.SortedList)
                    Else
                        projectModuleList = New Collections.SortedList
                        projectList.Add(projectName, projectModuleList)
                    End If
                    ' Hashtable keys are unique, so the same project and module pair cannot be
                    ' added twice. Every module starts at level 0.
                    projectModuleList.Add(moduleName, 0)
                End If
            Next
            moduleList.Clear()
        End If

        For Each projectName In projectList.Keys
            ' The row is filled as name;count, starting each project's active-module count at 0.
            lstProj.AddItem(projectName & ";0")
        Next

        lstProj.Splits(0).DisplayColumns(0).Width = displayWidth0
        lstProj.Splits(0).DisplayColumns(1).Width = displayWidth1

    End Sub

    Private Sub RefreshModuleList()
        Dim displayWidth0, displayWidth1 As Integer
        Dim projectName, moduleName As String

        ' Fills the module list from the map of the selected project and leaves projectModuleList
        ' pointing at that map, which ChangeModuleTraceLevel relies on. If the project is not
        ' found, the field becomes Nothing and the list is emptied.
        projectName = lstProj.SelectedText
        displayWidth0 = lstMod.Splits(0).DisplayColumns(0).Width
        displayWidth1 = lstMod.Splits(0).DisplayColumns(1).Width
        If projectList.Contains(projectName) Then
            projectModuleList = CType(projectList(projectName), Collections.SortedList)
            If Not projectModuleList Is Nothing Then
                lstMod.Caption = projectName
                lstMod.ClearItems()
                For Each moduleName In projectModuleList.Keys
                    lstMod.AddItem(moduleName & ";" & CInt(projectModuleList(moduleName)))
                Next
                lstMod.Refresh()
            Else
                lstMod.Caption = ""
                lstMod.ClearItems()
            End If
        Else
            projectModuleList = Nothing
            lstMod.Caption = ""
            lstMod.ClearItems()
        End If
        lstMod.Splits(0).DisplayColumns(0).Width = displayWidth0
        lstMod.Splits(0).DisplayColumns(1).Width = displayWidth1
    End Sub

    Private Sub ChangeProjectModuleCount(ByVal projectName As String, ByVal increment As Boolean)
        Dim projectPos As Integer
        Dim moduleCount As Integer

        ' Looks for an exact match on the project name from row 0. Only a non-negative position is
        ' treated as found, and the count shown in column 1 is then adjusted by one.
        projectPos = lstProj.Find(projectName, C1.Win.C1List.MatchCompareEnum.Equal, True, 0, 0)
        If projectPos >= 0 Then
            moduleCount = CInt(lstProj.GetItemText(projectPos, 1))
            If increment Then
                moduleCount += 1
            Else
                moduleCount -= 1
            End If
            lstProj.SetAddItemData(projectPos, 1, CStr(moduleCount))
        End If
    End Sub

    Private Sub ChangeModuleTraceLevel()
        Dim moduleName As String

        moduleName = lstMod.SelectedText
        If Not projectModuleList Is Nothing AndAlso projectModuleList.Contains(moduleName) Then
            ' The toggle is decided by the displayed cell, not the map. A nonzero level goes to 0,
            ' and 0 goes to 4, and the project's count is moved the same way.
            If CInt(lstMod.GetItemText(lstMod.SelectedIndex, 1)) = 0 Then
                lstMod.SetAddItemData(lstMod.SelectedIndex, 1, "4")
                projectModuleList(moduleName) = 4
                ChangeProjectModuleCount(lstProj.SelectedText, True)
            Else
                lstMod.SetAddItemData(lstMod.SelectedIndex, 1, "0")
                projectModuleList(moduleName) = 0
                ChangeProjectModuleCount(lstProj.SelectedText, False)
            End If
            lstProj.Refresh()
            lstMod.Refresh()
        End If
    End Sub

    Private Sub LoadTraceConfig()
        Dim pos, traceLevel As Integer
        Dim projectName, moduleName As String

        Dim traceConfig As New System.Collections.Generic.List(Of cLine)
        ' If loading fails, traceConfig stays the empty list created above, so nothing is applied.
        Try
            traceConfig = CType(cXMLConfig.LoadConfig(defs.gTraceFileName, traceConfig), System.Collections.Generic.List(Of cLine))
        Catch ex As Exception
        End Try
        If traceConfig.Count <> 0 Then
            For Each line As cLine In traceConfig
                pos = line.className.LastIndexOf(".")
                If pos <> -1 Then
                    projectName = line.className.Substring(0, pos)
                    moduleName = line.className.Substring(pos + 1)
                    traceLevel = line.value
                    ' Entries whose project or module is not in the current module list are
                    ' ignored. Each match bumps the project's count once, whatever its level.
                    If projectList.Contains(projectName) Then
                        projectModuleList = CType(projectList(projectName), Collections.SortedList)
                        If projectModuleList.Contains(moduleName) Then
                            projectModuleList(moduleName) = traceLevel
                            ChangeProjectModuleCount(projectName, True)
                        End If
                    End If
                End If
            Next
            lstProj.Refresh()
            traceConfig.Clear()
        End If
    End Sub

    Private Sub SaveTraceConfig()
        Dim projectName, moduleName As String
        Dim traceConfig As New System.Collections.Generic.List(Of cLine)

        traceConfig.Clear()
        ' Keys are rebuilt as "project.module", the same form LoadTraceConfig splits. Because
        ' SortedList enumerates in key order, entries come out sorted by project, then module.
        For Each projectName In projectList.Keys
            projectModuleList = CType(projectList(projectName), Collections.SortedList)
            For Each moduleName In projectModuleList.Keys
                ' Only nonzero levels are written, so a module at 0 simply has no entry in the
                ' file.
                If CInt(projectModuleList(moduleName)) <> 0 Then
                    traceConfig.Add(New cLine With {.className = projectName & "." & moduleName, .value = CInt(projectModuleList(moduleName))})
                End If
            Next
        Next
        cXMLConfig.SaveConfig(defs.gTraceFileName, traceConfig)
        traceConfig.Clear()
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        SaveTraceConfig()
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        Dim key As Integer

        If SyvozaMessage.Show("Confirmez la mise à 0 de toutes les traces", "Trace Config", slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            ' projectModuleList is reused here as the loop variable. Every module in every project
            ' is reset to 0.
            For Each projectModuleList In projectList.Values
                For key = 0 To projectModuleList.Count - 1
                    projectModuleList(CStr(projectModuleList.GetKey(key))) = 0
                Next
            Next
            ' With all levels at 0, the save writes a trace file with no entries, and the form
            ' then closes.
            SaveTraceConfig()
            Me.Close()
        End If
    End Sub

    Private Sub frmTraceCfg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F5 Then
            GenerateModuleList()
        End If
    End Sub

    Private Sub lstProj_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1List.FetchRowStyleEventArgs) Handles lstProj.FetchRowStyle
        ' A project row with at least one active module is drawn in blue.
        If CInt(lstProj.Columns(1).CellValue(e.Row)) > 0 Then
            e.CellStyle.ForeColor = Color.Blue
        End If
    End Sub

    Private Sub lstProj_RowChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProj.RowChange
        RefreshModuleList()
    End Sub

    Private Sub lstMod_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMod.DoubleClick
        ChangeModuleTraceLevel()
    End Sub

    Private Sub lstMod_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1List.FetchRowStyleEventArgs) Handles lstMod.FetchRowStyle
        ' An active module row is drawn in bold blue, using a new font built from the current
        ' font's name and size.
        If CInt(lstMod.Columns(1).CellValue(e.Row)) > 0 Then
            Dim newFont As New Font(e.CellStyle.Font.Name, e.CellStyle.Font.Size, FontStyle.Bold)
            e.CellStyle.Font = newFont
            e.CellStyle.ForeColor = Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the module list from ProjectList.txt, trying the Setup folder first and then the
    ''' current folder. Each field read becomes a key with level 0, so repeated names collapse into
    ''' one. The form closes without reloading, so the new list is only seen the next time the form
    ''' is opened.
    ''' </summary>
    Public Sub GenerateModuleList()
        Dim section As String = Nothing
        Dim moduleList As New Hashtable

        Cursor.Current = Cursors.WaitCursor

        Try
            FileOpen(1, "..\Setup\ProjectList.txt", OpenMode.Input)
        Catch ex As Exception
            Try
                FileOpen(1, "ProjectList.txt", OpenMode.Input)
            Catch ex2 As Exception
                Throw New cTools.SyvozaException("..\Setup\ProjectList.txt  non trouvé", ex2)
            End Try
        End Try

        Try
            ' The loop has no exit condition. It ends when Input throws at end of file, and the
            ' handler closes the file.
            Do
                Input(1, section)

                moduleList(section) = 0
            Loop
        Catch ex As Exception
            FileClose(1)
        End Try

        ConfigurationManager.Write("ModuleList", moduleList)
        moduleList.Clear()
        ' After the configuration is written, ModuleList.xml is copied into the Setup folder
        ' beside ProjectList.txt.
        FileCopy("ModuleList.xml", "..\Setup\ModuleList.xml")

        Cursor.Current = Cursors.Default

        Me.Close()

    End Sub

End Class
