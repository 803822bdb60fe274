Imports Syvoza.Detail
Imports Syvoza.slBase
Imports Syvoza.slCommun

''' <summary>
''' The purge screen (frmDelete): preview, then delete, of a store's rows of a period that is
''' already archived.
''' </summary>
Public Class PurgeTests

    Private Shared Function AddLog(idMag As Integer, day As Date) As Integer
        Return CInt(TestDb.Sql(String.Format("INSERT INTO [Log] ([date], idMag, operation) VALUES ('{0:yyyy-MM-dd}', {1}, 'test'); SELECT CAST(SCOPE_IDENTITY() AS int)", day, idMag)))
    End Function

    Private Shared Function Exists(idLog As Integer) As Boolean
        Return CInt(TestDb.Sql("SELECT COUNT(*) FROM [Log] WHERE id = " & idLog)) = 1
    End Function

    <Fact>
    Public Sub Purge_OfTheLogs_RemovesTheStoresRowsOfThePeriodOnly()
        Dim shop As Integer = TestDb.StartBackOffice()
        ' The workstation and its stores as frmDetail's start loads them (its name goes in the log).
        MyPoste.Initialize(True)
        Assert.True(Syvoza.slConnect.defs.gTxMgr.Login(MyPoste.LoginName))
        gMagSelector = New cMagSel
        Dim old As Integer = AddLog(shop, #3/15/2020#)
        Dim recent As Integer = AddLog(shop, Date.Today)
        Dim elsewhere As Integer = AddLog(shop + 1000, #3/15/2020#)
        ' The purge is kept for the highest level.
        ' The highest level, on rights of its own (the other tests share theirs).
        Dim rightsBefore As cAccessRightsMgr = gAccessRights
        gAccessRights = New cAccessRightsMgr
        gAccessRights.ChangePassword(AccessLevel.L0, "purge")
        Assert.True(gAccessRights.ChangeLevel("purge"))

        ' A French shop's dates, as the procedures (style 103) and the options read them.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            cMiscOpt.SetDateOption(cMiscOpt.MiscOpt.MOP_MaxArchiveDate, #12/31/2021#)
            Using ui As New UiScript
                ui.OnForm(Of frmDelete)(Sub(f)
                                            Dim period = UiScript.Ctl(Of ucDateRange)(f, "UcDateSel")
                                            period.StartDate(#1/1/2020#)
                                            period.EndDate(#12/31/2020#)
                                            For Each chk As CheckBox In {"chkCaisse", "chkBC", "chkBL", "chkBI", "chkBLCli", "chkFact", "chkFactInt", "chkFactClient", "chkStatsAchats", "chkStatsVentes", "chkStatsMag", "chkStatsVend", "chkDepenses", "chkFidel", "chkLog"}.Select(Function(n) UiScript.Ctl(Of CheckBox)(f, n))
                                                chk.Checked = chk.Name = "chkLog"
                                            Next
                                            UiScript.Click(f, "btSearch")
                                            Dim purge = UiScript.Ctl(Of Button)(f, "btDelete")
                                            Dim until As Date = Date.Now.AddSeconds(10)
                                            While Not purge.Enabled AndAlso Date.Now < until
                                                Application.DoEvents()
                                            End While
                                            ' The preview deletes nothing.
                                            Assert.True(Exists(old))
                                            UiScript.Click(f, "btDelete")
                                        End Sub) _
                  .OnMessage(DialogResult.Yes, Sub() Application.OpenForms.OfType(Of frmDelete).First.Close())
                Using frm As New frmDelete
                    frm.ShowDialog()
                End Using
                Assert.Contains("ATTENTION", String.Join(" ", ui.Messages).ToUpper)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
            gAccessRights = rightsBefore
        End Try

        Assert.False(Exists(old))
        Assert.True(Exists(recent))
        Assert.True(Exists(elsewhere))
        ' The purge is itself logged.
        Assert.Equal(1, CInt(TestDb.Sql("SELECT COUNT(*) FROM [Log] WHERE operation LIKE 'PurgeLogs%' AND idMag = " & shop)))
    End Sub
End Class
