Imports Syvoza.Detail
Imports Syvoza.slBase
Imports Syvoza.slCommun

''' <summary>
''' The clock-in screen (FrmRechPointeuse): a seller's day, the arrival time corrected from the
''' grid (Enter on the cell, frmEnterTime), saved by ChangePointage.
''' </summary>
Public Class PointeuseTests

    <Fact>
    Public Sub Pointeuse_ArrivalChangedFromTheGrid_IsSaved()
        Dim shop As Integer = TestDb.StartBackOffice()
        ' The seller is created in the back office's own shop, and its id is read back through
        ' SCOPE_IDENTITY so that every later query filters on this seller only.
        Dim seller As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Vendeur (nom, prenom, idMag, actif) VALUES ('POINTAGE', 'Paul', {0}, 1); SELECT CAST(SCOPE_IDENTITY() AS int)", shop)))
        Dim day As Date = Date.Today
        ' Two events today for this seller: type 1 at 08:15 and type 2 at 17:00. The gap between
        ' them, 17:00 less 08:15, is the 8 h 45 min the grid must show.
        TestDb.Sql(String.Format("INSERT INTO Pointeuse (idVendeur, evtType, evtDate, evt, evtMag) VALUES ({0}, 1, '{1:yyyy-MM-dd} 08:15:00', '', {2}); INSERT INTO Pointeuse (idVendeur, evtType, evtDate, evt, evtMag) VALUES ({0}, 2, '{1:yyyy-MM-dd} 17:00:00', '', {2})", seller, day, shop))
        ' The highest level, on rights of its own (the other tests share theirs).
        Dim rightsBefore As cAccessRightsMgr = gAccessRights
        ' A fresh rights manager gets a level-0 password, and that password is then entered, so
        ' the screen opens at that level; the Finally puts the shared manager back.
        gAccessRights = New cAccessRightsMgr
        gAccessRights.ChangePassword(AccessLevel.L0, "pointage")
        Assert.True(gAccessRights.ChangeLevel("pointage"))

        Dim shown As String = Nothing
        Try
            Using ui As New UiScript
                ui.OnForm(Of FrmRechPointeuse)(Sub(f)
                                                   ' Both ends of the range are set to today, so the
                                                   ' search covers only the two events inserted above.
                                                   UiScript.Ctl(Of ucDateRange)(f, "ucDateSel").StartDate(day)
                                                   UiScript.Ctl(Of ucDateRange)(f, "ucDateSel").EndDate(day)
                                                   UiScript.Click(f, "btSearch")
                                                   Dim grid = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "fgResult")
                                                   Dim until As Date = Date.Now.AddSeconds(10)
                                                   Dim row As Integer = -1
                                                   ' The search can fill the grid after the click
                                                   ' returns. The loop pumps messages for up to ten
                                                   ' seconds until a row appears that is not a group
                                                   ' node and has a value in column 4.
                                                   While row < 0 AndAlso Date.Now < until
                                                       Application.DoEvents()
                                                       row = Enumerable.Range(1, grid.Rows.Count - 1).Where(Function(r) Not grid.Rows(r).IsNode AndAlso grid(r, 4) IsNot Nothing).DefaultIfEmpty(-1).First()
                                                   End While
                                                   ' Column 8 is read before the edit, so it holds the
                                                   ' presence computed from 08:15.
                                                   shown = CStr(grid(row, 8))
                                                   ' The arrival cell (column 3), then Enter as the user presses it.
                                                   grid.Select(row, 3)
                                                   ' OnKeyDown is not public, so reflection calls it to
                                                   ' run the grid's own Enter handling. That handling
                                                   ' opens frmEnterTime, which the next script step
                                                   ' answers.
                                                   grid.GetType.GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(Keys.Enter)})
                                                   f.Close()
                                               End Sub) _
                  .OnForm(Of Syvoza.slTools.frmEnterTime)(Sub(f)
                                                              ' The new arrival time, 9:30 today, is set in the
                                                              ' picker and then confirmed with OK.
                                                              UiScript.Ctl(Of DateTimePicker)(f, "dtpTime").Value = day.AddHours(9).AddMinutes(30)
                                                              UiScript.Click(f, "btOK")
                                                          End Sub)
                ' The scripted steps run as these forms open; the search form is shown modally so
                ' the script can drive it.
                Using frm As New FrmRechPointeuse
                    frm.ShowDialog()
                End Using
            End Using

        Finally
            ' The shared rights are put back even when a scripted step fails.
            gAccessRights = rightsBefore
        End Try

        ' 8 h 45 of presence were shown; the arrival is now 9:30, marked as changed at the central.
        Assert.Equal("8 h 45 min", shown)
        ' Only the type 1 event is read back. It must now hold 9:30, and its text must hold the
        ' marker the save writes.
        Assert.Equal(day.AddHours(9).AddMinutes(30), CDate(TestDb.Sql("SELECT evtDate FROM Pointeuse WHERE evtType = 1 AND idVendeur = " & seller)))
        Assert.Equal("Modifié au central", CStr(TestDb.Sql("SELECT evt FROM Pointeuse WHERE evtType = 1 AND idVendeur = " & seller)))
    End Sub
End Class
