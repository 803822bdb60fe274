Imports Syvoza.slTools
Imports Syvoza.slConnect

''' <summary>Start of an importer program: its options, the database, then its window.</summary>
Public Module MainEntry

    ''' <summary>
    ''' The options are asked for while they are not valid; the database is the one of the
    ''' program's DBConfig.xml, or -S server -d database on the command line (not saved).
    ''' </summary>
    Public Sub MainDLLEntry(ByVal CmdArgs() As String)
        ' Till dates are read as the French program wrote them (day first).
        Dim culture As New Globalization.CultureInfo(Threading.Thread.CurrentThread.CurrentCulture.Name)
        culture.DateTimeFormat = New Globalization.CultureInfo("fr-FR").DateTimeFormat
        Threading.Thread.CurrentThread.CurrentCulture = culture

        importOptMgr.LoadOptions()
        If Not importOptMgr.IsValid Then
            Using frm As New frmOptions
                If frm.ShowDialog() = DialogResult.Cancel Then Exit Sub
            End Using
            importOptMgr.LoadOptions()
        End If
        If Not commonFunc.InitializeDirectories() Then Exit Sub

        slConnect.defs.gDBConfigMgr.LoadOptions()
        Dim args As New List(Of String)(CmdArgs)
        Dim posS As Integer = args.IndexOf("-S"), posD As Integer = args.IndexOf("-d")
        If posS >= 0 AndAlso posD >= 0 AndAlso posS + 1 < args.Count AndAlso posD + 1 < args.Count Then
            slConnect.defs.gDBConfigMgr.saveOptionsToFile = False
            slConnect.defs.gDBConfigMgr.server = args(posS + 1)
            slConnect.defs.gDBConfigMgr.database = args(posD + 1)
        End If
        If Not slConnect.defs.gTxMgr.LoginSa() Then
            SyvozaMessage.Show("Connexion à la base de données impossible.", windowsTitle)
            Exit Sub
        End If

        Application.Run(New frmImport)
    End Sub

End Module
