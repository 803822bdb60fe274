Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slEtiq
Imports C1.C1Preview

''' <summary>
''' The label jobs through slEtiq as the label editor (007) and the back office (001) call it:
''' a label designed and saved, then read back; the pending label list printed to a PDF file.
''' </summary>
Public Class LabelTests

    ''' <summary>
    ''' Runs before every test in this class. Setting fr-FR on the thread means the expected prices
    ''' built with ToString("C") use the same current culture as the rest of the thread.
    ''' </summary>
    Public Sub New()
        TestDb.EnsureConnected()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        ' As the editor and the back office do at start-up: the page layouts (made on first use).
        Syvoza.slEtiq.Defs.gEtiqPageMgr = New cEtiqPageManager()
        Syvoza.slEtiq.Defs.gEtiqPageMgr.Load()
    End Sub

    ''' <summary>
    ''' The smallest id among layouts flagged as default; it is used as the page of a newly created
    ''' label.
    ''' </summary>
    Private Shared Function DefaultPageId() As Integer
        Return CInt(TestDb.Sql("SELECT MIN(id) FROM EtiqFormat WHERE isDefault = 1"))
    End Function

    ''' <summary>
    ''' Answers the dialogs the program opens modally, from a timer of the UI thread.
    ''' </summary>
    Private Class DialogDriver
        Implements IDisposable
        ''' <summary>
        ''' A Windows Forms timer, so Tick runs on the UI thread even while a modal dialog's loop
        ''' blocks the test. This is how a dialog gets answered without another thread.
        ''' </summary>
        Private WithEvents tm As New Timer With {.Interval = 50}
        ''' <summary>
        ''' Keyed by the form's Name; On replaces any handler given earlier for the same name.
        ''' </summary>
        Private ReadOnly handlers As New Dictionary(Of String, Action(Of Form))
        ''' <summary>
        ''' Form names in the order they were answered, for the tests to compare with the expected
        ''' dialog sequence.
        ''' </summary>
        Public ReadOnly Seen As New List(Of String)
        Public Sub New()
            tm.Start()
        End Sub
        Public Sub [On](formName As String, action As Action(Of Form))
            handlers(formName) = action
        End Sub
        Private Sub tm_Tick(sender As Object, e As EventArgs) Handles tm.Tick
            ' ToList copies the open forms first, because a handler that closes a form changes
            ' Application.OpenForms during the loop.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.IsDisposed OrElse Not f.Visible OrElse Not handlers.ContainsKey(f.Name) OrElse f.Tag Is "done" Then Continue For
                ' The Tag is set before the handler runs, so a later tick, even one fired while
                ' the handler waits in a modal loop, skips this form instance. A form of the same
                ' name opened again is a new instance and is answered again.
                f.Tag = "done"
                Seen.Add(f.Name)
                handlers(f.Name)(f)
            Next
        End Sub
        ''' <summary>
        ''' Stops the timer so no handler runs after the test leaves the Using block.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            tm.Stop()
            tm.Dispose()
        End Sub
    End Class

    <Fact>
    Public Sub LabelDesignedInTheEditorIsSavedAndReadBack()
        Dim mgr As New cEtiqManager(typeEtiqEnum.Aucun)
        Dim name As String = "Vitrine " & Guid.NewGuid.ToString("N").Substring(0, 6)
        ' The label is coded endroit with an empty key, sits on the default layout, and is used
        ' for products.
        Dim etiq As cEtiq = mgr.CreateEtiq(name, DefaultPageId(), codeTypeEnum.endroit, "", typeEtiqEnum.product)

        ' The editor places a price field and a bar code, then the price field is moved and sized.
        Using uc As New ucEtiq
            Assert.True(uc.Initialize(etiq))
            ' The edit mode decides which kind of field the next Add call places, so it is set
            ' before each call.
            uc.currentEditMode = ctrlTypeEnum.dbLabel
            uc.currentDBLabelType = ProductLabelTypeEnum.pv
            uc.AddDBLabel(10, 10)
            uc.currentEditMode = ctrlTypeEnum.barCode
            uc.AddBarCode(10, 60)
            Dim price As cEtiqControl = etiq.controlList.Cast(Of cEtiqControl).First(Function(c) c.etiqCtrlType = ctrlTypeEnum.dbLabel)
            ' PreserveControls runs before the editor is disposed and carries the moved bounds
            ' into the fields, as the reload below shows.
            price.WindowsControl.Bounds = New Drawing.Rectangle(150, 20, 120, 30)
            uc.PreserveControls()
        End Using
        mgr.SaveEtiq()
        ' The id is known only after SaveEtiq; zero would mean the label was not saved.
        Dim id As Integer = etiq.GetId
        Assert.NotEqual(0, id)

        ' Read back by a new manager, as when the editor opens it again.
        Dim reader As New cEtiqManager(typeEtiqEnum.product)
        Assert.True(reader.EtiqNameExists(name))
        Dim back As cEtiq = reader.LoadEtiq(id)
        Assert.Equal(name, back.name)
        Assert.Equal(typeEtiqEnum.product, back.utilisation)
        Assert.Equal(2, back.controlList.Count)
        Dim label As cProductDBLabel = back.controlList.OfType(Of cProductDBLabel).Single()
        ' The price field stores the pv type as its IntDBId.
        Assert.Equal(CInt(ProductLabelTypeEnum.pv), label.IntDBId)
        Assert.Single(back.controlList.OfType(Of cEtiqBarCode)())
        ' Opened in the editor window, the label keeps the size it prints at, and its fields theirs.
        Using frm As New Syvoza.Etiq.frmProductEditor
            ' Bounds are checked after Show. The field must keep the rectangle set in the editor,
            ' and its parent must be as wide as the page's label width converted from millimetres
            ' to pixels.
            Assert.True(frm.Initialize(back))
            frm.Show()
            Assert.Equal(New Drawing.Rectangle(150, 20, 120, 30), label.WindowsControl.Bounds)
            Assert.Equal(CV.MMToPix(gEtiqPageMgr.GetEtiqPage(back.pageId).etiqWidth), label.WindowsControl.Parent.Width)
        End Using
    End Sub

    <Fact>
    Public Sub LabelListIsPrintedToAPdfFileWithCodesAndPrices()
        ' A shop, an article in the shop's print list, and a back-office workstation whose default
        ' label is the editor's 14-per-sheet label.
        Dim idMag As Integer = TestDb.AddFournMag("Boutique Centre", 2)
        Dim idFourn As Integer = TestDb.AddFournMag("Fournisseur Nord", 1)
        ' The model price is 49.9 and the shop's StockMag price is 45.5. Only 45.5 is expected on
        ' the labels, so the shop price is the one printed.
        Dim idMod As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO Model (nom, idFourn, PA, PV) VALUES ('Pull marin', {0}, 20, 49.9); SELECT CAST(SCOPE_IDENTITY() AS int)", idFourn)))
        Dim idArt As Long = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod, codeB_EAN) VALUES ({0}, '3012345678901'); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod)))
        TestDb.Sql(String.Format("INSERT INTO StockMag (idArt, idMag, prixVente) VALUES ({0}, {1}, 45.5)", idArt, idMag))
        Dim idPoste As Integer = CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail étiquettes'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        TestDb.Sql(String.Format("INSERT INTO magView (idPoste, idMag) VALUES ({0}, {1})", idPoste, idMag))
        Syvoza.slBase.defs.MyPoste = New cPoste(idPoste)
        Syvoza.slCommun.defs.gMagSelector = New cMagSel

        Dim mgr As New cEtiqManager(typeEtiqEnum.Aucun)
        ' The label copied from the 14-per-sheet template is named after the new workstation, so
        ' each run has its own.
        Dim idEtiq As Integer = mgr.CopyEtiq("__T14__DEFAULT__", "_T14 " & idPoste)
        ' These workstation settings choose the label format, the label that prints and the sort
        ' of the list. They follow the copy because DefaultProductEtiq takes its id.
        Syvoza.slBase.defs.MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.Editeur
        Syvoza.slBase.defs.MyPoste.DefaultProductEtiq = idEtiq
        Syvoza.slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.idArt
        ' A quantity of 3 gives three labels of the article.
        Syvoza.slEtiq.Utils.AddEtiqToPrint(idMag, New Dictionary(Of Long, Integer) From {{idArt, 3}})

        Dim pdf As String = Path.Combine(Path.GetTempPath(), "etiq-list-" & Guid.NewGuid.ToString("N") & ".pdf")
        Dim texts As New List(Of String)
        Using driver As New DialogDriver
            ' The sheet starts at its first cell; the preview is saved as PDF and closed; the
            ' print list is then emptied.
            driver.On("frmStartEtiq", Sub(f)
                                          FormControls.Find(Of Button)(f, "btOK").PerformClick()
                                      End Sub)
            driver.On("frmPrev", Sub(f)
                                     ' The document is exported while the preview is still open,
                                     ' and its texts are gathered from the render tree before
                                     ' Close.
                                     Dim doc As C1PrintDocument = CType(CType(f, frmPrev).Document, C1PrintDocument)
                                     doc.Export(pdf)
                                     CollectTexts(doc.Body, texts)
                                     f.Close()
                                 End Sub)
            driver.On("frmDelEtiqConfirm", Sub(f) f.DialogResult = DialogResult.Yes)
            ' StartPrint blocks through the three modal dialogs in turn. The driver answers each
            ' one, and Seen shows they came in this order.
            cEtiqPrint.StartPrint(EtiqPrintOpt.Product, True, False)
            Assert.Equal({"frmStartEtiq", "frmPrev", "frmDelEtiqConfirm"}, driver.Seen)
        End Using

        ' Only the PDF signature is checked here; the content is checked through the collected
        ' texts.
        Assert.StartsWith("%PDF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf), 0, 4))
        ' Three labels of the article: its code and the shop's price.
        Assert.Equal(3, texts.Where(Function(t) t = CStr(idArt)).Count())
        Assert.Equal(3, texts.Where(Function(t) t = (45.5).ToString("C")).Count())
        Assert.Contains("Pull marin", texts)
        ' Answering Yes to the confirmation empties the shop's print list.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM EtiqPrint WHERE idMag = " & idMag)))
    End Sub

    <Fact>
    Public Sub LabelsGroupedByShopLeaveNoBlankSheetAfterAFullOne()
        ' Two shops: the first fills exactly one sheet of the 14-per-sheet label, the second has
        ' one label. Grouped by shop, the second shop starts the second sheet.
        Dim idMagA As Integer = TestDb.AddFournMag("Boutique Halles", 2)
        Dim idMagB As Integer = TestDb.AddFournMag("Boutique Port", 2)
        Dim idMod As Integer = CInt(TestDb.Sql("INSERT INTO Model (nom, PV) VALUES ('Chemise lin', 39); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        Dim idArt As Long = CLng(TestDb.Sql(String.Format("INSERT INTO Article (idMod) VALUES ({0}); SELECT CAST(SCOPE_IDENTITY() AS bigint)", idMod)))
        Dim idPoste As Integer = CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail magasins'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        TestDb.Sql(String.Format("INSERT INTO magView (idPoste, idMag) VALUES ({0}, {1}); INSERT INTO magView (idPoste, idMag) VALUES ({0}, {2})", idPoste, idMagA, idMagB))
        Syvoza.slBase.defs.MyPoste = New cPoste(idPoste)
        Syvoza.slCommun.defs.gMagSelector = New cMagSel
        Dim mgr As New cEtiqManager(typeEtiqEnum.Aucun)
        Dim idEtiq As Integer = mgr.CopyEtiq("__T14__DEFAULT__", "_T14G " & idPoste)
        ' The layout of the copied label gives the number of cells per sheet.
        Dim page As cEtiqPage = gEtiqPageMgr.GetEtiqPage(mgr.LoadEtiq(idEtiq).pageId)
        Syvoza.slBase.defs.MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.Editeur
        Syvoza.slBase.defs.MyPoste.DefaultProductEtiq = idEtiq
        Syvoza.slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.idArt
        Syvoza.slBase.defs.MyPoste.PrintEtiqGroupByMag = True
        ' Rows times columns labels for shop A fill exactly one sheet, so shop B's single label
        ' must start sheet two. A blank sheet in between would make the count three.
        Syvoza.slEtiq.Utils.AddEtiqToPrint(idMagA, New Dictionary(Of Long, Integer) From {{idArt, page.nbEtiqRow * page.nbEtiqCol}})
        Syvoza.slEtiq.Utils.AddEtiqToPrint(idMagB, New Dictionary(Of Long, Integer) From {{idArt, 1}})

        Dim pages As Integer = 0
        Using driver As New DialogDriver
            driver.On("frmStartEtiq", Sub(f) FormControls.Find(Of Button)(f, "btOK").PerformClick())
            driver.On("frmPrev", Sub(f)
                                     ' The page count is read from the preview's document before
                                     ' the form closes.
                                     pages = CType(CType(f, frmPrev).Document, C1PrintDocument).PageCount
                                     f.Close()
                                 End Sub)
            driver.On("frmDelEtiqConfirm", Sub(f) f.DialogResult = DialogResult.Yes)
            cEtiqPrint.StartPrint(EtiqPrintOpt.Product, True, False)
            Assert.Equal({"frmStartEtiq", "frmPrev", "frmDelEtiqConfirm"}, driver.Seen)
        End Using
        Assert.Equal(2, pages)
    End Sub

    ''' <summary>Prints through cEtiqPrint as the back office does, in preview saved to a PDF file.</summary>
    Private Shared Function PrintToPdf(opt As EtiqPrintOpt, ByRef seen As List(Of String)) As List(Of String)
        ' Each call gets a new GUID file name, so the parcel run and the loyalty run in one test
        ' never share a file.
        Dim pdf As String = Path.Combine(Path.GetTempPath(), "etiq-" & Guid.NewGuid.ToString("N") & ".pdf")
        Dim texts As New List(Of String)
        Using driver As New DialogDriver
            driver.On("frmStartEtiq", Sub(f) FormControls.Find(Of Button)(f, "btOK").PerformClick())
            driver.On("frmPrev", Sub(f)
                                     Dim doc As C1PrintDocument = CType(CType(f, frmPrev).Document, C1PrintDocument)
                                     doc.Export(pdf)
                                     CollectTexts(doc.Body, texts)
                                     f.Close()
                                 End Sub)
            driver.On("frmDelEtiqConfirm", Sub(f) f.DialogResult = DialogResult.Yes)
            ' frmSyvozaMessage is answered too, because the loyalty run shows it where the parcel
            ' run shows frmDelEtiqConfirm. Registering both lets one helper serve both runs.
            driver.On("frmSyvozaMessage", Sub(f) f.DialogResult = DialogResult.Yes)
            cEtiqPrint.StartPrint(opt, True, False)
            ' The Seen list is handed out by reference before Dispose and stays readable after the
            ' driver is disposed.
            seen = driver.Seen
        End Using
        Assert.StartsWith("%PDF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf), 0, 4))
        Return texts
    End Function

    <Fact>
    Public Sub ParcelAndLoyaltyCardListsArePrintedAndEmptied()
        Dim idMag As Integer = TestDb.AddFournMag("Boutique Gare", 2)
        Dim idPoste As Integer = CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail colis'); SELECT CAST(SCOPE_IDENTITY() AS int)"))
        TestDb.Sql(String.Format("INSERT INTO magView (idPoste, idMag) VALUES ({0}, {1})", idPoste, idMag))
        ' Colis takes its id explicitly here. Offsetting by the new workstation's id gives a fresh
        ' id on each run.
        Dim idColis As Long = 9000000 + idPoste
        TestDb.Sql(String.Format("INSERT INTO Colis (id, codeB_EAN, nom, pv, qtt, grille, colisage) VALUES ({0}, '2000000000015', 'Lot chemises', 120, 6, 'S M L', '2 2 2')", idColis))
        ' The card is in the print list through its printOpt value; after printing that value must
        ' be 0.
        Dim idCarte As Integer = CInt(TestDb.Sql(String.Format("INSERT INTO CarteFidel (idMag, intitule, nom, prenom, adr, printOpt) VALUES ({0}, 2, 'Martin', 'Claire', '1 rue Haute', {1}); SELECT CAST(SCOPE_IDENTITY() AS int)", idMag, CInt(EtiqPrintOpt.FidelNouveau))))
        Syvoza.slBase.defs.MyPoste = New cPoste(idPoste)
        Syvoza.slCommun.defs.gMagSelector = New cMagSel
        Dim mgr As New cEtiqManager(typeEtiqEnum.Aucun)
        ' Each default label is a copy of its template, named after the workstation.
        Syvoza.slBase.defs.MyPoste.DefaultColisEtiq = mgr.CopyEtiq("__COLIS__DEFAULT__", "_COLIS " & idPoste)
        Syvoza.slBase.defs.MyPoste.DefaultFidelEtiq = mgr.CopyEtiq("__FIDEL__DEFAULT__", "_FIDEL " & idPoste)

        ' Parcels: two labels of the parcel in the list, with its name and price; the list is then emptied.
        Syvoza.slEtiq.Utils.AddEtiqColisToPrint(idMag, idColis, 2)
        Dim seen As List(Of String) = Nothing
        Dim texts As List(Of String) = PrintToPdf(EtiqPrintOpt.Colis, seen)
        Assert.Equal({"frmStartEtiq", "frmPrev", "frmDelEtiqConfirm"}, seen)
        Assert.Equal(2, texts.Where(Function(t) t = "Lot chemises").Count())
        Assert.Equal(2, texts.Where(Function(t) t = (120).ToString("C")).Count())
        Assert.Equal(0, CInt(TestDb.Sql("SELECT COUNT(*) FROM ColisPrint WHERE idMag = " & idMag)))

        ' Loyalty cards: the new card is printed with its holder's name, then leaves the list.
        texts = PrintToPdf(EtiqPrintOpt.Fidel, seen)
        Assert.Equal({"frmStartEtiq", "frmPrev", "frmSyvozaMessage"}, seen)
        Assert.Contains("Mme Claire Martin", texts)
        ' printOpt back at 0 takes the card out of the loyalty list.
        Assert.Equal(0, CInt(TestDb.Sql("SELECT printOpt FROM CarteFidel WHERE id = " & idCarte)))
    End Sub

    ''' <summary>
    ''' The default loyalty label is chosen on the central workstation before any loyalty label
    ''' exists: declining the editor leaves nothing to choose, as loyalty labels have no file option.
    ''' </summary>
    <Fact>
    Public Sub DefaultLoyaltyLabelWithoutAnyLabelAndTheEditorDeclinedChoosesNothing()
        ' Deletes every label with utilisation 1 except the templates. In LIKE each underscore
        ' matches any single character, so names ending in DEFAULT followed by two characters are
        ' kept.
        TestDb.Sql("DELETE FROM Etiq WHERE utilisation = 1 AND nom NOT LIKE '%DEFAULT__'")
        Syvoza.slBase.defs.MyPoste = New cPoste(CInt(TestDb.Sql("INSERT INTO Poste (description) VALUES ('Détail central'); SELECT CAST(SCOPE_IDENTITY() AS int)")))
        Dim result As DialogResult
        Using driver As New DialogDriver
            driver.On("frmSyvozaMessage", Sub(f) f.DialogResult = DialogResult.No)
            ' Closes frmDefaultEtiq if it ever became visible. Seen holding only the message shows
            ' that it never did.
            driver.On("frmDefaultEtiq", Sub(f) f.Close())
            Using frm As New frmDefaultEtiq
                result = frm.ShowDialog(typeEtiqEnum.fidel)
            End Using
            Assert.Equal({"frmSyvozaMessage"}, driver.Seen)
        End Using
        ' Declining the editor ends ShowDialog with Abort, not with a chosen label.
        Assert.Equal(DialogResult.Abort, result)
    End Sub

    ''' <summary>
    ''' Walks the render tree depth first and adds each RenderText's text. Table cell contents are
    ''' reached through the table's cells as well as through its children. Only counts and
    ''' membership are checked, so the order of the texts is not relied on.
    ''' </summary>
    Private Shared Sub CollectTexts(ro As RenderObject, texts As List(Of String))
        If TypeOf ro Is RenderText Then texts.Add(CType(ro, RenderText).Text)
        If TypeOf ro Is RenderTable Then
            Dim t As RenderTable = CType(ro, RenderTable)
            For r As Integer = 0 To t.Rows.Count - 1
                For c As Integer = 0 To t.Cols.Count - 1
                    If t.Cells(r, c).RenderObject IsNot Nothing Then CollectTexts(t.Cells(r, c).RenderObject, texts)
                Next
            Next
        End If
        For Each child As RenderObject In ro.Children
            CollectTexts(child, texts)
        Next
    End Sub

End Class
