Imports Syvoza.slConnect

''' <summary>Admin's jobs through its own screens and commands, against the SQL Server stand-in.</summary>
Public Class AdminJobsTests

    ''' <summary>
    ''' Builds a new database through Admin's Création command from the shipped scripts, then checks
    ''' that the session stays connected, that the version read back is 533, and that a table and a
    ''' procedure from the scripts exist.
    ''' </summary>
    <Fact>
    Public Sub CreateDatabase_FromShippedScripts_IsAtVersion533()
        ' The name is "AdminCreate" plus the first 8 hex digits of a new GUID (19 characters in
        ' all), so each run gets a database no earlier run used.
        Dim name As String = "AdminCreate" & Guid.NewGuid.ToString("N").Substring(0, 8)
        CreateDatabaseThroughAdmin(name)

        Assert.True(defs.gTxMgr.isConnected)
        Assert.Equal(533, Syvoza.slCommun.Utils.DBVersion)
        ' COUNT(*) comes back boxed from Scalar; exactly one object of that name must exist.
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM sys.objects WHERE name = 'Article'")))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM sys.objects WHERE name = 'OptimizeDatabase'")))
    End Sub

    ''' <summary>
    ''' Creates a database, puts a marker row in it, then runs the creation again and answers
    ''' Annuler to the overwrite warning; finding the marker afterwards shows the first database was
    ''' left as it was.
    ''' </summary>
    <Fact>
    Public Sub CreateDatabase_ExistingOneAndCancelAnswered_IsKept()
        Dim name As String = "AdminKeep" & Guid.NewGuid.ToString("N").Substring(0, 8)
        CreateDatabaseThroughAdmin(name)
        ' Scalar binds its arguments in order as @p0 and @p1; this row is what the final assertion
        ' looks for.
        Scalar("INSERT INTO Devises (nom, taux) VALUES (@p0, @p1)", "Franc suisse", 1.05D)
        ' "Annuler" is clicked on the warning that the existing database will be destroyed.
        Dim answer As New Timer With {.Interval = 200}
        ' The warning is modal and blocks the second creation call, but a Windows Forms timer
        ' still ticks inside the modal message loop, so every 200 ms it clicks btCancel on any
        ' open frmSyvozaMessage.
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Name = "frmSyvozaMessage").ToList()
                                        ' Find searches nested controls; indexing (0) throws if
                                        ' the dialog has no btCancel, which ends the test with an
                                        ' error.
                                        CType(f.Controls.Find("btCancel", True)(0), Button).PerformClick()
                                    Next
                                End Sub
        answer.Start()
        Try
            CreateDatabaseThroughAdmin(name)
        Finally
            ' Dispose also stops the timer, so it cannot click a message box that a later test
            ' opens.
            answer.Dispose()
        End Try

        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Devises WHERE nom = @p0", "Franc suisse")))
    End Sub

    ''' <summary>
    ''' Saves the workstation screen without changes on the shared database; its defaults must
    ''' produce a DEMO_CAISSE store of type 2, a DEMO_DETAIL workstation with no store, and a server
    ''' login named DEMO_DETAIL.
    ''' </summary>
    <Fact>
    Public Sub Postes_DemoStoreAndStation_AreSavedWithTheirLogins()
        EnsureSharedDatabase()
        Using frm As New Syvoza.Admin.frmPostes
            ' The images message that saving shows is closed and ignored through the expected
            ' text; any other message fails the test.
            RunModal(frm, Function() frm.ShowDialog(), Sub() CallPrivate(frm, "SaveData"),
                     "Si vous utilisez des images")
        End Using

        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM FournMag WHERE raison_sociale = 'DEMO_CAISSE' AND type = 2")))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Poste WHERE description = 'DEMO_DETAIL' AND idMag IS NULL")))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM sys.server_principals WHERE name = 'DEMO_DETAIL'")))
    End Sub

    <Fact>
    Public Sub Postes_SecondStore_IsRefusedOnTheDemoLicence()
        ' No store yet: the screen adds the demo store with its till, unsaved, as on a first start.
        EnsureSharedDatabase(fresh:=True)
        ' Set inside the dialog action, which runs before RunModal returns, so it holds the count
        ' taken while the screen was open.
        Dim stores As Integer
        Using frm As New Syvoza.Admin.frmPostes
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' Should the licence let a second store through, its name is given when asked.
                         Dim answer As New Timer With {.Interval = 200}
                         ' Only reached if the add is not refused: it types MAGASIN_SUD so the
                         ' dialog cannot block the test.
                         AddHandler answer.Tick, Sub()
                                                     For Each f As Form In Application.OpenForms.OfType(Of Syvoza.slTools.frmEnterName)().ToList()
                                                         f.Controls.Find("tbName", True)(0).Text = "MAGASIN_SUD"
                                                         CType(f.Controls.Find("btOK", True)(0), Button).PerformClick()
                                                     Next
                                                 End Sub
                         answer.Start()
                         Try
                             ' PerformClick runs the add handler at once; the licence message it
                             ' shows is closed by RunModal and tolerated through the expected text
                             ' below.
                             CType(frm.Controls.Find("btAddMag", True)(0), Button).PerformClick()
                         Finally
                             answer.Dispose()
                         End Try
                         ' dvMag is a non-public instance property, so it is read through
                         ' reflection; the view's Count gives the number of stores the screen
                         ' holds, saved or not.
                         Dim dvMag As Object = frm.GetType().GetProperty("dvMag", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm)
                         stores = CType(dvMag, C1.Data.C1DataView).Count
                     End Sub,
                     "La licence que vous avez vous permet d'avoir au maximum 1 poste")
        End Using

        ' Only the demo store remains, so the second one was refused.
        Assert.Equal(1, stores)
    End Sub

    <Fact>
    Public Sub Postes_NewStoreRenamedBeforeOk_GetsItsStock()
        ' No store yet: the demo store is added unsaved, then renamed before OK.
        EnsureSharedDatabase(fresh:=True)
        ' The Finally runs even when an assertion fails, so the database after this test never has
        ' the renamed store.
        Try
            Using frm As New Syvoza.Admin.frmPostes
                RunModal(frm, Function() frm.ShowDialog(),
                         Sub()
                             Dim answer As New Timer With {.Interval = 200}
                             AddHandler answer.Tick, Sub()
                                                         For Each f As Form In Application.OpenForms.OfType(Of Syvoza.slTools.frmEnterName)().ToList()
                                                             f.Controls.Find("tbName", True)(0).Text = "BOUTIQUE"
                                                             CType(f.Controls.Find("btOK", True)(0), Button).PerformClick()
                                                         Next
                                                     End Sub
                             answer.Start()
                             Try
                                 Dim fg = CType(frm.Controls.Find("fgResult", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
                                 ' Rows below Fixed are data rows; the DEMO_CAISSE row is made
                                 ' current so the rename applies to it.
                                 For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                                     If CStr(fg(r, Syvoza.Admin.frmPostes.coldef.nomMag)) = "DEMO_CAISSE" Then fg.Row = r
                                 Next
                                 ' The rename asks for a name in frmEnterName, which the timer
                                 ' above fills with BOUTIQUE.
                                 CType(frm.Controls.Find("btRename2", True)(0), Button).PerformClick()
                             Finally
                                 answer.Dispose()
                             End Try
                             ' Saving after the rename is what has to give the store its stock
                             ' rows.
                             CallPrivate(frm, "SaveData")
                         End Sub,
                         "Si vous utilisez des images")
            End Using

            Dim idMag As Integer = CInt(Scalar("SELECT id FROM FournMag WHERE raison_sociale = 'BOUTIQUE' AND type = 2"))
            ' One stock row per article is expected for the new store; for example, with 40
            ' articles, StockMag must hold 40 rows for that idMag.
            Assert.Equal(CInt(Scalar("SELECT COUNT(*) FROM Article")), CInt(Scalar("SELECT COUNT(*) FROM StockMag WHERE idMag = @p0", idMag)))
        Finally
            ' The later tests expect the demo store: they get a database without a store again.
            EnsureSharedDatabase(fresh:=True)
        End Try
    End Sub

    <Fact>
    Public Sub Options_Saved_AreReadBackFromTheDatabase()
        EnsureSharedDatabase()
        Using frm As New Syvoza.Admin.frmOptions
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' Typed straight into the text box; SaveData then writes it without going
                         ' through OK.
                         CType(frm.Controls.Find("tbCompany", True)(0), Control).Text = "Boutique Test"
                         CallPrivate(frm, "SaveData")
                     End Sub)
        End Using

        ' Read back through the options reader, which must find the name under miscStr1.
        Assert.Equal("Boutique Test", Syvoza.slCommun.cMiscOpt.GetOption(Syvoza.slCommun.cMiscOpt.MiscOpt.miscStr1))
    End Sub
    <Fact>
    Public Sub Options_SingleVatRateTyped_IsSavedAsTheFirstRateKeepingTheIds()
        EnsureSharedDatabase()
        Using frm As New Syvoza.Admin.frmOptions
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' Picks the single-rate mode before typing the rate.
                         CType(frm.Controls.Find("rbTVAUnique", True)(0), RadioButton).Checked = True
                         ' Written with a decimal comma because UseDatabase set the French
                         ' culture.
                         frm.Controls.Find("tbTxTva", True)(0).Text = "0,21"
                         CType(frm.Controls.Find("btOK", True)(0), Button).PerformClick()
                     End Sub)
        End Using

        ' The typed 0,21 is stored as 21 in the first rate row.
        Assert.Equal(21D, CDec(Scalar("SELECT tva FROM TVA WHERE id = 1")))
        ' Ids 1 to 5 all remain, so the single rate replaced the first row's value without
        ' deleting or renumbering the others.
        Assert.Equal(5, CInt(Scalar("SELECT COUNT(*) FROM TVA WHERE id BETWEEN 1 AND 5")))
    End Sub

    <Fact>
    Public Sub Options_CurrencyNameAlreadyListed_IsAskedAgainAndNotAdded()
        EnsureSharedDatabase()
        ' Leaves Dollar US as the only currency, so the name typed below is surely a duplicate.
        Scalar("DELETE FROM Devises")
        Scalar("INSERT INTO Devises (nom, taux) VALUES (@p0, @p1)", "Dollar US", 1.1D)
        Dim refused As String = Nothing
        Using frm As New Syvoza.Admin.frmOptions
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' The name is typed as the list shows it; should it pass, a rate is typed too.
                         Dim answer As New Timer With {.Interval = 200}
                         ' Handles each dialog by what it shows: a name dialog with an error text
                         ' is recorded and cancelled, a blank one gets the duplicate name, and a
                         ' number dialog gets a rate.
                         AddHandler answer.Tick, Sub()
                                                     For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                                                         If TypeOf f Is Syvoza.slTools.frmEnterName AndAlso f.Controls.Find("lblError", True)(0).Text <> "" Then
                                                             refused = f.Controls.Find("lblError", True)(0).Text
                                                             CType(f.Controls.Find("btCancel", True)(0), Button).PerformClick()
                                                         ElseIf TypeOf f Is Syvoza.slTools.frmEnterName Then
                                                             f.Controls.Find("tbName", True)(0).Text = "Dollar US"
                                                             CType(f.Controls.Find("btOK", True)(0), Button).PerformClick()
                                                         ElseIf TypeOf f Is Syvoza.slTools.frmEnterNumber Then
                                                             ' Reached only if the duplicate name passed; the
                                                             ' rate keeps that path from hanging so the count
                                                             ' assertion can report it.
                                                             f.Controls.Find("tbNumber", True)(0).Text = "1,25"
                                                             CType(f.Controls.Find("btOK", True)(0), Button).PerformClick()
                                                         End If
                                                     Next
                                                 End Sub
                         answer.Start()
                         Try
                             ' Button.PerformClick does nothing unless the button can be selected,
                             ' which needs its tab page shown, so that page is selected first.
                             CType(frm.Controls.Find("dtOptions", True)(0), TabControl).SelectedTab = CType(frm.Controls.Find("dtpCaisses2", True)(0), TabPage)
                             CType(frm.Controls.Find("btAddDevise", True)(0), Button).PerformClick()
                         Finally
                             answer.Dispose()
                         End Try
                         ' OK saves the options; a duplicate added by mistake would then reach the
                         ' table.
                         CType(frm.Controls.Find("btOK", True)(0), Button).PerformClick()
                     End Sub)
        End Using

        ' The name dialog must have shown this exact refusal.
        Assert.Equal("Ce nom existe déjà", refused)
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Devises WHERE nom = @p0", "Dollar US")))
    End Sub

    <Fact>
    Public Sub Options_ClosingDateSetByTheBackOffice_IsShown()
        EnsureSharedDatabase()
        ' Without this row, ClotureMgr.Init sets the closing date again.
        Scalar("DELETE FROM Version WHERE nom = 'DateCloture'")
        ' The back office sets the end of the exercise at its start, whatever the culture it runs in.
        System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        ' Init runs under the invariant culture set just above.
        Syvoza.Detail.dtStat.ClotureMgr.Init()
        ' Calling UseDatabase again restores the French culture Admin runs under before the
        ' options screen reads the date.
        EnsureSharedDatabase()
        Dim shown As Object = Nothing
        Using frm As New Syvoza.Admin.frmOptions
            ' The date box's value is taken while the screen is open; it is converted only after
            ' the dialog closes.
            RunModal(frm, Function() frm.ShowDialog(), Sub() shown = CType(frm.Controls.Find("deDateCloture", True)(0), C1.Win.C1Input.C1DateEdit).Value)
        End Using

        ' The expected closing date is 31 December of the current year.
        Assert.Equal(New Date(Today.Year, 12, 31), CDate(shown))
    End Sub

    <Fact>
    Public Sub UpdateDatabase_AtVersion533_HasNothingToDo()
        EnsureSharedDatabase()
        Using frm As New Syvoza.Admin.frmDBUpdate
            Dim steps As String = Nothing
            Dim canUpdate As Boolean = True
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' Both are read before RunModal closes the dialog.
                         steps = frm.Controls.Find("lblSteps", True)(0).Text
                         canUpdate = frm.Controls.Find("btUpdate", True)(0).Enabled
                     End Sub)
            ' A database already at version 533 must offer no step and keep the update button
            ' disabled.
            Assert.StartsWith("Aucune mise à jour", steps)
            Assert.False(canUpdate)
        End Using
    End Sub

    <Fact>
    Public Sub AccessRights_Saved_AreStoredPerLevel()
        EnsureSharedDatabase()
        Using frm As New Syvoza.Admin.frmAccess
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' Passwords for levels 2 to 4 only; level 1 is left untouched.
                         frm.Controls.Find("tbPass2", True)(0).Text = "mag2"
                         frm.Controls.Find("tbPass3", True)(0).Text = "mag3"
                         frm.Controls.Find("tbPass4", True)(0).Text = "mag4"
                         CallPrivate(frm, "SaveData")
                     End Sub)
        End Using

        ' Each level has its own row in Access, keyed by [level].
        Assert.Equal("mag3", CStr(Scalar("SELECT [password] FROM Access WHERE [level] = 3")))
        ' Level 1 keeps "Admin", so saving does not overwrite a level whose box was not changed.
        Assert.Equal("Admin", CStr(Scalar("SELECT [password] FROM Access WHERE [level] = 1")))
    End Sub
    <Fact>
    Public Sub Licence_AnyKey_IsRefusedAndNothingIsStored()
        EnsureSharedDatabase()
        Dim info As String = Nothing
        Using frm As New Syvoza.Admin.frmOptions
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' Any made-up key is expected to be rejected.
                         frm.Controls.Find("tbLicense", True)(0).Text = "ABCD-EFGH-1234-5678"
                         ' Validation is invoked directly instead of through a button, and the
                         ' answer is read from lblLicInfo.
                         CallPrivate(frm, "ValidateLicense")
                         info = frm.Controls.Find("lblLicInfo", True)(0).Text
                     End Sub)
        End Using

        Assert.StartsWith("La licence entrée est incorrecte", info)
        ' A rejected key leaves no license option in the database, and the licence manager stays
        ' in demo mode.
        Assert.Null(Syvoza.slCommun.cMiscOpt.GetOption("license"))
        Assert.True(Syvoza.Admin.defs.licenseMgr.IsDemo)
    End Sub

    ' The demo workstations, made by Gestion des postes → OK as a new user does; the back office's id.
    Private Function DemoDetailPoste() As Integer
        ' Makes sure the demo workstations exist and returns the id of DEMO_DETAIL, the back
        ' office.
        EnsureSharedDatabase()
        ' With fewer than two Poste rows the demo workstations are taken as not yet saved, so the
        ' workstation screen is saved first; otherwise it is skipped.
        If CInt(Scalar("SELECT COUNT(*) FROM Poste")) < 2 Then
            Using frm As New Syvoza.Admin.frmPostes
                RunModal(frm, Function() frm.ShowDialog(), Sub() CallPrivate(frm, "SaveData"), "Si vous utilisez des images")
            End Using
        End If
        Return CInt(Scalar("SELECT id FROM Poste WHERE description = 'DEMO_DETAIL'"))
    End Function

    <Fact>
    Public Sub UpdateNotification_OkWithAWorkstationTicked_SetsItsRequiredVersionAndCloses()
        Dim idPoste As Integer = DemoDetailPoste()
        ' Clears the field on every workstation so the last assertion can show that only the
        ' ticked one was set.
        Scalar("UPDATE Poste SET reqVersion = NULL")
        Dim result As DialogResult
        Using frm As New Syvoza.Admin.frmVersion
            result = RunModal(frm, Function() frm.ShowDialog(),
                              Sub()
                                  Dim fg = CType(frm.Controls.Find("fgResult", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
                                  For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                                      ' Ticks the sel column on the row whose id column matches
                                      ' the back office.
                                      If CInt(fg(r, Syvoza.Admin.frmVersion.coldef.id)) = idPoste Then fg(r, Syvoza.Admin.frmVersion.coldef.sel) = True
                                  Next
                                  CType(frm.Controls.Find("btOK", True)(0), Button).PerformClick()
                              End Sub)
        End Using

        Assert.Equal(DialogResult.OK, result)
        ' The ticked workstation gets Admin's short version as its required version, and no other
        ' row is changed.
        Assert.Equal(New Syvoza.Admin.AssemblyInfo().ShortVersion, CStr(Scalar("SELECT reqVersion FROM Poste WHERE id = @p0", idPoste)))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Poste WHERE reqVersion IS NOT NULL AND id <> @p0", idPoste)))
    End Sub

    <Fact>
    Public Sub DetailFilter_EveryBoxOfAWorkstationTicked_SavesOnlyTheStores()
        Dim idPoste As Integer = DemoDetailPoste()
        Using frm As New Syvoza.Admin.frmDetailFilter
            RunModal(frm, Function() frm.ShowDialog(),
                     Sub()
                         ' Every tick box shown beside the workstation's name is ticked.
                         Dim fg = CType(frm.Controls.Find("fgResult", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
                         For r As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
                             ' Column 1 holds the workstation id; rows of other workstations are
                             ' skipped.
                             If CInt(fg(r, 1)) <> idPoste Then Continue For
                             For c As Integer = 1 To fg.Cols.Count - 1
                                 ' Only visible columns are ticked; hidden columns keep their
                                 ' values.
                                 If fg.Cols(c).Visible Then fg(r, c) = True
                             Next
                         Next
                         CType(frm.Controls.Find("btOK", True)(0), Button).PerformClick()
                     End Sub)
        End Using

        ' The workstation ends with one magView row per store (type 2), so every tick counted as a
        ' store.
        Assert.Equal(CInt(Scalar("SELECT COUNT(*) FROM FournMag WHERE type = 2")), CInt(Scalar("SELECT COUNT(*) FROM magView WHERE idPoste = @p0", idPoste)))
        ' No row in magView points at anything other than a store.
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM magView WHERE idMag NOT IN (SELECT id FROM FournMag WHERE type = 2)")))
    End Sub

    <Fact>
    Public Sub StoreSheet_WithResalePrices_KeepsTheResaleTypePicked()
        EnsureSharedDatabase()
        ' A database with no store yet gets the demo store by saving the workstation screen.
        If CInt(Scalar("SELECT COUNT(*) FROM FournMag WHERE type = 2")) = 0 Then
            Using frm As New Syvoza.Admin.frmPostes
                RunModal(frm, Function() frm.ShowDialog(), Sub() CallPrivate(frm, "SaveData"), "Si vous utilisez des images")
            End Using
        End If
        ' MIN(id) picks the first store; the same id opens both screens below.
        Dim idMag As Integer = CInt(Scalar("SELECT MIN(id) FROM FournMag WHERE type = 2"))
        Dim options As Syvoza.slCommun.cGlobalOptions = Syvoza.slCommun.defs.gGlobalOptions
        ' The setting is global, so it is restored in the Finally whatever happens.
        Dim wasOn As Boolean = options.CanUsePR
        options.CanUsePR = True
        ' As at a start with the feature on: the resale price formulas are loaded.
        Syvoza.slCommun.defs.gPrixReventeMgr.LoadData()
        Try
            Using frm As New Syvoza.Admin.frmMag
                RunModal(frm, Function() frm.ShowDialog(idMag),
                         Sub()
                             Dim cb As ComboBox = CType(frm.Controls.Find("cbTypeRetro", True)(0), ComboBox)
                             ' Picks the last resale type in the list, which must be
                             ' PrixReventeExpediteur5.
                             cb.SelectedIndex = cb.Items.Count - 1
                             CType(frm.Controls.Find("btOK", True)(0), Button).PerformClick()
                         End Sub)
            End Using
            Dim shown As Syvoza.slBase.TypeRetro
            ' Reopening the sheet shows whether the pick was saved and is read back from the
            ' database.
            Using frm As New Syvoza.Admin.frmMag
                RunModal(frm, Function() frm.ShowDialog(idMag), Sub() shown = CType(frm.Controls.Find("UcModeRetrocession1", True)(0), Syvoza.slCommun.ucModeRetrocession).SelectedTypeRetro)
            End Using

            Assert.Equal(Syvoza.slBase.TypeRetro.PrixReventeExpediteur5, shown)
            ' The database stores the same choice as its numeric value in codeRevente.
            Assert.Equal(CInt(Syvoza.slBase.TypeRetro.PrixReventeExpediteur5), CInt(Scalar("SELECT codeRevente FROM FournMag WHERE id = @p0", idMag)))
        Finally
            options.CanUsePR = wasOn
        End Try
    End Sub
End Class
