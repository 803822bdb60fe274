' Partial code of the main cash-register window: ribbon handlers, the sale and closing procedures,
' the cash drawer shortcut, the splash screen and the seller time-clock grid. Most menu handlers
' open one modal form in a Using block, passing the store, the form's idCaisse or a document type,
' so each form is disposed when it closes. The time-clock grid is built by InitPointeuse and
' FillListePointeuse from gVendeurMgr. Double-clicking a status cell goes to
' ChangePointeuseStatus, which records an arrival or departure and flips the cell. ObjectifsCaisse
' and QuickRecap may raise the access level while they run and restore the saved level before
' returning.
#Region " Imports "

Imports C1.Win.C1Ribbon


Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slBaseGrid
Imports Syvoza.slBase
Imports Syvoza.slStock
Imports Syvoza.slEtiq
Imports Syvoza.slReport
Imports Syvoza.slBons
Imports Syvoza.slStVt
Imports Syvoza.slConnect
Imports Syvoza.slFidele
Imports Syvoza.slCaisse.Defs
Imports Syvoza.slConfigMgr
Imports Syvoza.slAzureInterface
Imports System.Linq
Imports System.Data.Linq.SqlClient
#End Region

Partial Public Class frmCaisse2
    Inherits slCommun.frmMain

#Region " Déclarations "
#End Region

#Region " Procedures "

