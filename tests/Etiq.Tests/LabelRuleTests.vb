Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slEtiq

''' <summary>
''' The rules the label jobs rest on: price coding on labels, default labels rebuilt from their
''' templates, .etiq export and import, page layouts in use, and emptying a print list.
''' </summary>
Public Class LabelRuleTests

    ''' <summary>
    ''' Each test gets a new instance, so this runs before every test: the database connection, the
    ''' fr-FR culture the codings are checked under, and the shared page-layout manager that the
    ''' layout tests and label loading read through.
    ''' </summary>
    Public Sub New()
        TestDb.EnsureConnected()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Syvoza.slEtiq.Defs.gEtiqPageMgr = New cEtiqPageManager()
        Syvoza.slEtiq.Defs.gEtiqPageMgr.Load()
    End Sub

    <Fact>
    Public Sub PricesAreCodedAsTheLabelCodingSays()
        ' Expected forms of 12.5 under each coding: endroit gives "001250"; envers gives the same
        ' six digits reversed, "052100"; code maps each digit of the endroit form to the key
        ' letter at that index, so 0, 0, 1, 2, 5, 0 become A, A, B, C, F, A.
        Assert.Equal("001250", Syvoza.slEtiq.Utils.EncodeValue(12.5, codeTypeEnum.endroit, ""))
        Assert.Equal("052100", Syvoza.slEtiq.Utils.EncodeValue(12.5, codeTypeEnum.envers, ""))
        Assert.Equal("AABCFA", Syvoza.slEtiq.Utils.EncodeValue(12.5, codeTypeEnum.code, "ABCDEFGHIJ"))
        ' Here txMarque gets an empty key and gives a three-character form for 2.35.
        Assert.Equal("B35", Syvoza.slEtiq.Utils.EncodeValue(2.35, codeTypeEnum.txMarque, ""))
        ' EncodeValue does not handle PRevente as a coding: it raises SyvozaException instead of
        ' returning a string.
        Assert.Throws(Of Syvoza.slTools.cTools.SyvozaException)(Function() Syvoza.slEtiq.Utils.EncodeValue(1, codeTypeEnum.PRevente, ""))
    End Sub

    <Fact>
    Public Sub DefaultLabelsAreRebuiltFromTheirTemplates()
        Dim mgr As New cEtiqManager(typeEtiqEnum.Aucun)
        ' CreateDefault is called twice. The per-name count of one below shows that a second
        ' rebuild replaces the default labels and does not add copies.
        mgr.CreateDefault()
        mgr.CreateDefault()
        For Each name As String In {"_T14", "_T4", "_FIDEL", "_ARTSPE", "_COLIS"}
            Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM Etiq WHERE nom = '" & name & "'")))
            ' The template name wraps the label name, so "_T14" is read from "__T14__DEFAULT__".
            ' The rebuilt label must carry as many fields as its template.
            Dim template As String = "_" & name & "__DEFAULT__"
            Assert.Equal(CInt(TestDb.Sql("SELECT COUNT(*) FROM EtiqCtrl c INNER JOIN Etiq e ON e.id = c.idEtiq WHERE e.nom = '" & template & "'")),
                         CInt(TestDb.Sql("SELECT COUNT(*) FROM EtiqCtrl c INNER JOIN Etiq e ON e.id = c.idEtiq WHERE e.nom = '" & name & "'")))
        Next
        ' The templates stay out of the editor's list.
        Assert.False(New cEtiqManager(typeEtiqEnum.Aucun).EtiqNameExists("__T14__DEFAULT__"))
    End Sub

    <Fact>
    Public Sub ExportedLabelIsImportedUnderANewNameAndTheSourceDeleted()
        Dim mgr As New cEtiqManager(typeEtiqEnum.Aucun)
        Dim srcName As String = "Src" & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' CopyEtiq returns the new label's id, which LoadEtiq turns into the label object. The
        ' random suffix keeps names unique across runs on the same database.
        Dim src As cEtiq = mgr.LoadEtiq(mgr.CopyEtiq("__COLIS__DEFAULT__", srcName))
        Dim file As String = Path.Combine(Path.GetTempPath(), srcName & ".etiq")
        src.Export(file)

        ' The import goes under another name, because the source still exists under its own.
        ' SaveEtiq then writes it, and only then does it have an id to read back by.
        Dim imported As cEtiq = mgr.ImportEtiq("Imp" & srcName, file)
        mgr.SaveEtiq()
        ' A second manager, of the parcel type, reads the label from the database, so the check
        ' covers what was stored. The parcel type comes back even though the import went through
        ' an Aucun manager.
        Dim back As cEtiq = New cEtiqManager(typeEtiqEnum.colis).LoadEtiq(imported.GetId)
        Assert.Equal(typeEtiqEnum.colis, back.utilisation)
        ' Field options are compared in list order, so the import must keep each field's settings
        ' and the order of the fields.
        Assert.Equal(src.controlList.Cast(Of cEtiqControl).Select(Function(c) c.GetOptions()).ToArray(),
                     back.controlList.Cast(Of cEtiqControl).Select(Function(c) c.GetOptions()).ToArray())
        ' All six fields of the parcel template are parcel database labels or bar codes.
        Assert.Equal(6, back.controlList.OfType(Of cColisDBLabel).Count() + back.controlList.OfType(Of cEtiqBarCode).Count())

        ' Deleting the source label takes its fields with it; the imported copy stays.
        mgr.LoadEtiq(src.GetId)
        ' DeleteEtiq takes no argument and acts on the label last loaded, so the LoadEtiq above
        ' must come first.
        mgr.DeleteEtiq()
        Assert.False(mgr.EtiqNameExists(srcName))
        ' The source's EtiqCtrl rows are deleted with it while the imported label keeps its six,
        ' so the two labels share no field rows.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM EtiqCtrl WHERE idEtiq = " & src.GetId)))
        Assert.Equal(6, CInt(TestDb.Sql("SELECT COUNT(*) FROM EtiqCtrl WHERE idEtiq = " & imported.GetId)))
    End Sub

    <Fact>
    Public Sub NewPageLayoutIsSavedAndAnUnusedOneDeleted()
        Dim pages As cEtiqPageManager = Syvoza.slEtiq.Defs.gEtiqPageMgr
        ' MIN(id) picks one layout of that name, and the next assertion requires some label to use
        ' it.
        Dim used As Integer = CInt(TestDb.Sql("SELECT MIN(id) FROM EtiqFormat WHERE nom = 'Colis (2 x 4)'"))
        Assert.True(pages.CountEtiqUsingFormat(used) > 0)

        ' As the layouts screen does: the list of layouts, a new one with its sizes, then OK.
        Assert.NotEmpty(pages.GetEtiqPageList())
        Dim name As String = "A5 " & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' CreateEtiqPage only makes the object. PreserveEtiqPage stages it in the manager and Save
        ' writes it, so the SELECT below finds the row only after both calls.
        Dim page As cEtiqPage = pages.CreateEtiqPage(name)
        page.etiqWidth = 148 : page.etiqHeight = 105 : page.etiqSpaceWidth = 148 : page.etiqSpaceHeight = 105
        page.nbEtiqCol = 1 : page.nbEtiqRow = 2
        pages.PreserveEtiqPage(page)
        pages.Save()
        Dim created As Integer = CInt(TestDb.Sql("SELECT id FROM EtiqFormat WHERE nom = '" & name & "'"))
        Assert.Equal(2, CInt(TestDb.Sql("SELECT nbRow FROM EtiqFormat WHERE id = " & created)))
        Assert.Equal(0, pages.CountEtiqUsingFormat(created))
        ' A second layout whose name differs only in case is refused with Nothing, so layout names
        ' are compared without regard to case.
        Assert.Null(pages.CreateEtiqPage(name.ToLower()))

        ' DeleteEtiqPage takes the id that GetEtiqPageList lists for that name, and returns True
        ' for a layout no label uses. The row is removed only at Save.
        Assert.True(pages.DeleteEtiqPage(pages.GetEtiqPageList().Cast(Of Syvoza.slTools.ListItem).First(Function(l) l.Value = name).ID))
        pages.Save()
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM EtiqFormat WHERE nom = '" & name & "'")))
    End Sub

    <Fact>
    Public Sub PageLayoutEditedAfterItIsSavedIsUpdatedNotDuplicated()
        ' As the layouts screen does: a new layout, OK, then the same layout edited and OK again.
        Dim pages As cEtiqPageManager = Syvoza.slEtiq.Defs.gEtiqPageMgr
        Dim name As String = "A6 " & Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim page As cEtiqPage = pages.CreateEtiqPage(name)
        page.etiqWidth = 105 : page.etiqHeight = 74 : page.etiqSpaceWidth = 105 : page.etiqSpaceHeight = 74
        page.nbEtiqCol = 2 : page.nbEtiqRow = 4
        pages.PreserveEtiqPage(page)
        pages.Save()
        ' The layout is fetched again by its stored id, as the screen reopens it. The second
        ' PreserveEtiqPage therefore meets an existing layout and must update its row: the count
        ' stays 1 and nbRow goes from 4 to 3.
        page = pages.GetEtiqPage(CInt(TestDb.Sql("SELECT id FROM EtiqFormat WHERE nom = '" & name & "'")))
        page.nbEtiqRow = 3
        pages.PreserveEtiqPage(page)
        pages.Save()
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM EtiqFormat WHERE nom = '" & name & "'")))
        Assert.Equal(3, CInt(TestDb.Sql("SELECT nbRow FROM EtiqFormat WHERE nom = '" & name & "'")))
    End Sub

    <Fact>
    Public Sub PrintListIsEmptiedForThisWorkstationOnlyWhenAsked()
        Dim idMag As Integer = TestDb.AddFournMag("Boutique Sud", 2)
        Dim idMod As Integer = CInt(TestDb.Sql("INSERT INTO Model (nom, PV) VALUES ('Veste', 80); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idArt As Long = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod) VALUES ({0}); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod)))
        Dim mine As Integer = CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail A'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim other As Integer = CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail B'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        ' Only the first workstation gets a view of the shop. The other still adds to the shop's
        ' list while it is MyPoste, and its row is kept under its own workstation.
        TestDb.Sql(String.Format("INSERT INTO magView (idPoste, idMag) VALUES ({0}, {1})", mine, idMag))
        Syvoza.slBase.defs.MyPoste = New cPoste(other)
        Syvoza.slEtiq.Utils.AddEtiqToPrint(idMag, New Dictionary(Of Long, Integer) From {{idArt, 1}})
        Syvoza.slBase.defs.MyPoste = New cPoste(mine)
        ' The shop selector is created after MyPoste points to this workstation.
        Syvoza.slCommun.defs.gMagSelector = New cMagSel
        Syvoza.slEtiq.Utils.AddEtiqToPrint(idMag, New Dictionary(Of Long, Integer) From {{idArt, 2}})

        ' "Only this workstation" ticked: the other workstation's labels stay.
        Using answer As New Timer With {.Interval = 50}
            ' DeleteEtiqList shows frmDelEtiqConfirm modally and blocks. This timer's Tick still
            ' runs on the UI thread through the dialog's message loop; once the form is visible,
            ' the handler ticks the option and clicks bt1Ref.
            AddHandler answer.Tick, Sub()
                                        Dim f = Application.OpenForms.OfType(Of frmDelEtiqConfirm).FirstOrDefault()
                                        If f Is Nothing OrElse Not f.Visible Then Return
                                        FormControls.Find(Of CheckBox)(f, "chkOnlyMyPoste").Checked = True
                                        FormControls.Find(Of Button)(f, "bt1Ref").PerformClick()
                                    End Sub
            answer.Start()
            Syvoza.slEtiq.Utils.DeleteEtiqList()
        End Using
        ' Rows are counted, not quantities: this workstation's row of two goes, and the other
        ' workstation's row of one stays.
        Assert.Equal(0, CInt(TestDb.Sql(String.Format("SELECT COUNT(*) FROM EtiqPrint WHERE idMag = {0} AND idPoste = {1}", idMag, mine))))
        Assert.Equal(1, CInt(TestDb.Sql(String.Format("SELECT COUNT(*) FROM EtiqPrint WHERE idMag = {0} AND idPoste = {1}", idMag, other))))
    End Sub

End Class
