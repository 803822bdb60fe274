Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports C1.Win.C1FlexGrid

''' <summary>Internal messages between workstations, and grids printed to PDF.</summary>
Public Class MessageAndPrintTests

    ''' <summary>
    ''' xUnit creates the class again for each test, so this runs before every test.
    ''' </summary>
    Public Sub New()
        TestDb.EnsureConnected()
    End Sub

    ''' <summary>
    ''' Inserts a workstation and returns its new id, using SCOPE_IDENTITY in the same batch; the
    ''' name goes into the SQL literal as it is, so it must hold no single quote.
    ''' </summary>
    Private Shared Function NewPoste(name As String) As Integer
        Return CInt(TestDb.Sql(String.Format("INSERT INTO Poste (description) VALUES ('{0}'); SELECT CAST(SCOPE_IDENTITY() AS int)", name)))
    End Function

    <Fact>
    Public Sub MessageSentToAPosteIsCountedAsNewThere()
        Dim sender As Integer = NewPoste("Détail")
        Dim dest As Integer = NewPoste("Caisse 1")
        ' MyPoste is the program-wide current workstation, so the message is sent from sender.
        Syvoza.slBase.defs.MyPoste = New cPoste(sender)
        ' Any message box shown while the form is open is answered No; the assertion below lets
        ' only boxes whose text mentions "imprimer" appear.
        Using frm As New frmMessageCreate, noPrint As New MessageBoxAnswer(DialogResult.No)
            ' Filling and sending run from Shown, so they happen inside the modal loop of
            ' ShowDialog.
            AddHandler frm.Shown, Sub()
                                      FormControls.Find(Of TextBox)(frm, "tbMessage").Text = "Inventaire samedi"
                                      FormControls.Find(Of Button)(frm, "btSend").PerformClick()
                                  End Sub
            frm.ShowDialog(dest, 0, "Caisse 1", "Inventaire")
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Empty(noPrint.Texts.Where(Function(t) Not t.Contains("imprimer")))
        End Using

        ' Switching to dest checks the receiving side: one new message, and toPrint is expected to
        ' come back False.
        Syvoza.slBase.defs.MyPoste = New cPoste(dest)
        Dim toPrint As Boolean = True
        Assert.Equal(1, cTransferMgr.CheckMessage(toPrint))
        Assert.False(toPrint)
        Syvoza.slBase.defs.MyPoste = New cPoste(sender)
        ' The sender itself has no new message.
        Assert.Equal(0, cTransferMgr.CheckMessage())
    End Sub

    <Fact>
    Public Sub NewMessageListsTheTickAndTheNameAndSendsToTheTickedPostes()
        ' A message to several workstations: the list shows only the tick and the name, both in
        ' view; the name takes no typing; two rows ticked with the space bar get one message each.
        Dim a As Integer = NewPoste("Réserve A"), c As Integer = NewPoste("Réserve C")
        ' Réserve B is never ticked, so it must receive nothing.
        NewPoste("Réserve B")
        Syvoza.slBase.defs.MyPoste = New cPoste(NewPoste("Détail 3"))
        Dim titles As String = "", width As Integer, free As Integer, nameTyped As Boolean
        Using frm As New frmMessageCreate, noPrint As New MessageBoxAnswer(DialogResult.No)
            AddHandler frm.Shown, Sub()
                                      Dim fg = FormControls.Find(Of C1FlexGrid)(frm, "fgPostes")
                                      ' Only visible columns count, both for the titles and for
                                      ' the width compared with the grid's client width.
                                      Dim shown = fg.Cols.Where(Function(col) col.Visible).ToList()
                                      titles = String.Join("|", shown.Select(Function(col) CStr(fg(0, col.Index))))
                                      width = shown.Sum(Function(col) col.WidthDisplay)
                                      free = fg.ClientSize.Width
                                      Dim name As Integer = fg.Cols.IndexOf("description")
                                      For r As Integer = 1 To fg.Rows.Count - 1
                                          ' StartEditing returning True on any row sets nameTyped
                                          ' for good through OrElse, so the test fails if any name
                                          ' cell accepts editing.
                                          nameTyped = nameTyped OrElse fg.StartEditing(r, name)
                                          If CStr(fg(r, name)) = "Réserve A" OrElse CStr(fg(r, name)) = "Réserve C" Then
                                              fg.Select(r, fg.Cols.IndexOf("sel"))
                                              ' OnKeyDown is protected, so reflection calls it to
                                              ' press Space on the selected tick cell of that row.
                                              fg.GetType.GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fg, {New KeyEventArgs(Keys.Space)})
                                          End If
                                      Next
                                      FormControls.Find(Of TextBox)(frm, "tbTitle").Text = "Réserves"
                                      FormControls.Find(Of TextBox)(frm, "tbMessage").Text = "Rangement vendredi"
                                      FormControls.Find(Of Button)(frm, "btSend").PerformClick()
                                  End Sub
            frm.ShowDialog()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        Assert.Equal("Sélection|Poste", titles)
        ' A total width from 1 to the client width means both columns are in view without
        ' scrolling.
        Assert.InRange(width, 1, free)
        Assert.False(nameTyped, "the name takes typing")
        Assert.Equal(2, CInt(TestDb.Sql("SELECT COUNT(*) FROM Message WHERE title = 'Réserves'")))
        ' Both messages must go to A and C, so B got none.
        Assert.Equal(2, CInt(TestDb.Sql(String.Format("SELECT COUNT(*) FROM Message WHERE title = 'Réserves' AND idPosteDest IN ({0}, {1})", a, c))))
    End Sub

    <Fact>
    Public Sub MessageWithoutTextIsRefusedAndNotSent()
        Dim dest As Integer = NewPoste("Caisse 2")
        Syvoza.slBase.defs.MyPoste = New cPoste(NewPoste("Détail 2"))
        ' OK dismisses the box that refuses the empty message; the form is then closed by hand
        ' since nothing was sent.
        Using frm As New frmMessageCreate, ok As New MessageBoxAnswer(DialogResult.OK)
            AddHandler frm.Shown, Sub()
                                      FormControls.Find(Of Button)(frm, "btSend").PerformClick()
                                      frm.Close()
                                  End Sub
            frm.ShowDialog(dest, 0, "Caisse 2", "Sans texte")
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
            ' Exactly one message box is expected, the refusal.
            Assert.Single(ok.Texts)
        End Using
        Syvoza.slBase.defs.MyPoste = New cPoste(dest)
        Assert.Equal(0, cTransferMgr.CheckMessage())
    End Sub

    <Fact>
    Public Sub MessageForATillIsPrintedOnItsFiscalPrinter()
        ' The till prints its pending messages from the UI thread, on a fiscal printer that answers.
        Dim dest As Integer = NewPoste("Caisse fiscale")
        Syvoza.slBase.defs.MyPoste = New cPoste(dest)
        TestDb.Sql(String.Format("INSERT INTO Message (idPosteDest, title, message, mustPrint) VALUES ({0}, 'Caisse', 'Fond de caisse lundi', 1)", dest))
        ' Listening on port 0 lets the system pick a free port; it is read and released so the
        ' HTTP listener below can take it.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim received As New List(Of String)
        Dim printer As New Net.HttpListener
        printer.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        printer.Start()
        ' A background thread acts as the fiscal printer, so it cannot keep the test process
        ' alive.
        Dim answering As New Threading.Thread(Sub()
                                                  Try
                                                      While True
                                                          ' GetContext blocks until a request arrives; once
                                                          ' printer.Close runs in the Finally block it throws,
                                                          ' and the empty Catch ends the thread.
                                                          Dim ctx = printer.GetContext()
                                                          Using r As New StreamReader(ctx.Request.InputStream)
                                                              ' received is filled on this thread and read by the
                                                              ' test thread at the end, hence the lock.
                                                              SyncLock received
                                                                  received.Add(r.ReadToEnd())
                                                              End SyncLock
                                                          End Using
                                                          ' Every request gets the same canned SOAP envelope
                                                          ' whose response says success="true".
                                                          Dim answer = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body><response success=""true"" code="""" status=""2""><addInfo><printerStatus>20080</printerStatus></addInfo></response></s:Body></s:Envelope>")
                                                          ctx.Response.OutputStream.Write(answer, 0, answer.Length)
                                                          ctx.Response.Close()
                                                      End While
                                                  Catch ex As Exception
                                                  End Try
                                              End Sub) With {.IsBackground = True}
        answering.Start()
        ' The global ticket options are swapped for ones that point at the local listener and are
        ' restored in Finally so later tests see the original.
        Dim saved As cTicketOptMgr = Syvoza.slCommun.defs.gTicketOptMgr
        Syvoza.slCommun.defs.gTicketOptMgr = New cTicketOptMgr With {.UseFiscalPrinter = True, .FiscalPrinterIPAddress = "127.0.0.1", .FiscalPrinterPort = port}
        Try
            ' An empty form shown modally gives PrintPendingMessages a UI thread with a running
            ' message loop.
            Using frm As New Form
                AddHandler frm.Shown, Sub()
                                          Syvoza.slCommun.Utils.PrintPendingMessages()
                                          frm.Close()
                                      End Sub
                frm.ShowDialog()
            End Using
        Finally
            Syvoza.slCommun.defs.gTicketOptMgr = saved
            printer.Close()
        End Try
        ' At least one request must be a non-fiscal print holding the message text.
        Assert.Contains(received, Function(body) body.Contains("<printerNonFiscal>") AndAlso body.Contains("Fond de caisse lundi"))
        ' After printing, no message for this workstation may still be flagged mustPrint.
        Assert.Equal(0, CInt(TestDb.Sql(String.Format("SELECT COUNT(*) FROM Message WHERE idPosteDest = {0} AND mustPrint = 1", dest))))
    End Sub

    <Fact>
    Public Sub GridIsPrintedToAPdfFile()
        ' Row 0 holds the column titles and rows 1 to 3 hold the data.
        Dim fg As New C1FlexGrid
        fg.Cols.Count = 2
        fg.Rows.Count = 4
        fg(0, 0) = "Modèle" : fg(0, 1) = "Quantité"
        fg(1, 0) = "Pull" : fg(1, 1) = 3
        fg(2, 0) = "Jupe" : fg(2, 1) = 5
        fg(3, 0) = "Veste" : fg(3, 1) = 1
        ' A GUID in N format (32 hex digits, no hyphens) gives each run its own file name.
        Dim file As String = Path.Combine(Path.GetTempPath(), "commun-grid-" & Guid.NewGuid.ToString("N") & ".pdf")
        Using cp As New CGridPrinter(EPrintMode.ModePortrait)
            cp.AddText("Stock du magasin", CGridPrinter.PrintStyleEnum.Title)
            cp.AddGrid(fg)
            ' BuildPdf is expected to return the path it wrote.
            Assert.Equal(file, cp.BuildPdf(file))
        End Using
        ' Read as ASCII only to check the %PDF header and that a page object is present.
        Dim pdf As String = Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file))
        Assert.StartsWith("%PDF", pdf)
        Assert.Contains("/Page", pdf)
        IO.File.Delete(file)
    End Sub

End Class
