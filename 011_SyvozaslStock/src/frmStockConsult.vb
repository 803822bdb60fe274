' Shows one model's stock as a grid, optionally narrowed to a single colour or article, together
' with a detail panel for the selected cell. The caller sets ModeVente and then calls SetModelData
' before the ShowDialog overload. ShowDialog fills DSZoomStock, and the BeforeFill handler builds
' its filter from the ids stored by SetModelData. Selection events from UcCTLStock1 drive
' UcDetStockArt1, and edits in the detail panel flow back into the grid. OK writes modified stock
' rows through a stored procedure; in sale mode, a chosen article code is handed back through
' SelectedArtCode.
Imports Syvoza.slStVt
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmStockConsult
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

    ''' <summary>
    ''' Model, colour, size and length ids stored by SetModelData; BeforeFill reads idMod, idCoul
    ''' and idLong, and ShowDialog uses idTail and idLong to preselect a cell.
    ''' </summary>
    Private idMod As Integer
    Private idCoul As Integer
    Private idTail As Integer
    Private idLong As Integer

    Private windowsTitle As String
    ''' <summary>
    ''' Row of the last single-cell selection; ChangeEAN reads it, and btChangeEAN is enabled only
    ''' while a single selection is active.
    ''' </summary>
    Private currentArtRow As C1.Data.C1DataRow
    Private currentDisplayMode As CTLDisplayMode
    ''' <summary>
    ''' Assigned only in the non-model branch of ShowDialog, from the first row's idLong;
    ''' RefreshControlModel receives it both there and when the grouping changes.
    ''' </summary>
    Private isCTL As Boolean
    Private typeConsult As StockConsultType
    Private displayAllMag As Boolean
    ''' <summary>
    ''' Chosen in SetModelData from idArt: 0 gives MODELE, -1 gives COULEUR, and any other value
    ''' gives ARTICLE.
    ''' </summary>
    Private Enum StockConsultType
        MODELE = 0
        ARTICLE = 1
        COULEUR = 2
    End Enum

    Private _modeVente As Boolean
    ''' <summary>
    ''' When True, btVenteUseCode is shown, and zooming or using a code closes the form with OK and
    ''' SelectedArtCode set.
    ''' </summary>
    Public Property ModeVente() As Boolean
        Get
            Return _modeVente
        End Get
        Set(ByVal Value As Boolean)
            _modeVente = Value
        End Set
    End Property

    Private _selectedArtCode As Long
    ''' <summary>
    ''' Written only by UseSelectedCode, so the caller should read it only after the dialog returns
    ''' OK.
    ''' </summary>
    Public Property SelectedArtCode() As Long
        Get
            Return _selectedArtCode
        End Get
        Private Set(ByVal value As Long)
            _selectedArtCode = value
        End Set
    End Property

    ''' <summary>
    ''' Load runs during MyBase.ShowDialog, so ModeVente must already be set by the caller when it
    ''' reads the value here.
    ''' </summary>
    Private Sub frmStockConsult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If slBase.defs.MyPoste.IsCaisse Then
            btOK.Visible = False
            btCancel.Text = My.Resources.ButtonFermer
            btChangeEAN.Visible = False
        End If

        ' The missed-sale button appears when either extension DLL is present in the application's
        ' startup folder.
        btMissedSale.Visible = My.Computer.FileSystem.FileExists(Application.StartupPath & "\extAirtag.dll") OrElse _
            My.Computer.FileSystem.FileExists(Application.StartupPath & "\extMissedSales.dll")

        ' Printing is disabled only when the post has print preview turned off and no printer is
        ' installed.
        If ((Not slBase.defs.MyPoste.DispPrintPrev) AndAlso (Not slCommun.Utils.HasPrinterInstalled)) Then
            btPrint.Enabled = False
        End If

        btVenteUseCode.Visible = ModeVente
    End Sub

    Public Sub SetModelData(ByVal idMod As Integer)
        SetModelData(idMod, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Must be called before ShowDialog, because the fill filter reads these fields. For example,
    ''' idArt 1234 gives ARTICLE with 1234 in the title and hides btChangeEAN; idArt -1 gives
    ''' COULEUR; idArt 0 gives MODELE, and the title takes the value returned by
    ''' UcDetStockArt1.SetModelData.
    ''' </summary>
    Public Sub SetModelData(ByVal idMod As Integer, ByVal idArt As Long, ByVal idCoul As Integer, ByVal idTail As Integer, _
    ByVal idLong As Integer)
        Me.idMod = idMod
        Me.idCoul = idCoul
        Me.idLong = idLong
        Me.idTail = idTail
        If idArt <> 0 Then
            If idArt = -1 Then
                windowsTitle = My.Resources.TitleDetailDuStock
                typeConsult = StockConsultType.COULEUR
            Else
                windowsTitle = String.Format(My.Resources.TitleConsultationDuStockArticle0, idArt)
                btChangeEAN.Visible = False
                typeConsult = StockConsultType.ARTICLE
            End If
            UcDetStockArt1.SetModelData(idMod)
        Else
            typeConsult = StockConsultType.MODELE
            UcDetStockArt1.FixeCoulLong(False)
            windowsTitle = String.Format(My.Resources.TitleConsultationDuStockModele0, UcDetStockArt1.SetModelData(idMod))
        End If
        ' OnDisplayModeChange rebuilds the title the same way each time the display mode changes.
        Me.Text = windowsTitle & " - " & cbDisplayType.Text
    End Sub

    ''' <summary>
    ''' Returns Cancel without showing the form when the filtered fill yields no rows; otherwise it
    ''' sets up the grid, the display modes and the store label before showing the form modally.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal displayAllMag As Boolean) As DialogResult
        Me.displayAllMag = displayAllMag
        ' Storage locations are shown only when the view is limited to the selected stores and
        ' exactly one store is selected.
        If (Not displayAllMag) And slCommun.defs.gMagSelector.SelectedElemCount = 1 Then
            UcDetStockArt1.ShowEmplacement(True)
        Else
            UcDetStockArt1.ShowEmplacement(False)
        End If
        ' Fill raises BeforeFill, which adds the model, store, colour and length filters.
        Me.DSZoomStock.Fill()

        If dvZoomStock.Count = 0 Then
            SyvozaMessage.Show(My.Resources.CeModèleNAAucunArticleVisible, My.Resources.AffichageModèle)
            Return DialogResult.Cancel
        End If

        ' Model mode builds the full model grid. The other modes build an article grid limited to
        ' the stored colour and preselect the cell given by idTail and idLong.
        If typeConsult = StockConsultType.MODELE Then
            UcCTLStock1.SetData(dvZoomStock, idMod, True)
            UcCTLStock1.RefreshControlModel(isCTL)
            UcCTLStock1.SelectFirstCell()
            'refresh initial
        Else
            UcCTLStock1.SetData(dvZoomStock, idMod, Not displayAllMag)
            UcCTLStock1.RefreshControlArticle()
            UcCTLStock1.SelectStockCell(idTail, idLong)
            'refresh initial
            If CInt(dvZoomStock(0)("idLong")) <> 0 Then
                isCTL = True
                UcDetStockArt1.FixeCoul()
            Else
                isCTL = False
                UcDetStockArt1.FixeCoulLong(True)
            End If
        End If

        'remplir cbDisplay
        cbDisplayType.DisplayMember = "Value"
        cbDisplayType.ValueMember = "ID"
        ' Users who may not view purchase prices get the cash-register list of display modes.
        If slCommun.Utils.CanViewPA Then
            cbDisplayType.DataSource = slStVt.defs.displayModesStock
        Else
            cbDisplayType.DataSource = slStVt.defs.displayModesCaisse

        End If

        ' desactiver les modifs dans Stock
        UcCTLStock1.SetMode(ModeVisualisation.NORMAL)

        ' The label text also appears in the printed header for model mode.
        If displayAllMag Then
            lblMag.Text = My.Resources.ButtonTousMagasins
        Else
            lblMag.Text = slCommun.defs.gMagSelector.Title
            tTip.SetToolTip(Me.lblMag, lblMag.Text)
        End If

        btChangeGrouping.Visible = UcCTLStock1.CanChangeGrouping

        Me.SetIcon(My.Resources.StockDetail_16)

        Dim res As DialogResult = MyBase.ShowDialog()

        Return res
    End Function

    ''' <summary>
    ''' In article mode or all-stores mode, a zoom opens no further window and only hands back the
    ''' article in sale mode. A nested form is opened with displayAllMag True, so a zoom inside it
    ''' always takes this early exit and nesting stops at one level.
    ''' </summary>
    Private Sub ZoomArt(ByVal sender As Object, ByVal e As ZoomArticleEventArgs) Handles UcCTLStock1.ZoomArticle
        If typeConsult = StockConsultType.ARTICLE OrElse displayAllMag Then
            If ModeVente Then
                UseSelectedCode(e.IdArt)
            End If
            Exit Sub
        End If

        ' Looks up the colour, size and length of the zoomed article through output parameters and
        ' opens an article-level view across all stores.
        Using pe As New cProcExec("GetModFromArt")
        pe.AddParam("idArt", e.IdArt)
        pe.AddParam("idMod", 0, ParameterDirection.Output)
        pe.AddParam("idCoul", 0, ParameterDirection.Output)
        pe.AddParam("idTail", 0, ParameterDirection.Output)
        pe.AddParam("idLong", 0, ParameterDirection.Output)
        pe.Exec()

        Using frm As New frmStockConsult
            frm.ModeVente = ModeVente
            frm.SetModelData(idMod, e.IdArt, pe.IntParamValue("idCoul"), pe.IntParamValue("idTail"), pe.IntParamValue("idLong"))
            If frm.ShowDialog(True) = DialogResult.OK AndAlso ModeVente Then
                ' A code chosen in the nested form is passed on, so this form also closes with OK
                ' and hands the code to its own caller.
                If frm.SelectedArtCode <> 0 Then UseSelectedCode(frm.SelectedArtCode)
            End If
        End Using
        End Using
    End Sub

    ''' <summary>
    ''' Setting DialogResult and closing ends the modal ShowDialog, which then returns OK to the
    ''' caller.
    ''' </summary>
    Private Sub UseSelectedCode(ByVal selectedIdArt As Long)
        SelectedArtCode = selectedIdArt
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' A multiple selection shows combined colour, size and length info and disables the EAN
    ''' change, because ChangeEAN works on a single row.
    ''' </summary>
    Private Sub UcCTLStock1_SelectionInfo(ByVal sender As Object, ByVal e As SelectionInfoEventArgs) Handles UcCTLStock1.SelectionInfo
        If e.MultipleSel Then
            UcDetStockArt1.RefreshInfo(e.Couleur, e.Taille, e.Longueur)
            btChangeEAN.Enabled = False
        Else
            UcDetStockArt1.RefreshInfo(e.Row)
            currentArtRow = e.Row
            btChangeEAN.Enabled = True
        End If
    End Sub

    Private Sub UcCTLStock1_CleanSelectionInfo(ByVal sender As Object, ByVal e As EventArgs) Handles UcCTLStock1.CleanSelectionInfo
        UcDetStockArt1.CleanInfo()
        btChangeEAN.Enabled = False
    End Sub

    Private Sub UcCTLStock1_SelectionData(ByVal sender As Object, ByVal e As SelectionDataEventArgs) Handles UcCTLStock1.SelectionData
        UcDetStockArt1.RefreshData(e.Elem)
    End Sub

    Private Sub UcCTLStock1_CleanSelectionData(ByVal sender As Object, ByVal e As EventArgs) Handles UcCTLStock1.CleanSelectionData
        UcDetStockArt1.CleanData()
    End Sub

    ''' <summary>
    ''' Pushes a value edited in the detail panel back into the selected grid cells.
    ''' </summary>
    Private Sub UcDetStockArt1_ValueChanged(ByVal what As ElemStockPart, ByVal newVal As Object) Handles UcDetStockArt1.ValueChanged
        UcCTLStock1.SetSelectionHiddenValue(what, newVal)
    End Sub
    ''' <summary>
    ''' The database is updated first. A temporary RowFilter then updates every view row of that
    ''' article, one per store, and the filter is cleared afterwards. For example, article 1234 held
    ''' in three stores gives the filter "idArt=1234" and three updated rows. When EnterEAN returns
    ''' Nothing, nothing changes.
    ''' </summary>
    Private Sub ChangeEAN()
        Dim newEAN As String = slCommun.Utils.EnterEAN(CType(currentArtRow("couleur"), String), CType(currentArtRow("taille"), String), _
            CType(currentArtRow("codeb_EAN"), String))
        If newEAN IsNot Nothing Then
            SqlUtils.ExecSimpleProc("UpdateEAN", "id", CType(currentArtRow("idArt"), Long), "code", newEAN)
            dvZoomStock.RowFilter = "idArt=" & CStr(currentArtRow("idArt"))
            Dim i As Integer
            For i = 0 To dvZoomStock.Count - 1
                dvZoomStock(i)("codeB_EAN") = newEAN
            Next
            UcDetStockArt1.RefreshInfo(currentArtRow)
            dvZoomStock.RowFilter = ""
        End If
    End Sub

    ''' <summary>
    ''' A selected code of 0 is ignored and the form stays open.
    ''' </summary>
    Private Sub UseCode()
        Dim selectedCode As Long = UcCTLStock1.SelectedCode
        If UcCTLStock1.SelectedCode <> 0 Then UseSelectedCode(selectedCode)
    End Sub
    ''' <summary>
    ''' Cycles through the display modes, wrapping around: with three modes, index 2 goes back to 0.
    ''' </summary>
    Private Sub ChangeDisplayMode()
        If cbDisplayType.SelectedIndex = cbDisplayType.Items.Count - 1 Then
            cbDisplayType.SelectedIndex = 0
        Else
            cbDisplayType.SelectedIndex += 1
        End If
    End Sub

    Private Sub OnDisplayModeChange()
        currentDisplayMode = CType(cbDisplayType.SelectedValue, CTLDisplayMode)
        UcCTLStock1.ChangeDisplayMode(currentDisplayMode)
        Me.Text = windowsTitle & " - " & cbDisplayType.Text
    End Sub
    ''' <summary>
    ''' Flushes the grid's pending edits into the view before checking HasChanges. A single command
    ''' is reused: the placeholder values fix each parameter's type (0L as Long, 0D as Decimal), and
    ''' each modified row only swaps the values and runs the command. Setting DialogResult to OK
    ''' closes the modal form even when nothing changed.
    ''' </summary>
    Private Sub SaveData()
        UcCTLStock1.UpdateDataView()
        If Me.DSZoomStock.HasChanges Then
            Dim e As New cProcExec("UpdateStockArt")

            e.AddParam("idArt", 0L)
            e.AddParam("idMag", 0)
            e.AddParam("qte", 0D)
            e.AddParam("PV", 0D)
            e.AddParam("PVS", 0D)
            e.AddParam("PAM", 0D)
            e.AddParam("PA", 0D)
            e.AddParam("allee", "")
            e.AddParam("rangee", "")
            e.AddParam("hauteur", "")

            Dim i As Integer

            For i = 0 To dvZoomStock.Count - 1
                ' Only rows in the Modified state are sent; the stored procedure sees no other row
                ' states.
                If dvZoomStock(i).RowState = C1.Data.DataRowStateEnum.Modified Then
                    Dim row As C1.Data.C1DataRow = dvZoomStock(i)
                    e.ChangeParamValue("idArt", row("idArt"))
                    e.ChangeParamValue("idMag", row("idMag"))
                    e.ChangeParamValue("qte", row("qtt"))
                    e.ChangeParamValue("PV", row("PV"))
                    e.ChangeParamValue("PVS", row("PVSolde"))
                    e.ChangeParamValue("PAM", row("PAM"))
                    e.ChangeParamValue("PA", row("dernierPA"))
                    e.ChangeParamValue("allee", row("plcAllee"))
                    e.ChangeParamValue("rangee", row("plcRangee"))
                    e.ChangeParamValue("hauteur", row("plcHauteur"))
                    e.Exec()
                End If
            Next
            e.Dispose()
            e = Nothing
        End If

        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The print document must be started before PrintControl and ended after it; forcePreview
    ''' comes from the Shift key.
    ''' </summary>
    Private Sub ProcessPrint(ByVal forcePreview As Boolean)
        Dim printOpt As New slCommun.defs.CPrintOpt()
        With printOpt
            .docTitle = My.Resources.TitleImpressionDesStocks
            .orientation = slCommun.defs.EPrintMode.PM_PREVIEW

            UcCTLStock1.StartPrintDoc(printOpt)
            UcCTLStock1.PrintControl(forcePreview)
            UcCTLStock1.EndPrintMode()
        End With
    End Sub

    ''' <summary>
    ''' Adds a title to each printed grid: model mode also prints the store label, and article modes
    ''' print only the title. Any failure is rethrown wrapped in a SyvozaException with the
    ''' print-error title.
    ''' </summary>
    Private Sub UcCTLStock1_PrintingCTLHeader(ByVal sender As Object, ByVal e As PrintCTLHeaderEventArgs) Handles UcCTLStock1.PrintingCTLHeader
        tr.TraceFunctionEntry()
        Try
            If typeConsult = StockConsultType.MODELE Then
                tr.TraceMsg("Modele", TraceLevel.Verbose)
                e.GridPrinter.AddTitle(My.Resources.TitleEditionDuStockDetailModele)
                tr.TraceMsg("title ok", TraceLevel.Verbose)
                e.GridPrinter.AddText(lblMag.Text, CGridPrinter.PrintStyleEnum.Normal)
                tr.TraceMsg("Mag ok", TraceLevel.Verbose)
            Else
                tr.TraceMsg("Articles", TraceLevel.Verbose)
                e.GridPrinter.AddTitle(My.Resources.TitleEditionDuStockParNumero)
            End If
            If UcCTLStock1 Is Nothing Then
                tr.TraceMsg("ucCTLStock1 is nothing !", TraceLevel.Verbose)
            Else
                tr.TraceMsg("ucCTLStock1 is ok", TraceLevel.Verbose)
            End If
            UcCTLStock1.PrintModeleHeader(idMod)
        Catch ex As Exception
            Throw New cTools.SyvozaException(My.Resources.TitleErreurDImpression, ex)
        End Try
        tr.TraceFunctionExit()
    End Sub
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        SaveData()
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ProcessPrint((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    Private Sub btChangeEAN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeEAN.Click
        ChangeEAN()
    End Sub

    ''' <summary>
    ''' Function-key shortcuts: F5 prints, F4 cycles the display mode, F8 saves, F2 changes the EAN
    ''' and F3 uses the code. Each one checks its button's visibility and enabled state, so the keys
    ''' follow the same rules as the buttons.
    ''' </summary>
    Private Sub frmStockConsult_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F5 AndAlso btPrint.Enabled Then
            ProcessPrint(e.Shift)
            e.Handled = True
        ElseIf e.KeyCode = Keys.F4 Then
            ChangeDisplayMode()
            e.Handled = True
        ElseIf e.KeyCode = Keys.F8 And btOK.Visible And btOK.Enabled Then
            SaveData()
            e.Handled = True
        ElseIf e.KeyCode = Keys.F2 And btChangeEAN.Visible And btChangeEAN.Enabled Then
            ChangeEAN()
            e.Handled = True
        ElseIf e.KeyCode = Keys.F3 And btVenteUseCode.Visible And btVenteUseCode.Enabled Then
            UseCode()
            e.Handled = True
        End If
    End Sub

    Private Sub frmStockConsult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter is forwarded to the detail panel while it has focus, and the key is marked handled
        ' only if the panel says it used it.
        If e.KeyChar = vbCr AndAlso Me.ActiveControl Is UcDetStockArt1 Then
            e.Handled = UcDetStockArt1.HandleEnterKey()
        End If
    End Sub

    Private Sub cbDisplayType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDisplayType.SelectedIndexChanged
        OnDisplayModeChange()
    End Sub

    Private Sub btVenteUseCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVenteUseCode.Click
        UseCode()
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, the selected article is recorded as a missed sale for this post's
    ''' store at the current time; a selected code of 0 does nothing.
    ''' </summary>
    Private Sub btMissedSale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMissedSale.Click
        Dim artCode As Long = UcCTLStock1.SelectedCode
        If artCode <> 0 Then
            If SyvozaMessage.Show(String.Format(My.Resources.ConfirmezVousLAjoutDuCode0ÀLaListeDesVentesManquées, artCode), My.Resources.VentesManquées, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                SqlUtils.ExecSimpleProc("AddMissedSale", "idArt", artCode, "idMag", slBase.defs.MyPoste.IdMag, "missedDate", Now)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always filters by model and by store set: all stores visible to this post, or the stores the
    ''' current user has selected. Outside model mode, it also filters by colour and, when idLong is
    ''' non-zero, by length. For example, ARTICLE with idCoul 5 and idLong 0 adds only "idCoul = 5".
    ''' </summary>
    Private Sub DSZoomStock_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSZoomStock.BeforeFill
        e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName, "idMod=" & idMod))

        If displayAllMag Then
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName, "idMag in (select idMag from magView where idPoste=" & slBase.defs.MyPoste.PosteId & ")"))
        Else
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName, "idMag in (select id from filterMag where uid=" & slConnect.defs.gDBConfigMgr.userId & ")"))
        End If

        If typeConsult <> StockConsultType.MODELE Then
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName, "idCoul = " & idCoul))
            If idLong <> 0 Then e.Filter.Add(New C1.Data.FilterCondition(DSZoomStock, dvZoomStock.TableViewName, "idLong = " & idLong))
        End If
    End Sub

    Private Sub btChangeGrouping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeGrouping.Click
        ' A Static local in an instance method keeps its value across clicks for this form
        ' instance. Each click flips the grouping, and the button caption names the grouping that
        ' the next click will switch to.
        Static groupingMode As Boolean = False

        groupingMode = Not groupingMode
        UcCTLStock1.RefreshControlModel(isCTL, groupingMode)
        If groupingMode Then btChangeGrouping.Text = My.Resources.GrouperParCouleur Else btChangeGrouping.Text = My.Resources.GrouperParMagasin
    End Sub
End Class
