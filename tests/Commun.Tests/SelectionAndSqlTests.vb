Imports Syvoza.slBase
Imports Syvoza.slCommun

''' <summary>The store selector and the stored procedure helpers over the database.</summary>
Public Class SelectionAndSqlTests

    Public Sub New()
        TestDb.EnsureConnected()
        ' MyPoste is a shared global, so the workstation set by an earlier test is cleared.
        Syvoza.slBase.defs.MyPoste = Nothing
    End Sub

    <Fact>
    Public Sub StoreSelectionIsSavedAndRestoredAfterAnotherSelection()
        ' Six characters of a GUID keep the store names unique across runs.
        Dim paris As Integer = TestDb.AddFournMag("Paris " & Guid.NewGuid.ToString("N").Substring(0, 6), 2)
        Dim lyon As Integer = TestDb.AddFournMag("Lyon " & Guid.NewGuid.ToString("N").Substring(0, 6), 2)
        Using sel As New cMagSel
            Assert.True(sel.ElemCount >= 2)
            ' A new selector starts with every store selected.
            Assert.True(sel.AllElemSelected)

            sel.MonoSelection = lyon
            Dim lyonName As String = sel.Title
            Assert.StartsWith("Lyon", lyonName)
            sel.SaveMagSelection()
            ' After saving, SelectedElemId is expected to be -1.
            Assert.Equal(-1, sel.SelectedElemId)

            ' Another choice, then back to the saved one.
            sel.MonoSelection = paris
            Assert.StartsWith("Paris", sel.Title)
            ' Restoring after choosing Paris must bring back Lyon alone, with its title, and clear
            ' the saved flag.
            sel.RestoreMagSelection()

            Assert.Equal(lyon, sel.SelectedElemId)
            Assert.Equal(lyonName, sel.Title)
            Assert.Equal(1, sel.SelectedElemCount)
            Assert.False(sel.AllElemSelected)
            Assert.False(sel.IsMagListSaved)
        End Using
    End Sub

    <Fact>
    Public Sub DeletedPreselectionLeavesNoStoreTickedAndDeleteOff()
        Dim nice As Integer = TestDb.AddFournMag("Nice " & Guid.NewGuid.ToString("N").Substring(0, 6), 2)
        Dim nom As String = "Sud " & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' SCOPE_IDENTITY in the second statement gives the magSel id just inserted, so the
        ' preselection holds only the Nice store.
        TestDb.Sql(String.Format("INSERT INTO magSel (nom) VALUES ('{0}'); INSERT INTO magSel_Mag (idMag, idSel) VALUES ({1}, SCOPE_IDENTITY())", nom, nice))
        Dim tickedBefore, tickedAfter As Integer, deleteAfter As Boolean = True
        ' Yes confirms the delete question.
        Using frm As New frmMultiMagList, yes As New MessageBoxAnswer(DialogResult.Yes)
            AddHandler frm.Shown, Sub()
                                      Dim lst = FormControls.Find(Of CheckedListBox)(frm, "lstItems")
                                      Dim btDelete = FormControls.Find(Of Button)(frm, "btDelete")
                                      ' Setting the combo text picks the preselection, which is
                                      ' expected to tick its one store.
                                      FormControls.Find(Of ComboBox)(frm, "cbPreselect").Text = nom
                                      tickedBefore = lst.CheckedItems.Count
                                      btDelete.PerformClick()
                                      tickedAfter = lst.CheckedItems.Count
                                      deleteAfter = btDelete.Enabled
                                      frm.Close()
                                  End Sub
            frm.ShowDialog()
        End Using
        Assert.Equal(1, tickedBefore)
        ' The preselection row is gone from the database, no store stays ticked and the delete
        ' button is disabled.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM magSel WHERE nom = '" & nom & "'")))
        Assert.Equal(0, tickedAfter)
        Assert.False(deleteAfter)
    End Sub

    <Fact>
    Public Sub RecipientListHasEveryClientAndOnlyTheStoresTheWorkstationSees()
        Dim tag As String = Guid.NewGuid.ToString("N").Substring(0, 6)
        Dim client As Integer = TestDb.AddFournMag("Client " & tag, 3)
        Dim seen As Integer = TestDb.AddFournMag("Vue " & tag, 2)
        Dim unseen As Integer = TestDb.AddFournMag("Autre " & tag, 2)
        Dim poste As Integer = CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        ' The workstation is given a view on the seen store only.
        TestDb.Sql(String.Format("INSERT INTO magView (idPoste, idMag) VALUES ({0}, {1})", poste, seen))
        Syvoza.slBase.defs.MyPoste = New cPoste(poste)
        Dim ids As New List(Of Integer)
        Using frm As New frmMultiCliMagList
            AddHandler frm.Shown, Sub()
                                      ' Items are ListItem objects, and their ID values are
                                      ' compared with the ids made above.
                                      For Each item As Syvoza.slTools.ListItem In FormControls.Find(Of CheckedListBox)(frm, "lstItems").Items
                                          ids.Add(item.ID)
                                      Next
                                      frm.Close()
                                  End Sub
            frm.ShowDialog()
        End Using
        Assert.Contains(client, ids)
        Assert.Contains(seen, ids)
        Assert.DoesNotContain(unseen, ids)
    End Sub

    <Fact>
    Public Sub ProcedureOutputValueIsReturned()
        Dim idMod As Integer = CInt(TestDb.Sql("INSERT INTO Model (nom) VALUES ('Pull'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        For Each crit As String In {"Laine", "Coton"}
            TestDb.Sql(String.Format("INSERT INTO Critere (nom) VALUES ('{0}'); INSERT INTO Mod_Crit (idMod, idCrit) VALUES ({1}, SCOPE_IDENTITY())", crit, idMod))
        Next
        ' The criteria were inserted as Laine then Coton, yet come back as "Coton, Laine", so the
        ' result is sorted by name and joined with a comma and a space.
        Assert.Equal("Coton, Laine", Syvoza.slCommun.Utils.GetModCrit(idMod))
        ' An id with no model gives an empty string.
        Assert.Equal("", Syvoza.slCommun.Utils.GetModCrit(idMod + 1000))
    End Sub

    <Fact>
    Public Sub CommandErrorIsReturnedAsText()
        ' An update that matches no row still succeeds and returns Nothing.
        Assert.Null(SqlUtils.ExecuteCommand("UPDATE Critere SET nom = nom WHERE id = -1"))
        ' A failing command returns text instead of throwing.
        Assert.NotNull(SqlUtils.ExecuteCommand("UPDATE TableQuiNExistePas SET x = 1"))
    End Sub

End Class
