Imports Syvoza.slConnect

Public Class DatabaseDialogTests

    <Fact>
    Public Sub DatabaseDialogOpensAndSavesWhatWasTyped()
        Dim dbConfigFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DBConfig.xml")
        File.Delete(dbConfigFile)
        ' The dialog reads this global manager; clearing server and database makes it show its
        ' defaults, "(local)" and "Detail", which are asserted after it closes.
        Dim mgr As cDBOptMgr = defs.gDBConfigMgr
        mgr.server = Nothing
        mgr.database = Nothing
        mgr.AzureDB = False
        mgr.saveOptionsToFile = True

        Dim shownServer As String = Nothing, shownDatabase As String = Nothing
        Dim outside As New List(Of String)
        Dim failure As Exception = Nothing
        Dim result As DialogResult
        Using dlg As New frmDBMgr
            ' This Windows Forms timer closes the dialog after 15 s, so a handler that never
            ' reaches OK cannot hang the run; it is stopped once ShowDialog returns.
            Dim safety As New Timer With {.Interval = 15000}
            AddHandler safety.Tick, Sub() dlg.Close()
            ' Shown runs inside ShowDialog's message loop after layout, so the bounds and texts
            ' read here are the ones the user would see.
            AddHandler dlg.Shown,
                Sub()
                    Try
                        For Each ctrl As Control In dlg.Controls
                            ' Records every visible control that lies even partly outside the
                            ' client area; the list must be empty for the test to pass.
                            If ctrl.Visible AndAlso Not dlg.ClientRectangle.Contains(ctrl.Bounds) Then outside.Add(ctrl.Name)
                        Next
                        ' Find searches nested containers too (True), so controls inside panels
                        ' are found; indexing (0) throws when a name is missing, and that
                        ' exception is caught as a failure.
                        Dim server As TextBox = CType(dlg.Controls.Find("tbServerName", True)(0), TextBox)
                        Dim database As TextBox = CType(dlg.Controls.Find("tbDBName", True)(0), TextBox)
                        shownServer = server.Text
                        shownDatabase = database.Text
                        server.Text = "127.0.0.1,1433"
                        database.Text = "Boutique"
                        ' Clicking OK must both close the dialog with DialogResult.OK and copy the
                        ' two text boxes into the manager, as the assertions after the Using block
                        ' check.
                        CType(dlg.Controls.Find("btOK", True)(0), Button).PerformClick()
                    Catch ex As Exception
                        ' An exception raised inside the event handler is kept and the dialog is
                        ' closed, so the exception reaches Assert.Null instead of being lost in
                        ' the message loop.
                        failure = ex
                        dlg.Close()
                    End Try
                End Sub
            safety.Start()
            result = dlg.ShowDialog()
            safety.Stop()
        End Using

        Assert.Null(failure)
        Assert.Empty(outside)
        Assert.Equal("(local)", shownServer)
        Assert.Equal("Detail", shownDatabase)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("127.0.0.1,1433", mgr.server)
        Assert.Equal("Boutique", mgr.database)

        ' Saving and then reloading shows that what the dialog stored reaches DBConfig.xml;
        ' saveOptionsToFile was set to True above.
        mgr.SaveOptions()
        Dim reloaded As New cDBOptMgr
        reloaded.LoadOptions()
        Assert.Equal("127.0.0.1,1433", reloaded.server)
        Assert.Equal("Boutique", reloaded.database)
    End Sub

    ''' <summary>The dialog opened without the alternate server field keeps the stored alternate server on OK.</summary>
    <Fact>
    Public Sub DatabaseDialogWithoutAlternateServerKeepsTheStoredOne()
        Dim mgr As cDBOptMgr = defs.gDBConfigMgr
        mgr.server = "127.0.0.1,1433"
        mgr.database = "Detail"
        mgr.AzureDB = False
        ' OK is pressed without any edit, and this value must survive even though the dialog shows
        ' no alternate server field.
        mgr.AlternateServer = "10.0.0.2"

        Dim result As DialogResult
        Using dlg As New frmDBMgr
            Dim safety As New Timer With {.Interval = 15000}
            AddHandler safety.Tick, Sub() dlg.Close()
            AddHandler dlg.Shown, Sub() CType(dlg.Controls.Find("btOK", True)(0), Button).PerformClick()
            safety.Start()
            result = dlg.ShowDialog()
            safety.Stop()
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("10.0.0.2", mgr.AlternateServer)
    End Sub

End Class
