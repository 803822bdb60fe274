' Shows the per-store alarm thresholds (levels 1 to 3) for one model's articles in a grid control,
' with a detail panel beside it, and lets the user edit and save them. Callers must call
' SetModelData first, which stores the model, colour, size and length ids and picks the
' consultation type. They then call ShowDialog(Boolean), which fills the dataset (the BeforeFill
' handler builds its filter from those ids), prepares the grid, display modes and store label, and
' shows the form. Grid selection events feed the detail panel, and the level buttons and
' display-mode combo redraw the grid and title. Saving sends each modified row to UpdateSeuilArt,
' one call per row.
Imports Syvoza.slStVt
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slConnect


Public Class frmSeuilConsult
    Inherits frmBaseDlg

    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr

    Private idMod As Integer
    Private idCoul As Integer
    Private idTail As Integer
    Private idLong As Integer
    Private windowsTitle As String
    Private currentArtRow As C1.Data.C1DataRow
    Private currentDisplayMode As CTLDisplayMode
    ''' <summary>
    ''' Set only in the non-model branch of ShowDialog. In the model branch RefreshControlModel
    ''' reads it while it still holds its initial False on a first show.
    ''' </summary>
    Dim isCTL As Boolean = False
    Private typeConsult As SeuilConsultType

    ''' <summary>
    ''' Stored by ShowDialog before DSZoomSeuil.Fill because DSZoomSeuil_BeforeFill reads it to
    ''' choose the store filter.
    ''' </summary>
    Private displayAllMag As Boolean

    Dim _startDisplay As CTLDisplayMode = CTLDisplayMode.dspSeuilHMP

    Public Property StartDisplay() As CTLDisplayMode
        Get
            Return _startDisplay
        End Get
        Set(ByVal value As CTLDisplayMode)
            _startDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the grid control. The setter only checks a radio button, and that button's
    ''' CheckedChanged handler pushes the level to the grid. Values other than 1, 2 or 3 are
    ''' ignored.
    ''' </summary>
    Public Property Level() As Integer
        Get
            Return UcCTLSeuil1.Level
        End Get
        Set(ByVal Value As Integer)
            Select Case Value
                Case 1
                    rbLevel1.Checked = True
                Case 2
                    rbLevel2.Checked = True
                Case 3
                    rbLevel3.Checked = True
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Keeps the grid and the detail panel in step. ShowDialog also reads it to choose the
    ''' display-mode list, so set it before showing.
    ''' </summary>
    Public Property UseQteCom() As Boolean
        Get
            Return UcCTLSeuil1.UseQteCom
        End Get
        Set(ByVal Value As Boolean)
            UcCTLSeuil1.UseQteCom = Value
            UcDetSeuilArt1.UseQteCom = Value
        End Set
    End Property

    Public WriteOnly Property ModeVisu() As ModeVisualisation
        Set(ByVal Value As ModeVisualisation)
            UcCTLSeuil1.SetMode(Value)
        End Set
    End Property

    Private Sub frmSeuilConsult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Printing stays possible when print preview is allowed on this workstation, even if no
        ' printer is installed.
        If Not slBase.defs.MyPoste.DispPrintPrev AndAlso Not slCommun.Utils.HasPrinterInstalled Then
            btPrint.Enabled = False
        End If

        SetIcon(My.Resources.StockSeuil_16)
    End Sub

    ''' <summary>
    ''' idArt selects the mode. 0 means model entry (editable), -1 means colour detail, and any
    ''' other value means article consultation. For example, SetModelData(12, 345) sets ARTICLE and
    ''' the title "Consultation des seuils / article 345". The title takes the combo text as it
    ''' stands at this moment.
    ''' </summary>
    Public Sub SetModelData(ByVal idMod As Integer, Optional ByVal idArt As Int64 = 0, Optional ByVal idCoul As Integer = 0, Optional ByVal idTail As Integer = 0, Optional ByVal idLong As Integer = 0)
        Me.idMod = idMod
        Me.idCoul = idCoul
        Me.idLong = idLong
        Me.idTail = idTail
        If idArt <> 0 Then
            If idArt = -1 Then
                windowsTitle = "Détail des seuils"
                typeConsult = SeuilConsultType.COULEUR
            Else
                windowsTitle = "Consultation des seuils / article " & idArt
                typeConsult = SeuilConsultType.ARTICLE
            End If

            UcDetSeuilArt1.SetModelData(idMod)
        Else
            typeConsult = SeuilConsultType.MODELE
            UcDetSeuilArt1.FixeCoulLong(False)
            ' SetModelData returns the model name, which is shown in the title.
            Dim nomMod As String = UcDetSeuilArt1.SetModelData(idMod)
            windowsTitle = "Saisie des seuils / modèle " & nomMod
        End If

        Me.Text = windowsTitle & " - " & cbDisplayType.Text
    End Sub

    ''' <summary>
    ''' Store displayAllMag before Fill, because the fill filter depends on it.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal displayAllMag As Boolean) As DialogResult
        Me.displayAllMag = displayAllMag

        DSZoomSeuil.Fill()
        Select Case typeConsult
            Case SeuilConsultType.MODELE
                UcCTLSeuil1.SetData(dvZoomSeuil, idMod, True)
                UcCTLSeuil1.RefreshControlModel(isCTL)
                UcCTLSeuil1.SelectFirstCell()
            Case Else
                ' Outside model mode the third argument follows the store scope, whereas the model
                ' branch always passes True.
                UcCTLSeuil1.SetData(dvZoomSeuil, idMod, Not displayAllMag)
                UcCTLSeuil1.RefreshControlArticle()
                UcCTLSeuil1.SelectCell(idTail)
                ' Article consultation is read-only. Hiding OK also blocks saving with F8, because
                ' the F8 handler checks btOK.Visible.
                If typeConsult = SeuilConsultType.ARTICLE Then
                    btOK.Visible = False
                    btCancel.Text = "Fermer"
                End If
                ' The first row decides the case. A non-zero idLong means rows carry a length, so
                ' only the colour is fixed in the detail panel; otherwise both colour and length
                ' are fixed. An empty view takes the second branch.
                If dvZoomSeuil.Count > 0 AndAlso CInt(dvZoomSeuil(0).Item("idLong")) <> 0 Then
                    isCTL = True
                    UcDetSeuilArt1.FixeCoul()
                Else
                    isCTL = False
                    UcDetSeuilArt1.FixeCoulLong(True)
                End If
        End Select

        cbDisplayType.DisplayMember = "Value"
        cbDisplayType.ValueMember = "ID"
        If UseQteCom Then
            cbDisplayType.DataSource = defs.displayModesSeuilCom
        Else
            cbDisplayType.DataSource = defs.displayModesSeuil
        End If
        ' Changing the selection raises SelectedIndexChanged, which runs OnDisplayModeChange and
        ' sets the grid mode and title.
        cbDisplayType.SelectedValue = CInt(StartDisplay)

        If displayAllMag Then
            lblMag.Text = "Tous magasins"
        Else
            lblMag.Text = slCommun.defs.gMagSelector.Title
            tTip.SetToolTip(lblMag, lblMag.Text)
        End If

        Return Me.ShowDialog
    End Function

    ''' <summary>
    ''' A multiple selection sends only colour, size and length to the panel. A single selection
    ''' sends the whole row and keeps it in currentArtRow.
    ''' </summary>
    Private Sub UcCTLSeuil1_SelectionInfo(ByVal sender As Object, ByVal e As Syvoza.slStVt.SelectionInfoEventArgs) Handles UcCTLSeuil1.SelectionInfo
        If e.MultipleSel Then
            UcDetSeuilArt1.RefreshInfo(e.Couleur, e.Taille, e.Longueur, Nothing, Nothing)
        Else
            UcDetSeuilArt1.RefreshInfo(e.Row)
            currentArtRow = e.Row
        End If
    End Sub

    Private Sub UcCTLSeuil1_CleanSelectionInfo(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcCTLSeuil1.CleanSelectionInfo
        UcDetSeuilArt1.CleanInfo()
    End Sub

    Private Sub UcCTLSeuil1_SelectionData(ByVal sender As Object, ByVal e As Syvoza.slStVt.SelectionDataEventArgs) Handles UcCTLSeuil1.SelectionData
        UcDetSeuilArt1.RefreshData(DirectCast(e.Elem, defs.gridElemSeuil))
    End Sub

    Private Sub UcCTLSeuil1_CleanSelectionData(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcCTLSeuil1.CleanSelectionData
        UcDetSeuilArt1.CleanData()
    End Sub

    ''' <summary>
    ''' Cycles through the modes on F4. With four entries and index 3 selected, the selection wraps
    ''' to 0.
    ''' </summary>
    Private Sub ChangeDisplayMode()
        If cbDisplayType.SelectedIndex = cbDisplayType.Items.Count - 1 Then
            cbDisplayType.SelectedIndex = 0
        Else
            cbDisplayType.SelectedIndex += 1
        End If
    End Sub

    ''' <summary>
    ''' The stock mode title has no level. Other modes append the level, giving for example
    ''' "&lt;title&gt; - &lt;mode text&gt; 2".
    ''' </summary>
    Private Sub OnDisplayModeChange()
        currentDisplayMode = CInt(cbDisplayType.SelectedValue)
        UcCTLSeuil1.ChangeDisplayMode(currentDisplayMode, True)
        If currentDisplayMode = CTLDisplayMode.dspStock Then
            Text = windowsTitle & " - " & cbDisplayType.Text
        Else
            Text = windowsTitle & " - " & cbDisplayType.Text & " " & UcCTLSeuil1.Level
        End If
    End Sub

    Private Sub SaveData()
        ' Pushes pending grid edits into the view first, so that HasChanges and RowState reflect
        ' them.
        UcCTLSeuil1.UpdateDataView()
        If DSZoomSeuil.HasChanges Then
            Dim i As Integer
            Dim r As C1.Data.C1DataRow
            ' Parameters are declared once with placeholder values, and their values are replaced
            ' for each Modified row before each Exec. Rows in any other state are not sent.
            Using exec As New cProcExec("UpdateSeuilArt")
                ' 0L types idArt as Int64, while the other parameters are Integer.
                exec.AddParam("idArt", 0L)
                exec.AddParam("idMag", 0)
                exec.AddParam("alarm1", 0)
                exec.AddParam("alarm2", 0)
                exec.AddParam("alarm3", 0)
                For i = 0 To dvZoomSeuil.Count - 1
                    If dvZoomSeuil.Item(i).RowState = C1.Data.DataRowStateEnum.Modified Then
                        r = dvZoomSeuil.Item(i)
                        exec.ChangeParamValue("idArt", r.Item("idArt"))
                        exec.ChangeParamValue("idMag", r.Item("idMag"))
                        exec.ChangeParamValue("alarm1", r.Item("alarm1"))
                        exec.ChangeParamValue("alarm2", r.Item("alarm2"))
                        exec.ChangeParamValue("alarm3", r.Item("alarm3"))
                        exec.Exec()
                    End If
                Next
            End Using
        End If
        ' Set even when nothing changed, which closes the modal dialog with OK.
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The order is required: start the print document, print the grid, then leave print mode.
    ''' forcePreview comes from the Shift key.
    ''' </summary>
    Private Sub ProcessPrint(ByVal forcePreview As Boolean)
        Dim printOpt As New slCommun.defs.CPrintOpt
        printOpt.docTitle = "Impression des seuils"
        printOpt.orientation = slCommun.defs.EPrintMode.Paysage
        UcCTLSeuil1.StartPrintDoc(printOpt)
        UcCTLSeuil1.PrintControl(forcePreview)
        UcCTLSeuil1.EndPrintMode()
    End Sub

    ''' <summary>
    ''' Adds a title that depends on the mode, plus the store label in model mode, before the grid's
    ''' model header. Any exception is wrapped in a SyvozaException carrying a print error message.
    ''' </summary>
    Private Sub UcCTLSeuil1_PrintingCTLHeader(ByVal sender As System.Object, ByVal e As Syvoza.slStVt.PrintCTLHeaderEventArgs) Handles UcCTLSeuil1.PrintingCTLHeader
        tr.TraceFunctionEntry(False)
        Try
            If typeConsult = SeuilConsultType.MODELE Then
                e.GridPrinter.AddText("Edition des seuils. Détail modèle", CGridPrinter.PrintStyleEnum.GrTitre1)
                e.GridPrinter.AddText(lblMag.Text, CGridPrinter.PrintStyleEnum.GrTitre2)
            Else
                e.GridPrinter.AddText("Edition des seuils par numéro", CGridPrinter.PrintStyleEnum.GrTitre1)
            End If
            If UcCTLSeuil1 Is Nothing Then
                tr.TraceMsg("UcCTLSeuil1 is nothing !", TraceLevel.Verbose)
            Else
                tr.TraceMsg("UcCTLSeuil1 is ok", TraceLevel.Verbose)
            End If
            UcCTLSeuil1.PrintModeleHeader(idMod)
        Catch ex As Exception
            Throw New cTools.SyvozaException("Erreur d'impression:", ex)
        End Try
        tr.TraceFunctionExit()
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        SaveData()
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ProcessPrint((ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    ''' <summary>
    ''' F5 prints (Shift forces preview) only when printing is enabled. F4 cycles display modes. F8
    ''' saves only when OK is visible and enabled. Escape cancels only when the grid is not editing,
    ''' so it does not close the form during a cell edit. F6 and F7 match but do nothing.
    ''' </summary>
    Private Sub frmStockConsult_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F5
                If btPrint.Enabled Then
                    ProcessPrint(e.Shift)
                End If
                e.Handled = True
            Case Keys.F4
                ChangeDisplayMode()
                e.Handled = True
            Case Keys.F8
                If btOK.Visible And btOK.Enabled Then
                    SaveData()
                    e.Handled = True
                End If
            Case Keys.Escape
                If Not UcCTLSeuil1.isEditing Then
                    DialogResult = DialogResult.Cancel
                    e.Handled = True
                End If
            Case Keys.F6
            Case Keys.F7
        End Select
    End Sub

    Private Sub cbDisplayType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDisplayType.SelectedIndexChanged
        OnDisplayModeChange()
    End Sub

    ''' <summary>
    ''' While the form is hidden, for example when Level is set before ShowDialog, only the level is
    ''' stored; the display refresh comes later from the combo.
    ''' </summary>
    Private Sub rbLevel1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLevel1.CheckedChanged
        UcCTLSeuil1.Level = 1
        If Visible Then
            OnDisplayModeChange()
        End If
    End Sub

    Private Sub rbLevel2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLevel2.CheckedChanged
        UcCTLSeuil1.Level = 2
        If Visible Then
            OnDisplayModeChange()
        End If
    End Sub

    Private Sub rbLevel3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLevel3.CheckedChanged
        UcCTLSeuil1.Level = 3
        If Visible Then
            OnDisplayModeChange()
        End If
    End Sub

    Private Sub DSZoomSeuil_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSZoomSeuil.BeforeFill
        ' The model filter always applies. The store scope is either every store of this
        ' workstation (magView) or the stores selected by the current user (filterMag).
        e.Filter.Add(New C1.Data.FilterCondition(DSZoomSeuil, dvZoomSeuil.TableViewName, "idMod=" & idMod))
        If displayAllMag Then
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomSeuil, dvZoomSeuil.TableViewName, "idMag in (select idMag from magView where idPoste=" & slBase.defs.MyPoste.PosteId & ")"))
        Else
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomSeuil, dvZoomSeuil.TableViewName, "idMag in (select id from filterMag where uid=" & slConnect.defs.gDBConfigMgr.userId & ")"))
        End If

        ' Outside model mode the rows are narrowed to the colour, and to the length when it is
        ' non-zero. The size is not filtered; ShowDialog selects its cell instead.
        If Not typeConsult = SeuilConsultType.MODELE Then
            e.Filter.Add(New C1.Data.FilterCondition(DSZoomSeuil, dvZoomSeuil.TableViewName, "idCoul = " & idCoul))
            If idLong <> 0 Then
                e.Filter.Add(New C1.Data.FilterCondition(DSZoomSeuil, dvZoomSeuil.TableViewName, "idLong = " & idLong))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Set by SetModelData from idArt: 0 gives MODELE, -1 gives COULEUR, and any other value gives
    ''' ARTICLE.
    ''' </summary>
    Private Enum SeuilConsultType
        MODELE = 0
        ARTICLE = 1
        COULEUR = 2
    End Enum

End Class
