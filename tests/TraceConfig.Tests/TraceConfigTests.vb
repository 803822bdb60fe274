Imports System.Reflection
Imports System.Xml
Imports C1.Win.C1List

''' <summary>
''' The three jobs of the trace set-up tool, each through its own screen: switching a program's
''' tracing in its .exe.config, setting trace levels per module, and watching the live trace.
''' </summary>
Public Class TraceConfigTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temporary folder, unique by GUID, so the .exe.config files one test
    ''' writes never show up in another test's folder.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "traceconfig-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The current directory and the global trace file name belong to the whole process; several
    ''' tests change them, so Dispose puts both back for the tests that follow.
    ''' </summary>
    Private ReadOnly savedDir As String = Directory.GetCurrentDirectory()
    Private ReadOnly savedTraceFile As String = defs.gTraceFileName

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Put back before the folder is deleted, since several tests make dir the current
        ' directory.
        Directory.SetCurrentDirectory(savedDir)
        defs.gTraceFileName = savedTraceFile
        ' Runs after every test whether or not it wrote the file; File.Delete does nothing when
        ' the file is absent.
        File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ModuleList.xml"))
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Lets the form show what it receives, until text appears or seconds have passed.</summary>
    Private Shared Sub Pump(ByVal box As RichTextBox, ByVal text As String, ByVal seconds As Integer)
        ' Pumps the UI thread's messages so the form can show what it receives; it returns when
        ' the text appears or the time runs out, and leaves the verdict to the caller's
        ' assertions.
        Dim limit As Date = Now.AddSeconds(seconds)
        While Not box.Text.Contains(text) AndAlso Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function Switch(ByVal configFile As String, ByVal name As String) As String
        Dim doc As New XmlDocument
        doc.Load(configFile)
        ' The XPath picks the value attribute of the add element named name under switches, so
        ' Switch(config, "traceLevel") returns the level as written, for example "2".
        Return doc.SelectSingleNode("//switches/add[@name='" & name & "']/@value").Value
    End Function

    <Fact>
    Public Sub ActivationWritesTheProgramSwitchesAndTheProgramTracesAtThatLevel()
        Dim config As String = Path.Combine(dir, "detail.exe.config")
        Dim log As String = Path.Combine(dir, "trace.log")
        TracedProgram.WriteConfig(config, "0", 4, log)
        ' The screen works on the .exe.config files of the current directory: with only
        ' detail.exe.config here, the detail choice is checked and the caisse choice is disabled.
        Directory.SetCurrentDirectory(dir)

        Using f As New frmTraceActivation
            f.Show()
            Assert.True(TracedProgram.Ctl(Of RadioButton)(f, "rbDetail").Checked)
            Assert.False(TracedProgram.Ctl(Of RadioButton)(f, "rbCaisse").Enabled)
            TracedProgram.Ctl(Of CheckBox)(f, "chkActive").Checked = True
            TracedProgram.Ctl(Of TextBox)(f, "txtLevel").Text = "2"
            TracedProgram.Ctl(Of Button)(f, "btOK").PerformClick()
        End Using

        ' A checked box is written as "-1", and no config is created for a program whose file was
        ' not there.
        Assert.Equal("-1", Switch(config, "enable"))
        Assert.Equal("2", Switch(config, "traceLevel"))
        Assert.False(File.Exists("caisse.exe.config"))
        ' The trace runs under the new config in its own domain: at level 2, Warning (2) reaches
        ' the log and Info (3) does not.
        TracedProgram.Trace(config, Tuple.Create("avertissement", TraceLevel.Warning), Tuple.Create("information", TraceLevel.Info))
        Dim text As String = File.ReadAllText(log)
        Assert.Contains("avertissement", text)
        Assert.DoesNotContain("information", text)
    End Sub

    <Fact>
    Public Sub AnEmptyLevelKeepsTheProgramsLevelAndTheSwitchIsStillWritten()
        Dim config As String = Path.Combine(dir, "detail.exe.config")
        TracedProgram.WriteConfig(config, "0", 4)
        Directory.SetCurrentDirectory(dir)

        Using f As New frmTraceActivation
            f.Show()
            TracedProgram.Ctl(Of CheckBox)(f, "chkActive").Checked = True
            ' With the level left empty, enable is still switched on, but traceLevel keeps the 4
            ' that WriteConfig put there.
            TracedProgram.Ctl(Of TextBox)(f, "txtLevel").Text = ""
            TracedProgram.Ctl(Of Button)(f, "btOK").PerformClick()
        End Using

        Assert.Equal("-1", Switch(config, "enable"))
        Assert.Equal("4", Switch(config, "traceLevel"))
    End Sub

    <Fact>
    Public Sub ImportSettingsGoToEveryImportVariantFound()
        ' Two variants of the import program with names in different case; the screen checks the
        ' import choice and writes both.
        For Each name As String In {"import.exe.config", "Import_150_50.exe.config"}
            TracedProgram.WriteConfig(Path.Combine(dir, name), "0", 4)
        Next
        Directory.SetCurrentDirectory(dir)

        Using f As New frmTraceActivation
            f.Show()
            Assert.True(TracedProgram.Ctl(Of RadioButton)(f, "rbImport").Checked)
            TracedProgram.Ctl(Of CheckBox)(f, "chkActive").Checked = True
            TracedProgram.Ctl(Of TextBox)(f, "txtLevel").Text = "3"
            TracedProgram.Ctl(Of Button)(f, "btOK").PerformClick()
        End Using

        For Each name As String In {"import.exe.config", "Import_150_50.exe.config"}
            Assert.Equal("-1", Switch(name, "enable"))
            Assert.Equal("3", Switch(name, "traceLevel"))
        Next
        ' Only files already present are updated; a variant with no config file gets none.
        Assert.False(File.Exists("import_50_20.exe.config"))
    End Sub

    <Fact>
    Public Sub LevelsSetPerModuleAreSavedAndReadBackByTheToolAndByThePrograms()
        ' Every module starts at level 0; the tool splits each full name into a project
        ' (Syvoza.Caisse) and a module (frmCaisse2).
        Dim moduleList As New Hashtable From {{"Syvoza.Caisse.frmCaisse2", 0}, {"Syvoza.Caisse.cCaisseBackup", 0}, {"Syvoza.Admin.frmPostes", 0}}
        Syvoza.slConfigMgr.ConfigurationManager.Write("ModuleList", moduleList)
        ' Module levels are saved to this file, and LevelOf below reads the same file.
        defs.gTraceFileName = Path.Combine(dir, "TraceConfig.xml")

        Using f As New frmTraceCfg
            f.Show()
            Dim lstProj As C1List = TracedProgram.Ctl(Of C1List)(f, "lstProj")
            Dim lstMod As C1List = TracedProgram.Ctl(Of C1List)(f, "lstMod")
            lstProj.SelectedIndex = lstProj.Find("Syvoza.Caisse", MatchCompareEnum.Equal, True, 0, 0)
            lstMod.SelectedIndex = lstMod.Find("frmCaisse2", MatchCompareEnum.Equal, True, 0, 0)
            ' OnDoubleClick is protected on Control, so reflection calls it to act as a
            ' double-click on the selected module; the second form shows that this takes
            ' frmCaisse2 from 0 to 4.
            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lstMod, {EventArgs.Empty})
            TracedProgram.Ctl(Of Button)(f, "btSave").PerformClick()
        End Using

        ' A fresh form reads back what was saved: the project shows 1 in its second column, and
        ' the module that was not clicked stays at 0.
        Using f As New frmTraceCfg
            f.Show()
            Dim lstProj As C1List = TracedProgram.Ctl(Of C1List)(f, "lstProj")
            Dim lstMod As C1List = TracedProgram.Ctl(Of C1List)(f, "lstMod")
            Dim caisse As Integer = lstProj.Find("Syvoza.Caisse", MatchCompareEnum.Equal, True, 0, 0)
            Assert.Equal("1", lstProj.GetItemText(caisse, 1))
            lstProj.SelectedIndex = caisse
            Assert.Equal("4", lstMod.GetItemText(lstMod.Find("frmCaisse2", MatchCompareEnum.Equal, True, 0, 0), 1))
            Assert.Equal("0", lstMod.GetItemText(lstMod.Find("cCaisseBackup", MatchCompareEnum.Equal, True, 0, 0), 1))
        End Using

        Dim config As String = Path.Combine(dir, "caisse.exe.config")
        ' A program at level 1 (Error): frmCaisse2 comes out Verbose from its saved 4, and
        ' cCaisseBackup, saved at 0, comes out Error, the config's level.
        TracedProgram.WriteConfig(config, "1", 1)
        Assert.Equal(TraceLevel.Verbose, TracedProgram.LevelOf(config, defs.gTraceFileName, "Syvoza.Caisse.frmCaisse2"))
        Assert.Equal(TraceLevel.Error, TracedProgram.LevelOf(config, defs.gTraceFileName, "Syvoza.Caisse.cCaisseBackup"))
    End Sub

    <Fact>
    Public Sub F5RebuildsTheModuleListFromTheProjectListOfTheSetupFolder()
        ' As installed: the program's folder is the current one, ProjectList.txt is in ..\Setup.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        ' Resolved against the current directory set just above, so it points at the Setup folder
        ' beside the program's folder.
        Dim setupCopy As String = Path.GetFullPath(Path.Combine("..", "Setup", "ModuleList.xml"))
        Try
            ' Not in a Using block: GenerateModuleList disposes the form itself, as the next
            ' assertion checks.
            Dim f As New frmTraceCfg
            f.Show()
            f.GenerateModuleList()
            Assert.True(f.IsDisposed)

            Dim moduleList As Hashtable = CType(Syvoza.slConfigMgr.ConfigurationManager.Read("ModuleList"), Hashtable)
            Assert.True(moduleList.ContainsKey("Syvoza.Caisse.frmCaisse2"))
            Assert.Equal(0, CInt(moduleList("Syvoza.Caisse.frmCaisse2")))
            Assert.True(File.Exists(setupCopy))
        Finally
            ' This copy lies outside the test's folder, so Dispose would not remove it.
            File.Delete(setupCopy)
        End Try
    End Sub

    <Fact>
    Public Sub LiveViewShowsWhatAProgramTracesWhenItsConfigNamesTheSender()
        Dim config As String = Path.Combine(dir, "caisse.exe.config")
        ' The live listener is added to the config; at level 3, Info lines are sent and Verbose
        ' lines are not.
        TracedProgram.WriteConfig(config, "1", 3, liveTrace:=True)

        Dim f As New frmListener
        Try
            f.Show()
            Dim rtbTrace As RichTextBox = TracedProgram.Ctl(Of RichTextBox)(f, "rtbTrace")
            ' The lines come from this test's process, which is not one of the suite's programs:
            ' the view leaves them out until its filter is off.
            TracedProgram.Trace(config, Tuple.Create("autre programme", TraceLevel.Info))
            ' Waits the full second, since the filtered line is expected never to arrive; the
            ' empty box then confirms it was left out.
            Pump(rtbTrace, "autre programme", 1)
            Assert.Equal("", rtbTrace.Text)

            ' filterProcess is private, so reflection turns it off.
            GetType(frmListener).GetField("filterProcess", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, False)
            TracedProgram.Trace(config, Tuple.Create("Ouverture de la caisse", TraceLevel.Info), Tuple.Create("detail verbeux", TraceLevel.Verbose), Tuple.Create("Fin", TraceLevel.Error))
            ' Fin is traced last, so once it shows, the earlier lines have had their chance to
            ' arrive; each shown line ends with a line feed.
            Pump(rtbTrace, "Fin", 10)
            Assert.Contains("Ouverture de la caisse" & vbLf, rtbTrace.Text)
            Assert.DoesNotContain("detail verbeux", rtbTrace.Text)
        Finally
            f.Close()
        End Try
    End Sub

End Class
