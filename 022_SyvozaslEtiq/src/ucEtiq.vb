' Hosts the visual editor for one label design and prints sheets of labels from it. Initialize
' sizes two nested panels from the label page in millimetres and loads the design's controls into
' the inner panel. A left click on that panel adds a control of the kind in currentEditMode, and a
' PickBox keeps track of the selected control. Events tell the host to show properties, to return
' to the selector or to react to a form change. Each print entry point fills a data view from a
' named data set and hands it to PrintList, which refreshes the design with one record at a time,
' renders the inner panel into grid cells and repeats cells for quantities.
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports C1.Win.C1FlexGrid
Imports C1.C1Report

Public Class ucEtiq

    ''' <summary>
    ''' Tracks the selected control on the panel; its pending changes count toward HasChanges and
    ''' its ControlFormChanged event is forwarded as ChangeControlForm.
    ''' </summary>
    Private WithEvents pb As New PickBox

    ''' <summary>
    ''' Label design being edited; set by Initialize and read by most methods, so Initialize must
    ''' run first.
    ''' </summary>
    Private etiq As cEtiq
    ''' <summary>
    ''' Set by the host: decides what a left click on the inner panel adds through AddControl; in
    ''' selector mode a click only clears the properties display.
    ''' </summary>
    Public currentEditMode As ctrlTypeEnum = ctrlTypeEnum.selector
    ''' <summary>
    ''' Passed to the factory for the design's usage when AddDBLabel creates a data-bound label.
    ''' </summary>
    Public currentDBLabelType As Integer

    ''' <summary>
    ''' Stays True until Initialize has loaded the stored controls, so AddControlToPanel raises no
    ''' DisplayProperties for each of them.
    ''' </summary>
    Private m_initializing As Boolean = True

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr

    Delegate Sub BackToSelectorEventHandler()
    Public Event BackToSelector As BackToSelectorEventHandler

    Delegate Sub DisplayPropertiesEventHandler(ByVal etiqCtrl As cEtiqControl)
    Public Event DisplayProperties As DisplayPropertiesEventHandler

    Delegate Sub ChangeControlFormEventHandler()
    Public Event ChangeControlForm As ChangeControlFormEventHandler

    ''' <summary>
    ''' Row count of the label page, copied in Initialize; PrintList and PrintPreview derive their
    ''' grid from it.
    ''' </summary>
    Private nbRowsToPrint As Integer

    Private m_etiqPage As cEtiqPage

    Public ReadOnly Property EtiqPage() As cEtiqPage
        Get
            Return m_etiqPage
        End Get
    End Property

    Private m_hasChanges As Boolean = False

    ''' <summary>
    ''' True when either this control or the pick box records an unsaved change; Or evaluates both
    ''' sides.
    ''' </summary>
    Public ReadOnly Property HasChanges() As Boolean
        Get
            Return m_hasChanges Or pb.HasChanges
        End Get
    End Property

    Public ReadOnly Property EtiqName() As String
        Get
            Return etiq.name
        End Get
    End Property

    ''' <summary>
    ''' Looks up the page by the design's pageId and returns False, leaving the layout untouched,
    ''' when none is found. Otherwise both panels take the label size converted from millimetres to
    ''' pixels, with the inner one anchored at the outer one's top-left. The stored controls are
    ''' then loaded while m_initializing is still True.
    ''' </summary>
    Public Function Initialize(ByVal _etiq As cEtiq) As Boolean
        etiq = _etiq

        m_etiqPage = gEtiqPageMgr.GetEtiqPage(etiq.pageId)
        If m_etiqPage Is Nothing Then
            Return False
        Else
            pnlEtiqFull.Width = CV.MMToPix(m_etiqPage.etiqWidth)
            pnlEtiqFull.Height = CV.MMToPix(m_etiqPage.etiqHeight)
            pnlEtiq.Left = 0
            pnlEtiq.Top = 0
            pnlEtiq.Width = pnlEtiqFull.Width
            nbRowsToPrint = m_etiqPage.nbEtiqRow
            pnlEtiq.Height = pnlEtiqFull.Height
            LoadControls()
            m_initializing = False
            Return True
        End If
    End Function

    Private Sub AddControlToPanel(ByVal etiqCtrl As cEtiqControl)
        pnlEtiq.Controls.Add(etiqCtrl.WindowsControl)
        ' Barcodes are passed False as the second argument and every other control True.
        pb.SelectControl(etiqCtrl.WindowsControl, etiqCtrl.etiqCtrlType <> ctrlTypeEnum.barCode)
        ' Clicks on the control go to SelectControl; RemoveControlFromPanel detaches this same
        ' handler.
        AddHandler etiqCtrl.WindowsControl.Click, AddressOf SelectControl
        m_hasChanges = True
        If Not m_initializing Then
            RaiseEvent DisplayProperties(etiqCtrl)
        End If
    End Sub

    ''' <summary>
    ''' Detaches the control and its click handler and clears the selection and the properties; the
    ''' caller removes the design entry and disposes the control.
    ''' </summary>
    Private Sub RemoveControlFromPanel(ByVal ctrl As Control)
        pnlEtiq.Controls.Remove(ctrl)
        RemoveHandler ctrl.Click, AddressOf SelectControl
        pb.UnselectControl()
        m_hasChanges = True
        RaiseEvent DisplayProperties(Nothing)
    End Sub

    ''' <summary>
    ''' Dispatches a click on the inner panel, at panel-relative coordinates, to the add method for
    ''' currentEditMode; an unknown mode throws.
    ''' </summary>
    Private Sub AddControl(ByVal x As Integer, ByVal y As Integer)
        Select Case currentEditMode
            Case ctrlTypeEnum.selector
                RaiseEvent DisplayProperties(Nothing)
            Case ctrlTypeEnum.label
                AddLabel(x, y)
            Case ctrlTypeEnum.dbLabel
                AddDBLabel(x, y)
            Case ctrlTypeEnum.barCode
                AddBarCode(x, y)
            Case ctrlTypeEnum.dbImage
                AddDBImage(x, y)
            Case Else
                Throw New System.NotImplementedException("Méthode non implémentée pour le type de contôle " & _
                                                         currentEditMode.ToString & ". Contactez Syvoza.")
        End Select
    End Sub

    Public Sub AddLabel(ByVal x As Integer, ByVal y As Integer)
        ' Nothing means the prompt returned no text, and then no control is created and nothing is
        ' added to the design.
        Dim newLabelText As String = cTools.GetInput(My.Resources.Resources.TxtEntrezLeTexte, 50)
        If Not newLabelText Is Nothing Then
            Dim ctrl As New Label
            Dim etiqCtrl As cEtiqLabel = etiq.NewEtiqLabel()

            ' The control is bound to its design entry first, then given its position and
            ' preferred size, and PreserveWindowsControl copies those settings back into the entry
            ' before the control goes on the panel.
            etiqCtrl.LoadWindowsControl(ctrl)
            ctrl.Name = etiqCtrl.CtrlName
            ctrl.Text = newLabelText
            ctrl.Left = x
            ctrl.Top = y
            ctrl.Width = ctrl.PreferredWidth
            ctrl.Height = ctrl.PreferredHeight
            ctrl.BackColor = Color.White
            etiqCtrl.PreserveWindowsControl()
            AddControlToPanel(etiqCtrl)
        End If
    End Sub

    Public Sub AddDBImage(ByVal x As Integer, ByVal y As Integer)
        Dim ctrl As New PictureBox
        Dim etiqCtrl As cEtiqDBImage = etiq.NewEtiqDBImage()

        etiqCtrl.LoadWindowsControl(ctrl)
        ctrl.Name = etiqCtrl.CtrlName
        ctrl.Left = x
        ctrl.Top = y
        ' A new image starts as a 20 by 20 pixel white box at the click point.
        ctrl.Width = 20
        ctrl.Height = 20
        ctrl.BackColor = Color.White
        etiqCtrl.PreserveWindowsControl()
        AddControlToPanel(etiqCtrl)
    End Sub

    Public Sub AddDBLabel(ByVal x As Integer, ByVal y As Integer)
        Dim ctrl As New Label
        Dim etiqCtrl As cBaseDBLabel = Nothing

        ' Picks the factory that matches the design's usage, so the new field is created for that
        ' record type.
        Select Case etiq.utilisation
            Case typeEtiqEnum.product
                etiqCtrl = etiq.NewProductDBLabel(currentDBLabelType)
            Case typeEtiqEnum.fidel
                etiqCtrl = etiq.NewFidelDBLabel(currentDBLabelType)
            Case typeEtiqEnum.artspe
                etiqCtrl = etiq.NewArtSpeDBLabel(currentDBLabelType)
            Case typeEtiqEnum.colis
                etiqCtrl = etiq.NewColisDBLabel(currentDBLabelType)
        End Select

        etiqCtrl.LoadWindowsControl(ctrl)
        ctrl.Name = etiqCtrl.CtrlName
        ' The label shows the field's display text as its content in the editor.
        ctrl.Text = etiqCtrl.GetDisplayText()
        ctrl.Left = x
        ctrl.Top = y
        ctrl.Width = ctrl.PreferredWidth
        ctrl.Height = ctrl.PreferredHeight
        ctrl.BackColor = Color.White
        etiqCtrl.PreserveWindowsControl()
        AddControlToPanel(etiqCtrl)
    End Sub

    Public Sub AddBarCode(ByVal x As Integer, ByVal y As Integer)
        Dim ctrl As New IDAutomation.Windows.Forms.LinearBarCode.Barcode
        Dim etiqCtrl As cEtiqBarCode = etiq.NewEtiqBarCode

        ' Symbology and zero margins are applied before the size is read, so w and h hold the size
        ' the barcode takes with those settings; they are reapplied after LoadWindowsControl.
        ctrl.SymbologyID = etiqCtrl.CodeType
        DefaultBarCodeInit(ctrl)
        Dim w As Integer = ctrl.Width, h As Integer = ctrl.Height

        etiqCtrl.LoadWindowsControl(ctrl)
        ctrl.Name = etiqCtrl.CtrlName
        ctrl.Left = x
        ctrl.Top = y
        ctrl.Width = w
        ctrl.Height = h
        ctrl.BackColor = Color.White
        etiqCtrl.PreserveWindowsControl()
        AddControlToPanel(etiqCtrl)
        ' After the barcode redraws, its state is preserved a second time and it is selected
        ' again, this time with True, unlike in AddControlToPanel.
        ctrl.Refresh()
        etiqCtrl.PreserveWindowsControl()
        pb.SelectControl(ctrl, True)
    End Sub

    Private Sub DefaultBarCodeInit(ByVal ctrl As IDAutomation.Windows.Forms.LinearBarCode.Barcode)
        ' Margins are given as centimetre strings, all zero, and the check character appears in
        ' the printed text.
        ctrl.TopMarginCM = "0"
        ctrl.LeftMarginCM = "0"
        ctrl.TextMarginCM = "0"
        ctrl.CheckCharacterInText = True
    End Sub

    ''' <summary>
    ''' Works on the pick box selection; nothing happens when nothing is selected or the user
    ''' answers No.
    ''' </summary>
    Public Sub DeleteCurrentControl()
        Dim Ctrl As Control = pb.GetSelectedControl()
        If Not Ctrl Is Nothing Then
            If SyvozaMessage.Show(My.Resources.Resources.TxtVoulezVousVraimentEffacerLeControleSelectionne, My.Resources.Resources.TitleConfirmationDEffacement, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                DialogResult.Yes Then
                ' The panel side is detached first, then the design entry is deleted by the
                ' control's Name, the same key GetEtiqControl uses elsewhere.
                RemoveControlFromPanel(Ctrl)
                etiq.DeleteControl(Ctrl.Name)
                Ctrl.Dispose()
                Ctrl = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a Windows control of the matching kind for each stored entry and puts it on the
    ''' panel; plain and data-bound labels both become Label. Each add sets m_hasChanges, so the
    ''' flag is reset once all are loaded, and the last selection is cleared. Called after
    ''' Initialize, it raises DisplayProperties for each entry; an unknown type throws and stops the
    ''' loading.
    ''' </summary>
    Public Sub LoadControls()
        For Each etiqCtrl As cEtiqControl In etiq.controlList
            Select Case etiqCtrl.etiqCtrlType
                Case ctrlTypeEnum.dbLabel, ctrlTypeEnum.label
                    Dim ctrl As New Label
                    etiqCtrl.LoadWindowsControl(ctrl)
                    AddControlToPanel(etiqCtrl)
                    ctrl.BackColor = Color.White
                Case ctrlTypeEnum.barCode
                    Dim ctrl As New IDAutomation.Windows.Forms.LinearBarCode.Barcode
                    etiqCtrl.LoadWindowsControl(ctrl)
                    ' Barcode defaults are applied after LoadWindowsControl here, so every loaded
                    ' barcode gets zero margins and the check character.
                    DefaultBarCodeInit(ctrl)
                    AddControlToPanel(etiqCtrl)
                    ctrl.BackColor = Color.White
                Case ctrlTypeEnum.dbImage
                    Dim ctrl As New PictureBox
                    etiqCtrl.LoadWindowsControl(ctrl)
                    AddControlToPanel(etiqCtrl)
                    ctrl.BackColor = Color.White
                Case Else
                    Throw New System.NotImplementedException("Méthode non implémentée pour le type de contôle " & _
                                                             etiqCtrl.etiqCtrlType.ToString & ". Contactez Syvoza.")
            End Select
        Next
        pb.UnselectControl()
        m_hasChanges = False
    End Sub

    ''' <summary>
    ''' Writes the state of each visible control back to its design entry and marks everything
    ''' saved. The selection is cleared and data-bound labels get their display text back first, so
    ''' a max-characters view is not what gets stored; hidden controls keep their earlier stored
    ''' state.
    ''' </summary>
    Public Sub PreserveControls()
        Dim c As Control
        pb.UnselectControl()
        DisplayNormalChars()
        For Each c In pnlEtiq.Controls
            If c.Visible Then
                etiq.GetEtiqControl(c.Name).PreserveWindowsControl()
            End If
        Next
        m_hasChanges = False
        pb.CancelChanges()
    End Sub

    ''' <summary>
    ''' Click handler for each control on the panel; properties are shown only when the pick box
    ''' accepts the selection, and focus moves to this control in both cases.
    ''' </summary>
    Private Sub SelectControl(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As Control = sender
        If pb.SelectControl(ctrl, True) Then
            RaiseEvent DisplayProperties(etiq.GetEtiqControl(ctrl.Name))
        End If
        Me.Select()
    End Sub

    Private Sub pb_ControlFormChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb.ControlFormChanged
        RaiseEvent ChangeControlForm()
    End Sub

    Public Sub RefreshControl()
        ' Counts as a change even when the refresh alters nothing.
        pb.RefreshControl()
        m_hasChanges = True
    End Sub

    ''' <summary>
    ''' Prints the queued product labels. When asked, a shop selection runs first and cancelling it
    ''' ends the call. If this workstation has no sort preference yet, the sort dialog is shown
    ''' before the sort is read. With EtiqPrintOnlyMyPoste only this workstation's idPoste rows are
    ''' loaded, and the list is deleted only when PrintList returns True.
    ''' </summary>
    Public Sub EtiqPrintProduct(ByVal previewMode As Boolean, ByVal showMagSelection As Boolean)
        tr.TraceFunctionEntry()

        If showMagSelection Then
            If Not gMagSelector.SelectMultiElem() Then
                tr.TraceFunctionExit()
                Exit Sub
            End If
        End If

        Cursor.Current = Cursors.WaitCursor
        Using DS As New C1.Data.C1DataSet
            DS.DataLibrary = "slDataLibrary"
            DS.DataSetDef = "DSEtiqPrint"
            DS.Locale = New System.Globalization.CultureInfo("fr-FR")
            DS.Name = "DSEtiqPrint"
            DS.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
            DS.FillOnRequest = False

            Using DV As New C1.Data.C1DataView
                DV.DataSet = DS
                DV.TableViewName = "EtiqPrintList"
                If MyPoste.PrintEtiqSort = PrintEtiqSort.undefined Then
                    Using Dialog As New frmOptEtiqSort
                        Dialog.ShowDialog()
                    End Using
                End If
                DV.Sort = Utils.GetEtiqListSort()
                If MyPoste.EtiqPrintOnlyMyPoste Then
                    DS.Fill(New C1.Data.FilterCondition(DS, DV.TableViewName, "idPoste=" & MyPoste.PosteId), False)
                Else
                    DS.Fill()
                End If
                ' An empty list only shows a message; PrintList needs at least one row because it
                ' reads the first row's shop value.
                If DV.Count = 0 Then
                    SyvozaMessage.Show(My.Resources.Resources.TxtAucuneEtiquetteAImprimer, My.Resources.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If PrintList(DV, previewMode) Then Utils.DeleteEtiqList()
                End If
            End Using
        End Using

        ' Puts data-bound labels back to their display text after the print run.
        DisplayNormalChars()
        Cursor.Current = Cursors.Default

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Loads only cards whose printOpt has every bit of the requested option: for an option worth 4
    ''' the filter reads "printOpt &amp; 4 = 4", so a row with 6 matches and one with 2 does not.
    ''' The option is passed to DeleteFidelPrintList after a completed print.
    ''' </summary>
    Public Sub EtiqPrintFidel(ByVal previewMode As Boolean, ByVal printOpt As EtiqPrintOpt)
        tr.TraceFunctionEntry()

        Cursor.Current = Cursors.WaitCursor
        Using DS As New C1.Data.C1DataSet
            DS.DataLibrary = "slDataLibrary"
            DS.DataSetDef = "DSFidelPrint"
            DS.Locale = New System.Globalization.CultureInfo("fr-FR")
            DS.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
            DS.FillOnRequest = False

            Using DV As New C1.Data.C1DataView
                DV.DataSet = DS
                DV.TableViewName = "FidelPrintList"
                DV.Sort = "mag, id"
                DS.Fill(New C1.Data.FilterCondition(DS, DV.TableViewName, String.Format("printOpt & {0} = {0}", CInt(printOpt))), False)
                If DV.Count = 0 Then
                    SyvozaMessage.Show(My.Resources.Resources.TxtAucuneCarteDeFideliteAImprimer, My.Resources.Resources.TitleImpression, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If PrintList(DV, previewMode) Then Utils.DeleteFidelPrintList(printOpt)
                End If
            End Using
        End Using

        DisplayNormalChars()
        Cursor.Current = Cursors.Default

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Prints the special articles sorted by libelle; nothing is deleted afterwards, and if the
    ''' design's usage is artspe, PrintList asks for no start cell.
    ''' </summary>
    Public Sub EtiqPrintArtSpe(ByVal previewMode As Boolean)
        tr.TraceFunctionEntry()

        Cursor.Current = Cursors.WaitCursor
        Using DS As New C1.Data.C1DataSet
            DS.DataLibrary = "slDataLibrary"
            DS.DataSetDef = "DSArtSpePrint"
            DS.Locale = New System.Globalization.CultureInfo("fr-FR")
            DS.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
            DS.FillOnRequest = False

            Using DV As New C1.Data.C1DataView
                DV.DataSet = DS
                DV.TableViewName = "ArtSpePrintList"
                DV.Sort = "libelle"
                DS.Fill()
                If DV.Count = 0 Then
                    SyvozaMessage.Show(My.Resources.Resources.AucunArticleÀImprimer, My.Resources.Resources.TitleImpression, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    PrintList(DV, previewMode)
                End If
            End Using
        End Using

        DisplayNormalChars()
        Cursor.Current = Cursors.Default

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Prints the parcel sheet view sorted by nom and deletes nothing afterwards; if the view has
    ''' no idPoste field, PrintList prints one copy per row.
    ''' </summary>
    Public Sub EtiqPrintPlancheColis(ByVal previewMode As Boolean)
        tr.TraceFunctionEntry()

        Cursor.Current = Cursors.WaitCursor
        Using DS As New C1.Data.C1DataSet
            DS.DataLibrary = "slDataLibrary"
            DS.DataSetDef = "DSColisPrint"
            DS.Locale = New System.Globalization.CultureInfo("fr-FR")
            DS.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
            DS.FillOnRequest = False

            Using DV As New C1.Data.C1DataView
                DV.DataSet = DS
                DV.TableViewName = "ColisPrintPlanche"
                DV.Sort = "nom"
                DS.Fill()
                If DV.Count = 0 Then
                    SyvozaMessage.Show(My.Resources.Resources.AucunColisÀImprimer, My.Resources.Resources.TitleImpression, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    PrintList(DV, previewMode)
                End If
            End Using
        End Using

        DisplayNormalChars()
        Cursor.Current = Cursors.Default

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Same flow as EtiqPrintProduct for the parcel list, but without the sort dialog: optional
    ''' shop selection, optional workstation filter, and DeleteColisList only after a completed
    ''' print.
    ''' </summary>
    Public Sub EtiqPrintColis(ByVal previewMode As Boolean, ByVal showMagSelection As Boolean)
        tr.TraceFunctionEntry()

        If showMagSelection Then
            If Not gMagSelector.SelectMultiElem() Then
                tr.TraceFunctionExit()
                Exit Sub
            End If
        End If

        Cursor.Current = Cursors.WaitCursor
        Using DS As New C1.Data.C1DataSet
            DS.DataLibrary = "slDataLibrary"
            DS.DataSetDef = "DSColisPrint"
            DS.Locale = New System.Globalization.CultureInfo("fr-FR")
            DS.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
            DS.FillOnRequest = False

            Using DV As New C1.Data.C1DataView
                DV.DataSet = DS
                DV.TableViewName = "ColisPrintList"
                DV.Sort = "nom"
                If MyPoste.EtiqPrintOnlyMyPoste Then
                    DS.Fill(New C1.Data.FilterCondition(DS, DV.TableViewName, "idPoste=" & MyPoste.PosteId), False)
                Else
                    DS.Fill()
                End If
                If DV.Count = 0 Then
                    SyvozaMessage.Show(My.Resources.Resources.AucunColisÀImprimer, My.Resources.Resources.TitleImpression, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If PrintList(DV, previewMode) Then Utils.DeleteColisList()
                End If
            End Using
        End Using

        DisplayNormalChars()
        Cursor.Current = Cursors.Default

        tr.TraceFunctionExit()
    End Sub

    Public Sub PrintPreview()
        ' Previews a full sheet of the current design: the inner panel is rendered once into cell
        ' 0,0 and that area is copied into every grid cell, 0,0 included; no data is read.
        Dim ep As New cEtiqPrinter(EtiqPage.usePrinter, EtiqPage.printerName)
        ep.SetEtiqPageFormat(nbRowsToPrint, EtiqPage.nbEtiqCol, EtiqPage.leftSpace, EtiqPage.topSpace, EtiqPage.etiqSpaceWidth, EtiqPage.etiqSpaceHeight, EtiqPage.etiqWidth, EtiqPage.etiqHeight)

        Dim etiqTable As C1.C1Preview.RenderTable = ep.PrepareEtiqTable()

        pb.UnselectControl()
        Dim etiqArea As C1.C1Preview.RenderArea = ep.AddEtiq(etiqTable, 0, 0, pnlEtiq)
        For I As Integer = 0 To nbRowsToPrint - 1
            For j As Integer = 0 To EtiqPage.nbEtiqCol - 1
                cEtiqPrinter.CopyEtiq(etiqTable, I, j, etiqArea)
            Next
        Next
        ep.LaunchPrintDoc(My.Resources.Resources.TitlePrevisualisationEtiquettes, True, 1)

        ep = Nothing
    End Sub

    ' Impression d'une série d'étiquettes 
    ' Param : 
    '       dv : DataView déjà chargé avec les enregistrements à imprimer   
    '       previewMode : prévisualisation
    ' Return true : succès / false : annulation de l'opération
    Private Function PrintList(ByVal dv As C1.Data.C1DataView, Optional ByVal previewMode As Boolean = False) As Boolean
        Dim startRow As Integer
        Dim startCol As Integer
        Dim cnt As Integer = 0
        Dim lastIndex As Integer
        Dim printQuantity As Boolean = False

        ' Last row index filled on each page; the start-cell dialog may lower it by one for every
        ' page.
        lastIndex = nbRowsToPrint - 1
        tr.TraceFunctionEntry()
        ' Compter le nombre d'étiquettes
        ' si etiquettes ->  quantite
        ' sinon -> 1
        cnt = 0
        tr.TraceMsg("Comptage du nombre d'etiq", TraceLevel.Verbose)
        ' A table with an idPoste field is treated as a quantity list, where cnt is the sum of
        ' quantite, e.g. rows with 3 and 5 give 8; otherwise each row counts once. cnt only feeds
        ' the dialogs; the copies printed come from the columns read in the loop.
        If dv.DataTable.Fields.IndexOf("idPoste") >= 0 Then
            ' Cas des Etiquettes (EtiqProduct et EtiqDivers) ou Colis
            tr.TraceMsg("Etiq / Colis", TraceLevel.Verbose)
            For i As Integer = 0 To dv.Count - 1
                cnt += CType(dv.Item(i).Item("quantite"), Integer)
            Next
            printQuantity = True

        Else
            ' Cas des Fidel / ArtSpe / Plancher Colis tout autre dataview
            tr.TraceMsg("Fidel /planche ArtSpé / planche colis", TraceLevel.Verbose)
            cnt = dv.Count
        End If
        tr.TraceVar("nbr", cnt, TraceLevel.Verbose)

        ' With a single row or column there is no start cell to choose: printing starts at 0,0 and
        ' only a confirmation with the count is asked, skipped in preview mode.
        If nbRowsToPrint = 1 OrElse EtiqPage.nbEtiqCol = 1 Then
            startRow = 0
            startCol = 0
            If Not previewMode Then
                If SyvozaMessage.Show(String.Format(My.Resources.Resources.TxtFormatConfirmezVousLeLancementDeLImpressionDe0Etiquettes, cnt), My.Resources.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    tr.TraceFunctionExit(False)
                    Return False
                End If
            End If
        Else
            ' The start-cell dialog is shown unless the usage is artspe, or colis on a list
            ' without quantities; when it is skipped, printing starts at 0,0 with no confirmation.
            If etiq.utilisation <> typeEtiqEnum.artspe AndAlso (etiq.utilisation <> typeEtiqEnum.colis Or printQuantity) Then
                Using f As New frmStartEtiq
                    If f.ShowDialog(nbRowsToPrint, EtiqPage.nbEtiqCol, cnt) = DialogResult.Cancel Then
                        tr.TraceFunctionExit(False)
                        Return False
                    End If
                    ' The dialog returns 1-based positions: on an 8 by 3 sheet, row 2 and column 3
                    ' give startRow 1 and startCol 2, so the first page starts at its second row,
                    ' last cell; with SkipLastRow every page then stops at row 6 instead of 7.
                    startRow = f.FirstRow - 1
                    startCol = f.FirstCol - 1
                    If f.SkipLastRow Then
                        lastIndex -= 1
                    End If
                End Using
            End If
        End If

        pb.UnselectControl()
        Dim ep As New cEtiqPrinter(EtiqPage.usePrinter, EtiqPage.printerName)
        ep.SetEtiqPageFormat(nbRowsToPrint, EtiqPage.nbEtiqCol, EtiqPage.leftSpace, EtiqPage.topSpace, EtiqPage.etiqSpaceWidth, EtiqPage.etiqSpaceHeight, EtiqPage.etiqWidth, EtiqPage.etiqHeight)

        Dim row As Integer
        Dim col As Integer

        Const allEtiq As Integer = -1
        ' Starts before the first record; each new label increments it before use.
        Dim etiqIndex As Integer = allEtiq

        Dim etiqArea As C1.C1Preview.RenderArea = Nothing
        ' Cells still to fill with the current record; once it drops to 0, the next cell fetches
        ' the next record.
        Dim copyNb As Integer = 0
        Dim skipMag As Boolean = False
        ' Column 2 of each row holds the value compared for PrintEtiqGroupByMag; reading row 0
        ' needs a non-empty view.
        Dim lastMag As String = CStr(dv.Item(0).Item(2))

        ' Each pass fills one page grid. The loop ends only through Exit Do, when a cell needs a
        ' new record and none is left, so the cells after the last label stay empty.
        Do
            Dim etiqTable As C1.C1Preview.RenderTable = ep.PrepareEtiqTable()

            For row = startRow To lastIndex
                For col = startCol To EtiqPage.nbEtiqCol - 1

                    ' Trace with quantity 3: the first cell refreshes the design and renders it
                    ' (copyNb 3, then 2), the next two cells copy that render (1, then 0), and the
                    ' fourth cell takes the next record. With skipMag set, the record already
                    ' fetched on the previous page is used without advancing.
                    If copyNb <= 0 OrElse skipMag Then
                        If skipMag Then
                            skipMag = False
                        Else
                            etiqIndex += 1
                            If etiqIndex >= dv.Count Then
                                Exit Do
                            Else
                                ' Propriété PrintEtiqGroupByMag : changement de page à chaque nouveau magasin
                                If lastMag <> CStr(dv.Item(etiqIndex).Item(2)) AndAlso MyPoste.PrintEtiqGroupByMag Then
                                    ' On a shop change, unless nothing has been placed on this page
                                    ' yet, both the column and row loops are left, so the rest of
                                    ' the page stays empty and the new shop starts at the top-left
                                    ' cell of the next page. copyNb is not decremented on this path.
                                    lastMag = CStr(dv.Item(etiqIndex).Item(2))
                                    If row <> startRow OrElse col <> startCol Then
                                        skipMag = True
                                        Exit For
                                    End If
                                End If
                            End If
                        End If

                        ' Calcul du nombre d'étiquette à imprimer
                        If printQuantity Then
                            ' The copy count comes from column 18 for product designs and from
                            ' column 6 for colis designs; any other usage leaves copyNb as it was.
                            Select Case etiq.utilisation
                                Case Is = typeEtiqEnum.product
                                    copyNb = dv.Item(etiqIndex).Item(18)
                                Case typeEtiqEnum.colis
                                    copyNb = dv.Item(etiqIndex).Item(6)
                            End Select
                        Else
                            copyNb = 1
                        End If


                        ' The design is refreshed with the record before the panel is rendered, so
                        ' the render carries its values; CopyEtiq later repeats that render.
                        etiq.RefreshData(dv.Item(etiqIndex))
                        etiqArea = ep.AddEtiq(etiqTable, row, col, pnlEtiq)
                    Else
                        cEtiqPrinter.CopyEtiq(etiqTable, row, col, etiqArea)
                    End If
                    copyNb -= 1
                Next
                ' Only the first row of the first page starts at startCol; each later row starts
                ' at column 0.
                startCol = 0
                If skipMag Then
                    Exit For
                End If
            Next

            ' Later pages start at row 0. When printing for real with printSeparatePages, each
            ' finished page is sent as its own document and the printer content is cleared before
            ' the next one.
            startRow = 0
            If Not previewMode Then
                If EtiqPage.printSeparatePages Then
                    ep.LaunchPrintDoc(My.Resources.Resources.TitleImpressionEtiquettes, False, 1)
                    ep.ClearContent()
                End If
            End If
        Loop

        ' Sends what ep still holds: the whole run, or with separate pages only the page in
        ' progress when the records ran out; previewMode is passed through.
        ep.LaunchPrintDoc(My.Resources.Resources.TitleImpressionEtiquettes, previewMode, 1)

        ep = Nothing

        tr.TraceFunctionExit(True)
        Return True
    End Function

    Public Sub ResizeControlToMin()
        ' Fits this control to the label with an 8-pixel margin on each side and 16 above and
        ' below, e.g. a 200 by 100 label gives 216 by 132.
        Me.Width = pnlEtiqFull.Width + 16
        Me.Height = pnlEtiqFull.Height + 32
        pnlEtiqFull.Left = 8
        pnlEtiqFull.Top = 16
    End Sub

    Public Sub CenterEtiq()
        ' Centres with integer division, e.g. width 301 and panel 200 give Left 50; when the
        ' control is not larger, the panel is pinned to 0 on that axis.
        If Me.Width > pnlEtiqFull.Width Then
            pnlEtiqFull.Left = (Me.Width - pnlEtiqFull.Width) \ 2
        Else
            pnlEtiqFull.Left = 0
        End If
        If Me.Height > pnlEtiqFull.Height Then
            pnlEtiqFull.Top = (Me.Height - pnlEtiqFull.Height) \ 2
        Else
            pnlEtiqFull.Top = 0
        End If
    End Sub

    Public Sub DisplayMaxChars()
        ' Swaps each data-bound label's text for its GetMaxChars text, which DisplayNormalChars
        ' reverses; a control with an empty Name is skipped because a length of 0 converts to
        ' False.
        For Each c As Control In pnlEtiq.Controls
            If c.Name.Length Then
                If etiq.GetEtiqControl(c.Name).etiqCtrlType = ctrlTypeEnum.dbLabel Then
                    c.Text = CType(etiq.GetEtiqControl(c.Name), cBaseDBLabel).GetMaxChars()
                End If
            End If
        Next
    End Sub

    Public Sub DisplayNormalChars()
        ' Called by printing and by PreserveControls so that a max-characters view does not
        ' remain.
        For Each c As Control In pnlEtiq.Controls
            If c.Name.Length Then
                If etiq.GetEtiqControl(c.Name).etiqCtrlType = ctrlTypeEnum.dbLabel Then
                    c.Text = CType(etiq.GetEtiqControl(c.Name), cBaseDBLabel).GetDisplayText()
                End If
            End If
        Next
    End Sub


    Private Sub pnlEtiq_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
            pnlEtiq.MouseDown
        ' A left click clears the selection, adds a control of the current mode at the click
        ' point, then tells the host to go back to selector mode, so each tool choice places one
        ' control.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            pb.UnselectControl()
            AddControl(e.X, e.Y)
            RaiseEvent BackToSelector()
        End If
    End Sub

    Private Sub pnlEtiqFull_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlEtiqFull.MouseDown
        ' Clicks on the outer panel that miss the inner panel only clear the selection and
        ' properties, and only in selector mode.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso currentEditMode = ctrlTypeEnum.selector Then
            pb.UnselectControl()
            RaiseEvent DisplayProperties(Nothing)
        End If
    End Sub

    Private Sub ucEtiq_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the label centred whenever the control is resized.
        CenterEtiq()
    End Sub

    ''' <summary>
    ''' The label is shown at its printed size (millimetres at the screen's DPI, its fields in
    ''' those pixels): the editor window's font scaling (AutoScaleBaseSize) leaves it as it is.
    ''' The zoom scales it through Scale(SizeF).
    ''' </summary>
    Protected Overrides Sub ScaleCore(ByVal dx As Single, ByVal dy As Single)
    End Sub


End Class
