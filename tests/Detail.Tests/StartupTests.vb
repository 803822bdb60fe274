Imports Syvoza.Detail
Imports Syvoza.slBase
Imports Syvoza.slCommun

''' <summary>
''' The back office's start as the program runs it: frmDetail's Load on a workstation assigned in
''' this machine's configuration (DetailConfig.xml, DBConfig.xml beside the program), the password
''' of a new database, then the main window with its ribbon.
''' </summary>
Public Class StartupTests

    ''' <summary>
    ''' Types the passwords in turn once frmDetail's login asks (EnterPassword shows its panel); a
    ''' try after the first waits for the refusal of the previous one. Asked once more than
    ''' expected, it counts it in refusedAll and cancels no more: a cancel ends the process.
    ''' </summary>
    Private Shared Function AnswerPassword(passwords As Queue(Of String), refusedAll As List(Of String)) As Timer
        Dim tries As Integer = 0
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f As frmPassword = Application.OpenForms.OfType(Of frmPassword).FirstOrDefault()
                                If f Is Nothing OrElse Not UiScript.Ctl(Of Panel)(f, "pnlPassword").Visible Then Return
                                If tries > 0 AndAlso Not UiScript.Ctl(Of Label)(f, "lblError").Visible Then Return
                                tries += 1
                                If passwords.Count = 0 Then
                                    ' Let the start go on with a password the rights now hold.
                                    refusedAll.Add("refused")
                                    gAccessRights.ChangePassword(AccessLevel.L1, "Admin")
                                    passwords.Enqueue("Admin")
                                End If
                                UiScript.Type(f, "tbPassword", passwords.Dequeue())
                                UiScript.Click(f, "btOKPass")
                            End Sub
        tm.Start()
        Return tm
    End Function

    <Fact>
    Public Sub Start_OnTheAssignedWorkstation_RefusesAWrongPassword_ThenShowsTheRibbon()
        TestDb.StartBackOffice()
        Dim posteId As Integer = MyPoste.PosteId
        ' This machine's configuration, as the first start (frmOptions2) and frmDBMgr leave it.
        Dim detailCfg As New cDetailOptMgr With {.PosteId = posteId}
        detailCfg.SaveOptions()
        ' LoadOptions looks for the file beside the program: here, the test runner.
        Dim written As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DetailConfig.xml")
        Dim looked As String = Path.Combine(Application.StartupPath, "DetailConfig.xml")
        If looked <> written Then File.Copy(written, looked, True)
        Syvoza.slConnect.defs.gDBConfigMgr.saveOptionsToFile = True
        Syvoza.slConnect.defs.gDBConfigMgr.SaveOptions()
        Syvoza.slConnect.defs.gDBConfigMgr.saveOptionsToFile = False
        ' The access rights as a program starts them (frmDetail loads them from the database).
        Dim rightsBefore As cAccessRightsMgr = gAccessRights
        ' The style of a new workstation.
        MyPoste.GlobalVisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        gAccessRights = New cAccessRightsMgr

        Dim frm As frmDetail = Nothing
        Dim refusedAll As New List(Of String)
        Using tm As Timer = AnswerPassword(New Queue(Of String)({"faux", "Admin"}), refusedAll)
            Try
                frm = New frmDetail
                frm.Show()
                Application.DoEvents()

                ' The wrong password was refused, the administrator's of a new database taken.
                Assert.Empty(refusedAll)
                Assert.Equal(AccessLevel.L1, gAccessRights.GetLevel)
                Assert.Equal(posteId, MyPoste.PosteId)
                Assert.Equal(1, gMagSelector.ElemCount)
                Assert.True(frm.Visible)
                Assert.Empty(Application.OpenForms.OfType(Of frmPassword))

                ' The tabs of an administrator; the clients' one only with the sales module.
                Dim ribbon = UiScript.Ctl(Of C1.Win.C1Ribbon.C1Ribbon)(frm, "C1Ribbon1")
                Dim tabs = ribbon.Tabs.Cast(Of C1.Win.C1Ribbon.RibbonTab).Where(Function(t) t.Visible).Select(Function(t) t.Text.Split(ChrW(13))(0)).ToList()
                Assert.Equal({"Fiches", "Pièces", "Internes", "Stocks", "Caisses", "Stats", "Étiquettes", "Fidélité", "Outils"}.Concat(If(Syvoza.slCommun.Utils.CanUsePR, {"Clients"}, {})).OrderBy(Function(x) x), tabs.OrderBy(Function(x) x))
                ' Closing a store is kept for the levels up to Manager.
                Dim closeMag = ribbon.Tabs.Cast(Of C1.Win.C1Ribbon.RibbonTab).SelectMany(Function(t) t.Groups.Cast(Of C1.Win.C1Ribbon.RibbonGroup)).SelectMany(Function(g) g.Items.Cast(Of C1.Win.C1Ribbon.RibbonItem)).Single(Function(i) i.Name = "cmd_CloseMag")
                Assert.True(closeMag.Visible)
                ' Outils → Style → Noir gives the window that look and keeps it on the workstation.
                Dim styleMenu = ribbon.Tabs.Cast(Of C1.Win.C1Ribbon.RibbonTab).SelectMany(Function(t) t.Groups.Cast(Of C1.Win.C1Ribbon.RibbonGroup)).SelectMany(Function(g) g.Items.Cast(Of C1.Win.C1Ribbon.RibbonItem)).OfType(Of C1.Win.C1Ribbon.RibbonMenu).Single(Function(i) i.Name = "RibbonStyleMenu")
                CType(CType(styleMenu.Items(0), C1.Win.C1Ribbon.RibbonToggleGroup).Items("Office2007BlackStyleButton"), C1.Win.C1Ribbon.RibbonToggleButton).PerformClick()
                Assert.Equal(C1.Win.C1Ribbon.VisualStyle.Office2007Black, ribbon.VisualStyle)
                Assert.Equal(C1.Win.C1Ribbon.VisualStyle.Office2007Black, MyPoste.GlobalVisualStyle)
                ' The info panel: five columns, none fixed; "Actualiser" fills it on its worker, and it is drawn.
                Dim infos = UiScript.Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(frm, "lstInfos")
                Assert.Equal(5, infos.Cols.Count)
                Assert.Equal(0, infos.Cols.Fixed)
                Dim settle As Date = Now.AddSeconds(2)
                While Now < settle : Application.DoEvents() : End While
                Dim painted As Boolean = False
                AddHandler infos.Paint, Sub() painted = True
                UiScript.Ctl(Of Panel)(frm, "pnlDownRight").ContextMenuStrip.Items("cMnuRefreshInfos").PerformClick()
                Dim limit As Date = Now.AddSeconds(10)
                While Not painted AndAlso Now < limit : Application.DoEvents() : End While
                Assert.True(painted)
            Finally
                If frm IsNot Nothing Then
                    frm.Close()
                    frm.Dispose()
                End If
                gAccessRights = rightsBefore
                ' Closing the main window ends its connection; the other tests go on with theirs.
                If Not Syvoza.slConnect.defs.gTxMgr.isConnected Then Syvoza.slConnect.defs.gTxMgr.Login("sa", "test")
                File.Delete(written)
                File.Delete(looked)
                File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DBConfig.xml"))
            End Try
        End Using
    End Sub
End Class
