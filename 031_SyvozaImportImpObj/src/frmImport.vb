Imports System.IO

''' <summary>
''' The importer's window: the categories or the tills (all till files, or those chosen in the
''' list), a preview, a full or partial import, the progress and the report of messages.
''' </summary>
Public Class frmImport

    ''' <summary>
    ''' The control of the latest preview or import. Prepare sets it from the radio buttons: the
    ''' category control when categories are checked, otherwise the till control.
    ''' </summary>
    Private current As cBaseImport

    ''' <summary>
    ''' The file list shows bare names, and Prepare rebuilds the full names under caisseDir. An
    ''' import control left Nothing gets no handlers, and its radio button is disabled.
    ''' </summary>
    Private Sub frmImport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = defs.windowsTitle
        lblDirs.Text = String.Format("Catégories : {0}\categ.dat    Caisses : {1}", defs.rootDir, defs.caisseDir)
        For Each f As String In cBaseImportCaisse.TillFiles(defs.caisseDir)
            lstFiles.Items.Add(cTools.SubstringAfter(f, "\"))
        Next
        chkCheckData.Checked = importMgr.checkDataOnDisplay
        ' Both controls report to the same handlers, so the bars and report work for whichever one
        ' runs.
        For Each ctl As cBaseImport In New cBaseImport() {defs.categClass, defs.caisseClass}
            If ctl Is Nothing Then Continue For
            AddHandler ctl.AddWarning, AddressOf OnAddWarning
            AddHandler ctl.StepProgress, AddressOf OnStepProgress
            AddHandler ctl.RaiseException, AddressOf OnRaiseException
            AddHandler ctl.InitFileProgress, AddressOf OnInitFileProgress
            AddHandler ctl.InitGeneralProgress, AddressOf OnInitGeneralProgress
            AddHandler ctl.SelectFile, AddressOf OnSelectFile
            AddHandler ctl.ProcessingEnded, AddressOf OnProcessingEnded
        Next
        rbCaisse.Enabled = defs.caisseClass IsNot Nothing
        rbCateg.Enabled = defs.categClass IsNot Nothing
    End Sub

    ''' <summary>The control of the chosen data, with the window's settings handed to the run.</summary>
    Private Function Prepare() As cBaseImport
        ' Every setting is copied into importMgr before each run. stopNow is cleared so that an
        ' earlier Stop does not end the new run at once.
        importMgr.isPartial = chkPartial.Checked
        importMgr.checkDataOnDisplay = chkCheckData.Checked
        importMgr.stopNow = False
        importMgr.selectedFiles.Clear()
        ' With no files selected, selectedFiles stays empty, and the till import then reads every
        ' sc*.?? file of the folder.
        For Each name As String In lstFiles.SelectedItems
            importMgr.selectedFiles.Add(defs.caisseDir & "\" & name)
        Next
        txtWarnings.Clear()
        pbFile.Value = 0 : pbGeneral.Value = 0
        If rbCateg.Checked Then current = defs.categClass Else current = defs.caisseClass
        SetRunning(True)
        Return current
    End Function

    Private Sub btPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btPreview.Click
        Dim ctl As cBaseImport = Prepare()
        Try
            ' The two-argument overload is the overridable one, so the control itself picks the
            ' list or the grid.
            ctl.Display(lsvResult, fgResult)
        Finally
            ' Finally enables the buttons again, even when the preview throws.
            SetRunning(False)
        End Try
    End Sub

    Private Sub btImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btImport.Click
        ' The question comes before Prepare, so answering No changes no setting.
        If SyvozaMessage.Show(If(chkPartial.Checked, "Lancer l'import partiel ?", "Lancer l'import complet ?"), Me.Text, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        Dim ctl As cBaseImport = Prepare()
        Try
            ctl.Import()
        Finally
            SetRunning(False)
        End Try
    End Sub

    Private Sub btStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btStop.Click
        ' Stop only sets the flag, and the import loops end when they see it. The click is only
        ' handled because OnStepProgress runs Application.DoEvents.
        importMgr.stopNow = True
    End Sub

    Private Sub btOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOptions.Click
        Using frm As New frmOptions
            If frm.ShowDialog(Me) = DialogResult.OK Then
                importOptMgr.LoadOptions()
                ' The folders are read again from the saved options for the next run.
                commonFunc.InitializeDirectories()
            End If
        End Using
    End Sub

    Private Sub btClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClose.Click
        ' The flag is set first, so a loop still running ends as well.
        importMgr.stopNow = True
        Close()
    End Sub

    Private Sub tmRefresh_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmRefresh.Tick
        ' The timer only raises the flag; the import controls read it to decide when to repaint
        ' their preview.
        importMgr.refreshDisplay = True
    End Sub

    ''' <summary>
    ''' Stop is enabled only while a run is going; the other buttons only while none is.
    ''' </summary>
    Private Sub SetRunning(ByVal running As Boolean)
        btPreview.Enabled = Not running
        btImport.Enabled = Not running
        btOptions.Enabled = Not running
        btStop.Enabled = running
        Cursor = If(running, Cursors.WaitCursor, Cursors.Default)
    End Sub

#Region "Reports of the import controls"
    Private Sub OnAddWarning(ByVal message As String, ByVal level As warningLevelEnum)
        txtWarnings.AppendText(message & vbCrLf)
    End Sub

    Private Sub OnStepProgress(ByVal count As Integer)
        ' Both values are capped because a ProgressBar rejects a Value above its Maximum. For
        ' example, Maximum 100, Value 98 and count 5 give 100.
        pbFile.Value = Math.Min(pbFile.Maximum, pbFile.Value + count)
        pbGeneral.Value = Math.Min(pbGeneral.Maximum, pbGeneral.Value + count)
        ' The import runs on the window's thread: the window is kept alive (Stop button).
        Application.DoEvents()
    End Sub

    Private Sub OnRaiseException(ByVal ex As Exception)
        txtWarnings.AppendText("Erreur : " & ex.Message & vbCrLf)
    End Sub

    Private Sub OnInitFileProgress(ByVal count As Integer)
        ' A maximum of at least 1 keeps the bar valid for an empty file, where count is 0.
        pbFile.Maximum = Math.Max(1, count) : pbFile.Value = 0
    End Sub

    Private Sub OnInitGeneralProgress(ByVal count As Integer)
        pbGeneral.Maximum = Math.Max(1, count) : pbGeneral.Value = 0
    End Sub

    Private Sub OnSelectFile(ByVal fileName As String)
        ' The category import sends Nothing, so the label shows the single categ.dat file.
        lblFile.Text = If(fileName, defs.rootDir & "\categ.dat")
    End Sub

    Private Sub OnProcessingEnded()
        ' This runs once the control has ended its preview or import.
        lblFile.Text = "Terminé"
    End Sub
#End Region

End Class