#Region " Gestion de la saisie "

    ''' <summary>
    ''' Opens sale forms one after another for as long as each one closes with Retry, creating a new
    ''' frmVente each time. After each pass it may process tax-free export (detaxe) for that ticket.
    ''' At the end it rebuilds the time-clock grid if the number of sellers changed during entry.
    ''' </summary>
    Private Sub SaisieVente()

        ' The count is saved before any sale form opens. The time-clock list is rebuilt only if
        ' the count differs afterwards, so a change that keeps the count the same does not refresh
        ' it.
        Dim saveCountVendeur As Integer = slCaisse.Defs.gVendeurMgr.VendeursCount
        Dim result As DialogResult = DialogResult.Retry
        ' The loop starts at Retry so it runs at least once. Any other dialog result (OK, Cancel,
        ' …) ends it.
        While result = DialogResult.Retry
            Using frmVente As New slCaisse.frmVente(slBase.defs.MyPoste.IdMag, idCaisse)
                result = frmVente.ShowDialog()
                ' This is checked after every dialog, including the last one, using the ticket id
                ' the closed form still holds. It is skipped when no detaxe manager is configured.
                If frmVente.CanProcessDetaxe AndAlso Not slCaisse.Defs.gDetaxeMgr Is Nothing Then
                    slCaisse.Defs.gDetaxeMgr.ProcessDetaxe(frmVente.IdTicket, True)
                End If
            End Using
        End While
        'table vendeur changée => mise à jour de la pointeuse
        If slCaisse.Defs.gVendeurMgr.VendeursCount <> saveCountVendeur Then FillListePointeuse()

    End Sub
    
    ''' <summary>
    ''' The window switches to closed-register mode only when the preparation form returns OK.
    ''' Cancelling leaves the register open.
    ''' </summary>
    Private Sub PrepareCloture()

        Using fCloture As New slCaisse.frmPrepareCloture()
            If fCloture.ShowDialog(idCaisse) = DialogResult.OK Then
                ModeCaisseCloturee()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Shows the register objectives form only to users holding AdminSysteme or SaisirCorrection.
    ''' If the current level has neither, ChangeLevel() is called to obtain another level, and the
    ''' rights are tested again at that level.
    ''' </summary>
    Private Sub ObjectifsCaisse()

        Dim oldLevel As slBase.AccessLevel = slBase.defs.gAccessRights.GetLevel
        If Not slBase.defs.gAccessRights.HasAccess(UserAccess.AdminSysteme) AndAlso Not slBase.defs.gAccessRights.HasAccess(UserAccess.SaisirCorrection) Then
            slBase.defs.gAccessRights.ChangeLevel()
            If Not slBase.defs.gAccessRights.HasAccess(UserAccess.AdminSysteme) AndAlso Not slBase.defs.gAccessRights.HasAccess(UserAccess.SaisirCorrection) Then
                SyvozaMessage.Show(My.Resources.TxtDroitsDAccesInsuffisants, My.Resources.ErrorErreurDAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The saved level is restored before leaving, so a failed elevation does not leave
                ' the session at a different level.
                slBase.defs.gAccessRights.ChangeLevel(oldLevel)
                tr.TraceFunctionExit("pas de droits")
                Exit Sub
            End If
        End If
        Using fCaisseZoom As New slCaisse.frmCaisseZoom()
            ' An idCaisse of -2 opens the form on the register id returned by
            ' GetIdCaisse(Date.MinValue), with False as second argument. A positive id opens the
            ' current register with True. Other values (0, -1, below -2) match no Case, so nothing
            ' is shown.
            Select Case idCaisse
                Case -2
                    fCaisseZoom.ShowDialog(slCaisse.Utils.GetIdCaisse(Date.MinValue), False)
                Case Is > 0
                    fCaisseZoom.ShowDialog(idCaisse, True)
            End Select
        End Using
        ' The level is restored on the normal path too, so any elevation only lasts while the
        ' objectives form is open.
        slBase.defs.gAccessRights.ChangeLevel(oldLevel)
    End Sub

    ''' <summary>
    ''' Shows the register summary text, for the current register or, when previous is True, the
    ''' previous one. It uses the same two-step access check as ObjectifsCaisse.
    ''' </summary>
    Private Sub QuickRecap(ByVal previous As Boolean)

        Dim oldLevel As slBase.AccessLevel = slBase.defs.gAccessRights.GetLevel
        If Not slBase.defs.gAccessRights.HasAccess(UserAccess.AdminSysteme) AndAlso Not slBase.defs.gAccessRights.HasAccess(UserAccess.SaisirCorrection) Then
            slBase.defs.gAccessRights.ChangeLevel()
            If Not slBase.defs.gAccessRights.HasAccess(UserAccess.AdminSysteme) AndAlso Not slBase.defs.gAccessRights.HasAccess(UserAccess.SaisirCorrection) Then
                SyvozaMessage.Show(My.Resources.TxtDroitsDAccesInsuffisants, My.Resources.ErrorErreurDAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                slBase.defs.gAccessRights.ChangeLevel(oldLevel)
                Exit Sub
            End If
        End If

        ' Rights are tested at the possibly raised level. A user raised to SaisirCorrection
        ' therefore gets the Yes/No print prompt, and Yes prints the same summary. Other users
        ' only see the text with an OK button.
        If slBase.defs.gAccessRights.HasAccess(UserAccess.ImprimantesAvancees) OrElse slBase.defs.gAccessRights.HasAccess(UserAccess.SaisirCorrection) Then
            If SyvozaMessage.Show(slCaisse.Defs.gCaisseRecap.GetRecap(previous), My.Resources.TxtVoulezVousImprimer, My.Resources.TxtRecapitulatifDeCaisse, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                slCaisse.Defs.gCaisseRecap.PrintRecap(previous)
            End If
        Else
            SyvozaMessage.Show(slCaisse.Defs.gCaisseRecap.GetRecap(previous), My.Resources.TxtRecapitulatifDeCaisse, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' The saved level is restored so any elevation does not outlast the summary.
        slBase.defs.gAccessRights.ChangeLevel(oldLevel)

    End Sub

#End Region

#Region " Splash screen "
    ''' <summary>
    ''' Any exception while closing the splash screen is ignored, so hiding it cannot interrupt
    ''' startup.
    ''' </summary>
    Protected Overrides Sub HideSplashScreen()

        Try
            If My.Application.SplashScreen IsNot Nothing Then
                My.Application.SplashScreen.Close()
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' If the splash screen is Nothing, SetLabel throws NullReferenceException. If it is not a
    ''' SplashScreen, DirectCast throws InvalidCastException. Both are caught, so the message is
    ''' silently dropped.
    ''' </summary>
    Protected Sub SetSplashScreenMessage(ByVal lbl As String)

        Try
            DirectCast(My.Application.SplashScreen, SplashScreen).SetLabel(lbl)
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region " Handle New Application Key "

    ''' <summary>
    ''' Only Shift+F12 is handled. True reports the key as consumed; False lets other handlers see
    ''' it. The modifier must equal Shift exactly, so Ctrl+Shift+F12 does not match.
    ''' </summary>
    Public Overrides Function HandleApplicationKey(ByVal key As Keys, ByVal modifier As Keys) As Boolean

        If key = Keys.F12 AndAlso modifier = Keys.Shift Then
            OuvreTiroirCaisse()
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Opens the cash drawer through the ticket printer. It refuses when a fiscal printer is in
    ''' use, reports an error if the printer is not open, and asks for the drawer password when one
    ''' is configured. The Using block disposes the printer on every exit path.
    ''' </summary>
    Private Sub OuvreTiroirCaisse()

        If slCommun.defs.gTicketOptMgr.UseFiscalPrinter Then
            SyvozaMessage.Show(My.Resources.ImpossibleDOuvrirLeTirroirCaisseAvecUneImprimanteFiscale, My.Resources.TitleAttention)
            Exit Sub
        End If

        Using tp As New cTicketPrinter()

            If Not tp.IsOpen Then
                cTicketPrinter.DisplayPrinterError()
                Exit Sub
            End If
            If Not String.IsNullOrEmpty(slCommun.defs.gTicketOptMgr.OpenDrawerPass) Then
                Dim typedPass As String = cTools.GetInput(My.Resources.TxtEntrezLeMotDePasseDOuvertureDuTiroirCaisse, 50, True)
                ' Or evaluates both sides. This does not throw when the prompt was cancelled,
                ' because VB string comparison treats Nothing as an empty string. A cancel
                ' therefore never matches the configured non-empty password and just beeps.
                If typedPass Is Nothing Or typedPass <> slCommun.defs.gTicketOptMgr.OpenDrawerPass Then
                    Beep()
                    Exit Sub
                End If
            End If
            Try
                ' A failure to open the drawer is reported through DisplayDrawerError instead of
                ' propagating out of the key handler.
                tp.OpenDrawer()
            Catch ex As Exception
                cTicketPrinter.DisplayDrawerError()
            End Try

        End Using

    End Sub


#End Region

#Region " Pointeuse "
    ''' <summary>
    ''' Shows the time-clock grid only when gVendeurMgr.UsePointeuse is on; otherwise the grid is
    ''' hidden.
    ''' </summary>
    Private Sub InitPointeuse()

        If slCaisse.Defs.gVendeurMgr.UsePointeuse Then
            Dim imageMap As New Hashtable
            ' The image map is keyed by Boolean. The False/True values written to the status cell
            ' by FillListePointeuse and ChangePointeuseStatus select the red or green image.
            ' ImageAndText = False shows the picture without the word.
            imageMap.Add(False, My.Resources.Red_32)
            imageMap.Add(True, My.Resources.Green_32)
            fgPointeuse.Cols(colDefPointeuse.status).ImageMap = imageMap
            fgPointeuse.Cols(colDefPointeuse.status).ImageAndText = False

            fgPointeuse.BackColor = Drawing.Color.FromArgb(slBase.defs.MyPoste.MainWindowBackColor)
            fgPointeuse.Cols(colDefPointeuse.id).Visible = False 'id vendeur (caché)
            fgPointeuse.ScrollBars = ScrollBars.Both
            FillListePointeuse()
            fgPointeuse.Visible = True
            ' In front of the background picture, which fills the window.
            fgPointeuse.BringToFront()
        Else
            fgPointeuse.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: one row of height 30 per seller with a nonzero id, holding
    ''' the id, full name and status, then sorted by name. When no vertical scrollbar is needed, a
    ''' filler row is appended to reach the grid's bottom edge. Column widths are fitted last.
    ''' </summary>
    Private Sub FillListePointeuse()

        Dim r As C1.Win.C1FlexGrid.Row

        tr.TraceFunctionEntry(False)
        fgPointeuse.Rows.Count = 0
        tr.TraceVar("gVendeurMgr.MesVendeurs.Count", slCaisse.Defs.gVendeurMgr.MesVendeurs.Count, TraceLevel.Verbose)
        For i As Integer = 0 To slCaisse.Defs.gVendeurMgr.MesVendeurs.Count - 1
            Dim idVendeur As Integer = slCaisse.Defs.gVendeurMgr.MesVendeurs(i)("idVendeur")
            ' The Integer is converted to Boolean here, so any nonzero id (negative too) gets a
            ' row and an id of 0 is skipped.
            If idVendeur Then
                r = fgPointeuse.Rows.Add()
                r.Height = 30
                r(colDefPointeuse.id) = idVendeur
                r(colDefPointeuse.nomComplet) = slCaisse.Defs.gVendeurMgr.VendeurName(idVendeur)
                Dim stP As slCaisse.cVendeurMgr.typePointage = slCaisse.Defs.gVendeurMgr.VendeurStatusPointage(idVendeur, slBase.defs.MyPoste.IdMag)
                ' Only a last pointage of Depart shows as absent (red). Arrivee and any other
                ' status value show as present (green).
                If stP = slCaisse.cVendeurMgr.typePointage.Depart Then
                    r(colDefPointeuse.status) = False
                Else
                    r(colDefPointeuse.status) = True
                End If
            End If
        Next
        fgPointeuse.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, colDefPointeuse.nomComplet)
        ' The filler row is added after the sort so it stays last, and only when the rows do not
        ' already overflow vertically.
        If (fgPointeuse.ScrollBarsVisible And ScrollBars.Vertical) = 0 Then
            'add white line at end of column
            r = fgPointeuse.Rows.Add()
            ' Id -1 marks the filler row. fgPointeuse_DoubleClick and fgPointeuse_SizeChanged test
            ' for it so it is never treated as a seller.
            r(colDefPointeuse.id) = -1
            ' The row is stretched by the gap below it. For example, if the grid is 400 high and
            ' the new 30-pixel row ends at 340, its height becomes 30 + 60 = 90, so it ends at
            ' 400.
            r.Height = r.HeightDisplay + (Me.fgPointeuse.Height - r.Bottom)
        End If
        fgPointeuse.AutoSizeCols()
        tr.TraceFunctionExit()

    End Sub

    ''' <summary>
    ''' Asks for the seller's code until it is valid or the prompt is cancelled. A wrong code shows
    ''' an error and asks again; a cancel returns without any change.
    ''' </summary>
    Private Sub ChangePointeuseStatus(ByVal row As Integer)

        Dim stPrev As Boolean
        Dim idVendeur As Integer = CInt(fgPointeuse(row, colDefPointeuse.id))

        While True
            Dim typedCode As String = cTools.GetInput(My.Resources.TxtEntrezVotreCodePointeuse, 100, True)
            If typedCode Is Nothing Then Exit Sub
            If slCaisse.Defs.gVendeurMgr.IsValidPassword(idVendeur, typedCode) Then Exit While
            SyvozaMessage.Show(My.Resources.ErrorCodeIncorrectOuNonDefiniPourCeVendeur, My.Resources.TitleAttention)
        End While
        ' The previous state is taken from the grid cell, not from gVendeurMgr. The cell must
        ' therefore match what FillListePointeuse loaded, or the toggle records the wrong kind of
        ' pointage.
        stPrev = fgPointeuse(row, colDefPointeuse.status)
        ' A present seller (True) gets a Depart and turns red; an absent one gets an Arrivee and
        ' turns green. The record is added before the cell changes.
        If stPrev Then
            slCaisse.Defs.gVendeurMgr.AddPointage(idVendeur, slCaisse.cVendeurMgr.typePointage.Depart)
            fgPointeuse(row, colDefPointeuse.status) = False
        Else
            slCaisse.Defs.gVendeurMgr.AddPointage(idVendeur, slCaisse.cVendeurMgr.typePointage.Arrivee)
            fgPointeuse(row, colDefPointeuse.status) = True
        End If

    End Sub

    Private Sub fgPointeuse_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles fgPointeuse.DoubleClick

        ' Only double-clicks on the status column do anything.
        If fgPointeuse.MouseCol <> colDefPointeuse.status Then Exit Sub
        ' Double-clicks on the bottom row are ignored only when that row is the filler (id -1). A
        ' real seller in the bottom row still toggles.
        If (fgPointeuse.MouseRow <> fgPointeuse.BottomRow OrElse CInt(fgPointeuse(fgPointeuse.BottomRow, colDefPointeuse.id)) <> -1) Then
            ChangePointeuseStatus(fgPointeuse.MouseRow)
        End If

    End Sub

    Private Sub fgPointeuse_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles fgPointeuse.SizeChanged

        ' Nothing is adjusted while the form or grid is hidden, since row positions are not
        ' meaningful then.
        If Not (Me.Visible AndAlso Me.fgPointeuse.Visible) Then Exit Sub
        Dim r As C1.Win.C1FlexGrid.Row = Me.fgPointeuse.Rows(Me.fgPointeuse.BottomRow)
        ' Only the filler row is resized. When a scrollbar was needed at fill time there is no
        ' filler, and the bottom row is a real seller left at its height.
        If CInt(r(colDefPointeuse.id)) <> -1 Then Exit Sub

        ' The same formula as in FillListePointeuse. The difference is negative when the grid
        ' shrank, so the filler shrinks to end exactly at the new bottom edge.
        r.Height = r.HeightDisplay + (Me.fgPointeuse.Height - r.Bottom)

    End Sub

    Private Sub fgPointeuse_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles fgPointeuse.EnterCell

        Try
            ' The position is taken from MouseRow/MouseCol, the cell under the pointer, not from
            ' the cell being entered.
            Dim row As Integer = fgPointeuse.MouseRow
            Dim col As Integer = fgPointeuse.MouseCol
            If row >= 0 Then
                Select Case col
                    ' Literal column indexes 1 and 4 show the double-click hint. Every other
                    ' column, or a row below zero, clears the tooltip. Any exception is ignored.
                    Case 1, 4
                        Me.tTip.RemoveAll()
                        Me.tTip.ToolTipTitle = My.Resources.TitleGestionDeLaPointeuse
                        Me.tTip.SetToolTip(Me.fgPointeuse, My.Resources.TxtDoubleCliquezSurLeStatusPourPointer)
                        Exit Sub
                End Select
            End If
            Me.tTip.SetToolTip(Me.fgPointeuse, "")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub fgPointeuse_LeaveCell(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles fgPointeuse.LeaveCell

        ' Clearing on leave keeps the hint from staying visible after moving to another cell.
        Me.tTip.SetToolTip(Me.fgPointeuse, "")

    End Sub
#End Region

    ''' <summary>
    ''' Creates a register record through the AddCaisse stored procedure and returns the id it
    ''' outputs. It sends the store id, the date, -1 as initial amount and 0 for not closed.
    ''' </summary>
    Private Function AddIdCaisse(Optional ByVal theDate As Date = #00:00:00#) As Integer

        ' The default literal #00:00:00# equals Date.MinValue. Both an omitted argument and an
        ' explicit Date.MinValue are replaced by today's date.
        If theDate = #00:00:00# Then theDate = Now.Date
        Using prc As New cProcExec("AddCaisse")
            prc.AddParam("idMag", slBase.defs.MyPoste.IdMag)
            ' ToShortDateString formats with the current culture, so the procedure receives a
            ' culture-dependent date string.
            prc.AddParam("date", theDate.ToShortDateString)
            prc.AddParam("montantInit", -1)
            prc.AddParam("cloture", 0)
            prc.AddParam("id", 0, ParameterDirection.Output)
            prc.Exec()
            ' The output parameter is read while prc is still open, inside the Using block.
            Return prc.IntParamValue("id")
        End Using

    End Function

#End Region

#Region " Gestionnaire d'evenement "

#Region " Bouton Menu Ruban "
    Private Sub mnuSaisieVente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieVente.Click

        SaisieVente()

    End Sub
    ''' <summary>
    ''' A deferred sale chosen in frmVentesDiff is opened in a new sale form, and only when the
    ''' chooser returns OK.
    ''' </summary>
    Private Sub mnuSaisieVenteDiff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieVenteDiff.Click

        Using sv As New slCaisse.frmVentesDiff()
            If sv.ShowDialog() = DialogResult.OK Then
                Using frmVente As New slCaisse.frmVente(slBase.defs.MyPoste.IdMag, idCaisse)
                    frmVente.ShowDialog(sv.VenteDiff)
                End Using
            End If
        End Using

    End Sub
    
    ''' <summary>
    ''' Reloads a quote into a sale form. The number typed is split on '-' and the second part is
    ''' used as the quote id: "12-345" gives 345, and "1-2-3" gives 2.
    ''' </summary>
    Private Sub mnuSaisieDevis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieDevis.Click

        Dim numDevis As Integer
        Dim s As String = cTools.GetInput(My.Resources.EntrezLeNuméroDeDevis, 20)

        If s Is Nothing Then Exit Sub
        Try
            ' Text without a dash throws IndexOutOfRangeException. A non-numeric second part fails
            ' the implicit String-to-Integer conversion. Both show the invalid-number message and
            ' stop.
            numDevis = s.Split("-")(1)
        Catch ex As Exception
            SyvozaMessage.Show(My.Resources.NuméroDeDevisInvalide, My.Resources.UnNuméroDeDevisALaFormeDeDeuxNombresEntiersSéparésParUn, My.Resources.RepriseDeDevis)
            Exit Sub
        End Try
        ' The data context stays open around the sale form, so the quote entity it returned is
        ' still attached to it while the quote is edited.
        Using dc As New slCaisse.dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim devi As slCaisse.ECaisse.Devi = dc.Devis.FirstOrDefault(Function(x) x.id = numDevis)
            If devi Is Nothing Then
                SyvozaMessage.Show(My.Resources.NuméroDeDevisNonTrouvé, My.Resources.RepriseDeDevis)
                Exit Sub
            End If
            Using frmVente As New slCaisse.frmVente(slBase.defs.MyPoste.IdMag, idCaisse)
                frmVente.ShowDialog(devi)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A deposit and a gift card use the same frmVente overload with barcode, amount and remark.
    ''' The final Boolean is False here and True in mnuSaisieCarteCadeau_Click.
    ''' </summary>
    Private Sub mnuSaisieAcompte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieAcompte.Click

        Using frmAcompte As New frmAcompte()
            If frmAcompte.ShowDialog() = DialogResult.OK Then
                Using frmVente As New slCaisse.frmVente(slBase.defs.MyPoste.IdMag, idCaisse)
                    frmVente.ShowDialog(frmAcompte.CodeBarre, frmAcompte.Montant, frmAcompte.Obs, False)
                End Using
            End If
        End Using

    End Sub

    Private Sub mnuSaisieCarteCadeau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieCarteCadeau.Click

        Using frmCarteCadeau As New frmCarteCadeau()
            If frmCarteCadeau.ShowDialog() = DialogResult.OK Then
                Using frmVente As New slCaisse.frmVente(slBase.defs.MyPoste.IdMag, idCaisse)
                    frmVente.ShowDialog(frmCarteCadeau.CodeBarre, frmCarteCadeau.Montant, frmCarteCadeau.Obs, True)
                End Using
            End If
        End Using

    End Sub

    Private Sub mnuSaisieBonMairie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieBonMairie.Click

        Using frmBonMairie As New frmBonMairie()
            frmBonMairie.ShowDialog()
        End Using

    End Sub

    Private Sub mnuCaisseSortie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseSortie.Click

        Using fDep As New slCaisse.frmDepense()
            fDep.ShowDialog(slBase.defs.MyPoste.IdMag)
        End Using

    End Sub

    Private Sub mnuClotureServiceHC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuClotureServiceHC.Click

        Dim idServ As Integer = 0

        ' EnterInteger limits the service number to 0–2000000000 and returns False on cancel. The
        ' confirmation message is shown after ClotureService returns.
        If cTools.EnterInteger(My.Resources.EntrezLeNuméroDuServiceÀClôturer, idServ, 0, 2000000000) Then
            slCaisse.Defs.gArtSpecialDataMgr.ClotureService(idServ, True)
            SyvozaMessage.Show(My.Resources.LeServiceAÉtéClôturé, My.Resources.Service)
        End If

    End Sub
    
    Private Sub mnuCaissePrepareCloture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaissePrepareCloture.Click

        PrepareCloture()

    End Sub
    
    Private Sub mnuCaisseRecap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseRecap.Click

        ' The menu item is disabled while RecapCaisse runs and re-enabled when it returns, so it
        ' cannot be started twice at once.
        Me.mnuCaisseRecap.Enabled = False
        RecapCaisse()
        Me.mnuCaisseRecap.Enabled = True

    End Sub

    Private Sub mnuCaisseQuickRecap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseQuickRecap.Click

        ' False asks QuickRecap for the current register.
        QuickRecap(False)

    End Sub

    Private Sub mnuCaisseQuickRecapPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseQuickRecapPrevious.Click

        ' True asks QuickRecap for the previous register.
        QuickRecap(True)

    End Sub

    Private Sub mnuConsultAvoirs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultAvoirs.Click

        ' Credit notes, deposits and gift cards share frmAvAc; the TypeRegl argument selects which
        ' payment kind is listed.
        Using frm As New slCaisse.frmAvAc()
            frm.ShowDialog(TypeRegl.Avoir)
        End Using

    End Sub

    Private Sub mnuConsultAcomptes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultAcomptes.Click

        Using frm As New slCaisse.frmAvAc()
            frm.ShowDialog(TypeRegl.Accompte)
        End Using

    End Sub

    Private Sub mnuConsultCartesCadeau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultCartesCadeau.Click

        Using frm As New slCaisse.frmAvAc()
            frm.ShowDialog(TypeRegl.CarteCadeau)
        End Using

    End Sub

    Private Sub mnuConsultSortiesCaisse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultSortiesCaisse.Click

        Using frmSortieCaisse As New slCaisse.frmSortieCaisse()
            frmSortieCaisse.ShowDialog()
        End Using

    End Sub

    Private Sub mnuConsultServices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultServices.Click

        Using frmRechService As New slCaisse.frmRechService()
            frmRechService.ShowDialog()
        End Using

    End Sub

    Private Sub mnuCaisseCompteurPassage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseCompteurPassage.Click

        ' Both answers record the traffic file for this store. The Yes/No reply only decides the
        ' Boolean passed to RecordFile.
        Using pm As New slCaisse.cCaissePassageMgr()

            If SyvozaMessage.Show(My.Resources.VoulezVousAnalyserLeFichierDePassageDeLaJournéeEnCours, My.Resources.GestionDesPassages, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                pm.RecordFile(slBase.defs.MyPoste.IdMag, True)
            Else
                pm.RecordFile(slBase.defs.MyPoste.IdMag, False)
            End If
        End Using

    End Sub

    Private Sub mnuCaisseArticlesVendus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseArticlesVendus.Click

        Using frmArticlesVendus As New slCaisse.frmArticlesVendus()
            frmArticlesVendus.ShowDialog()
        End Using

    End Sub

    Private Sub mnuCaisseObjectifs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseObjectifs.Click

        ObjectifsCaisse()

    End Sub

    Private Sub mnuCaisseTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseTB.Click

        Using frm As New slCaisse.frmCaisseTB()
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub mnuCaisseListeTickets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuCaisseListeTickets.Click

        Using frm As New slCaisse.frmVentesPrint()
            frm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Purchase orders, delivery notes and returns share frmCommande; the TypeBon argument selects
    ''' the document kind.
    ''' </summary>
    Private Sub mnuSaisieBC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieBC.Click

        Using frm As New slBons.frmCommande()
            frm.ShowDialog(TypeBon.BonDeCommande)
        End Using

    End Sub
    
    Private Sub mnuSaisieBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieBL.Click

        Using frm As New slBons.frmCommande()
            frm.ShowDialog(TypeBon.BonDeLivraison)
        End Using

    End Sub

    Private Sub mnuSaisieLivraisonDeCommande_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieLivraisonDeCommande.Click

        Using frm As New slBons.frmRechBC()
            ' SetModeSaisie before ShowDialog opens the order search for entering a delivery
            ' instead of browsing.
            frm.SetModeSaisie()
            frm.ShowDialog()
        End Using

    End Sub
    
    Private Sub mnuSaisieBR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieBR.Click

        Using frm As New slBons.frmCommande()
            frm.ShowDialog(TypeBon.BonDeRetour)
        End Using

    End Sub

    Private Sub mnuConsultBC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultBC.Click

        Using frm As New slBons.frmRechBC()
            frm.ShowDialog()
        End Using

    End Sub
    
    Private Sub mnuConsultBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultBL.Click

        Using frm As New slBons.frmRechBL()
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub mnuConsultOp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultOp.Click

        Using frm As New slBons.frmOperations()
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_SaisieCommandeRetroManuel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmd_SaisieCommandeRetroManuel.Click

        Using frm As New slBons.frmCommande()
            ' SaisieRetro opens frmCommande in manual retro entry. cmd_SaisieCommandeRetroCB_Click
            ' uses frmSaisieCB for the barcode variant of the same type.
            frm.ShowDialog(TypeBon.SaisieRetro)
        End Using

    End Sub

    Private Sub cmd_SaisieCommandeRetroCB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmd_SaisieCommandeRetroCB.Click

        Using frm As New slBons.frmSaisieCB()
            frm.ShowDialog(TypeBon.SaisieRetro)
        End Using

    End Sub

    Private Sub cmd_ConsBCInterne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmd_ConsBCInterne.Click

        Using frm As New slBons.frmRechBCInterne()
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub mnuStockRetro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuStockRetro.Click

        Using frm As New slBons.frmSaisieCB()
            ' Stock reprise uses the barcode form with TypeBon.Reprise, like the barcode retro,
            ' return and delivery entries below.
            frm.ShowDialog(TypeBon.Reprise)
        End Using

    End Sub

    Private Sub cmd_SaisieRetroBCI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmd_SaisieRetroBCI.Click

        Using frm As New slBons.frmRechBCInterne()
            frm.SetModeSaisie()
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub mnuSaisieBL_Retro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuSaisieBL_Retro.Click

        Using frm As New slBons.frmRechBLInterne()
            ' The internal delivery search is switched to entry mode for BLRetour before it is
            ' shown.
            frm.SetModeSaisie(TypeBonLivraison.BLRetour)
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub mnuConsultBLI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultBLI.Click

        Using frm As New slBons.frmRechBLInterne()
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub mnuConsultOp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuConsultOp1.Click

        ' This and mnuConsultOp_Click open the same operations form from two menu items.
        Using frm As New slBons.frmOperations()
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub cmd_SaisieRetourCB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmd_SaisieRetourCB.Click

        Using frm As New slBons.frmSaisieCB()
            frm.ShowDialog(TypeBon.BonDeRetour)
        End Using

    End Sub

    Private Sub cmd_SaisieLivrCB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmd_SaisieLivrCB.Click

        Using frm As New slBons.frmSaisieCB()
            frm.ShowDialog(TypeBon.BonDeLivraison)
        End Using

    End Sub

    Private Sub mnuStockDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuStockDetail.Click

        ' Opens the article search form to look up stock detail.
        Using f As New slStock.frmArticleRecherche()
            f.ShowDialog()
        End Using

    End Sub

#End Region

#End Region
End Class
