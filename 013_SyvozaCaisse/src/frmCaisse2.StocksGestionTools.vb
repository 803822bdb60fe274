' Handles the main till form's stock, label, loyalty, options and help commands, plus its periodic
' timer work and the data-saving step run during synchronisation. Most handlers open a modal
' dialog inside a Using block, so the dialog is disposed when it closes, and some act on the
' dialog result afterwards. The connection check runs in three steps: a timer tick starts a worker
' thread, the worker calls back to the UI thread when the central database answers, and that
' callback turns the timer off so the tick starts the restart timer. Label printing shares the
' store selector and the print helper.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slStock
Imports Syvoza.slBons
Imports Syvoza.slStVt
Imports Syvoza.slCaisse
Imports Syvoza.slConnect
Imports Syvoza.slEtiq
Imports Syvoza.slFidele
Imports Syvoza.slReport

Partial Public Class frmCaisse2
    Inherits frmMain

    ''' <summary>
    ''' GetCode is called again after each successful lookup, so the user can look up one article
    ''' after another. The loop ends the first time GetCode returns False. Each found article id is
    ''' passed to the stock display with -1 as its second argument.
    ''' </summary>
    Private Sub mnuStockConsultArt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStockConsultArt.Click
        Dim idArt As Long
        Dim code As String = ""
        While slCommun.Utils.GetCode(idArt, code)
            slStock.Utils.DisplayStockArt(idArt, -1)
        End While
    End Sub

    Private Sub mnuStockConsultMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStockConsultMod.Click
        Using frm As New frmModeleRech
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub mnuStockRepart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStockRepart.Click
        Using frm As New frmRepartStock
            frm.ShowDialog(False)
        End Using
    End Sub

    ''' <summary>
    ''' The reference menu uses the code-entry form and the model menu uses the order form, but both
    ''' get the same bon type; the two exit menus below repeat this pairing with
    ''' SortiePointIdentique.
    ''' </summary>
    Private Sub mnuStockCreaRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStockCreaRef.Click
        Using frm As New frmSaisieCB
            frm.ShowDialog(TypeBon.EntreePointIdentique)
        End Using
    End Sub

    Private Sub mnuStockCreaMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStockCreaMod.Click
        Using frm As New frmCommande
            frm.ShowDialog(TypeBon.EntreePointIdentique)
        End Using
    End Sub

    Private Sub mnuStockSortieMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStockSortieMod.Click
        Using frm As New frmCommande
            frm.ShowDialog(TypeBon.SortiePointIdentique)
        End Using
    End Sub

    Private Sub mnuStockSortieRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStockSortieRef.Click
        Using frm As New frmSaisieCB
            frm.ShowDialog(TypeBon.SortiePointIdentique)
        End Using
    End Sub

    ''' <summary>
    ''' The three inventory commands open the same form and differ only in the two flags: (True,
    ''' False) here, (False, False) for comparison and (True, True) for the snapshot.
    ''' </summary>
    Private Sub cmd_StockInventSaisie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_StockInventSaisie.Click
        Using frm As New frmInvent
            frm.ShowDialog(True, False)
        End Using
    End Sub

    Private Sub cmd_StockInventCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_StockInventCompare.Click
        Using frm As New frmInvent
            frm.ShowDialog(False, False)
        End Using
    End Sub

    Private Sub cmd_StockInventInstantane_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_StockInventInstantane.Click
        Using frm As New frmInvent
            frm.ShowDialog(True, True)
        End Using
    End Sub


    Private Sub mnuEtiqSelectModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEtiqSelectModel.Click
        Using frm As New frmDefaultEtiq
            ' The print menu is enabled only after a model is confirmed with OK; nothing in these
            ' handlers disables it again.
            Dim dlgres As DialogResult = frm.ShowDialog(typeEtiqEnum.ArticleSaisie)
            If dlgres = DialogResult.OK Then
                mnuEtiqPrint.Enabled = True
            End If
        End Using
    End Sub

    Private Sub mnuEtiqList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEtiqList.Click
        Using frm As New frmEtiqList
            ' Retry makes the same print call as the print menu and Yes the same call as the
            ' preview menu. Any other result prints nothing. This path does not set the store
            ' selector, so whatever selection it already holds is used.
            Select Case frm.ShowDialog()
                Case DialogResult.Retry
                    cEtiqPrint.StartPrint(EtiqPrintOpt.Normal, False, False)
                Case DialogResult.Yes
                    cEtiqPrint.StartPrint(EtiqPrintOpt.Normal, True, False)
            End Select
        End Using
    End Sub

    Private Sub mnuEtiqPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEtiqPrint.Click
        ' The selector is limited to this workstation's store before printing, so labels are
        ' produced for that store alone. The preview handler below does the same.
        gMagSelector.MonoSelection = slBase.defs.MyPoste.IdMag
        cEtiqPrint.StartPrint(EtiqPrintOpt.Normal, False, False)
    End Sub

    Private Sub mnuEtiqPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEtiqPrintPreview.Click
        gMagSelector.MonoSelection = slBase.defs.MyPoste.IdMag
        cEtiqPrint.StartPrint(EtiqPrintOpt.Normal, True, False)
    End Sub

    Private Sub mnuEtiqOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEtiqOpt.Click
        Using frm As New frmOptEtiqSort
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub mnuRechFidel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRechFidel.Click
        ' The loyalty search runs entirely inside the manager; this handler only creates it and
        ' releases it.
        Using fidelMgr As New cFidelMgr
            fidelMgr.RechFidel()
            fidelMgr.Dispose()
        End Using
    End Sub

    Private Sub mnuCreateFidel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateFidel.Click
        Using frm As New frmClient
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The new card's number is the client id the form exposes after OK, formatted into
                ' the confirmation text.
                SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLaCarteDeFideliteN0AEteCreee, frm.idClient), My.Resources.TitleNouvelleCarte)
            End If
        End Using
    End Sub

    Private Sub mnuOptVendeurs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptVendeurs.Click
        Using frm As New frmVendeurs
            ' The time-clock list is refilled only when the seller dialog is confirmed and the
            ' seller manager has the time clock in use; a cancelled dialog leaves the list as it
            ' was.
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If gVendeurMgr.UsePointeuse Then
                    FillListePointeuse()
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Names the first three column indices, 0 to 2, by role.
    ''' </summary>
    Private Enum colDefPointeuse
        id = 0
        nomComplet = 1
        status = 2
    End Enum


    Private Sub mnuOptPointeuse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptPointeuse.Click
        Using frm As New frmObsPointeuse
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub mnuOptPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptPrefs.Click
        ShowOptions()
        ' The title is rebuilt after the options dialog closes, so that changes made there appear
        ' in it.
        SetTitle()
    End Sub

    Private Sub mnuOptExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptExt.Click
        Using frm As New frmOptionsExt
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub mnuOptLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptLevel.Click
        ' ChangeLevel returns the level now in force, and that value is formatted into the
        ' message.
        Dim level As AccessLevel = slBase.defs.gAccessRights.ChangeLevel()
        SyvozaMessage.Show(String.Format(My.Resources.TxtFormatVousEtesEnNiveauDUtilisation0, level), My.Resources.TitleNiveauUtilisateur)
    End Sub

    Protected Overrides Sub OpenMessages()
        ' With no transfer manager, the method returns before the message dialog and before the
        ' base class method.
        If myTransferMgr Is Nothing Then
            Exit Sub
        End If
        ' The message timer is stopped before the dialog opens. The base method runs only after
        ' the dialog has closed.
        myTransferMgr.StopMessageTimer()
        Using frm As New frmMessage
            frm.ShowDialog()
        End Using
        MyBase.OpenMessages()
    End Sub

    Private Sub mnuOptMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptMail.Click
        OpenMessages()
    End Sub

    Private Sub mnuOptNewMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptNewMail.Click
        NewMessage()
    End Sub

    Private Sub mnuOptSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptSync.Click
        MyBase.SyncData()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Using frm As New frmAbout
            ' frmAbout's ShowDialog takes no owner: its title names the owner's.
            frm.Owner = Me
            ' Retry starts the web update and Ignore downloads the remote-support tool; any other
            ' result does nothing.
            Dim dlgres As DialogResult = frm.ShowDialog()
            Select Case dlgres
                Case DialogResult.Retry
                    MyBase.ProcessWebUpdate()
                Case DialogResult.Ignore
                    cTeamViewer.DownloadTeamViewer()
            End Select
        End Using
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        Help.ShowHelp(Me, slBase.defs.gHelpFileName, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnuHelpWebSyvoza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpWebSyvoza.Click
        cTools.OpenSyvozaWebpage("")
    End Sub

    Private Sub mnuHelpMailSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpMailSupport.Click
        cTools.SendEmail("support@helpdesk.example")
    End Sub

    Private Sub mnuHelpTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTrace.Click
        Try
            ' Only a missing file is caught, and the message names the startup folder where the
            ' tool was looked for. Any other exception from Shell propagates.
            Shell(IO.Path.Combine(Application.StartupPath, "traceconfig.exe"), AppWinStyle.NormalFocus)
        Catch ex As System.IO.FileNotFoundException
            SyvozaMessage.Show(String.Format(My.Resources.ErrorLeProgramme0TraceconfigExeNAPuEtreTrouve, Application.StartupPath), My.Resources.ErrorCommandeImpossible)
        End Try
    End Sub


    Private Sub cmd_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Help.Click
        DisplayHelp()
    End Sub

    Private Sub mnuOptTeamViewer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptTeamViewer.Click
        cTeamViewer.StartTeamViewer()
    End Sub

    Protected Overrides Sub SaveDBDataThread()
        ' The backup save runs first, then the product filter, then the model filter. An exception
        ' in any of them skips the ones after it and is shown with its full text.
        Try
            Using backup As New cCaisseBackup
                backup.SaveDBData(incrementalStockUpdate)
            End Using
            Using prodFilter As New ucProdFilter
                prodFilter.SaveXML()
            End Using
            Using modelFilter As New ucModelFilter2
                modelFilter.SaveXML()
            End Using

        Catch ex As Exception
            SyvozaMessage.Show(My.Resources.ErrorLaSynchronisationDesDonneesAEchoue, cTools.GetFullExceptionText(ex), My.Resources.ErrorErreurDeSynchro, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            ' StopSync sits in Finally, so the base form's sync is ended whether the saves succeed
            ' or fail.
            MyBase.StopSync()
        End Try
    End Sub

    Private Sub passageTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles passageTimer.Tick
        UpdatePassages()
    End Sub

    Private Sub UpdatePassages()
        Using cpm As New cCaissePassageMgr
            ' Records the passage file for this workstation's store, passing True as the second
            ' argument.
            cpm.RecordFile(slBase.defs.MyPoste.IdMag, True)
        End Using

    End Sub

    Private Sub cxTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cxTimer.Tick
        ' The Static flag blocks re-entry. DoEvents below lets timer ticks run while a check is in
        ' progress, and such a tick returns at once instead of starting a second worker thread.
        Static checking As Boolean
        If checking Then Exit Sub
        checking = True
        Try
            Dim t As New Threading.Thread(AddressOf CheckConnectionThread)
            t.Start()
            ' The UI thread pumps messages every 10 ms until the worker ends. This keeps the form
            ' responsive and lets the worker's Invoke call be processed; blocking here with Join
            ' would leave that call waiting.
            While t.IsAlive
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(10)
            End While
        Finally
            checking = False
        End Try
        ' Of the code here, only ConnectionRestored turns cxTimer off, so the restart timer starts
        ' only after a check has found the connection back.
        If Not cxTimer.Enabled Then
            rebootTimer.Start()
        End If
    End Sub

    Private Sub CheckConnectionThread()
        ' Runs on the worker thread. Only the Cnx status triggers the UI callback; every other
        ' status leaves cxTimer running, so the check is tried again on the next tick.
        Dim status As slTools.defs.ConnectionStatus = slConnect.defs.gTxMgr.CheckSQLConnection()
        If status = slTools.defs.ConnectionStatus.Cnx Then
            ' Invoke runs ConnectionRestored on the UI thread and waits until it returns, because
            ' that method touches controls.
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ConnectionRestored))
        End If
    End Sub

    Private Sub ConnectionRestored()
        ' The timer is turned off before the message is shown. The tick handler reads Enabled
        ' after the worker finishes, and this is what makes it start rebootTimer.
        cxTimer.Enabled = False
        SyvozaMessage.Show(My.Resources.TxtVotreConnexionAuCentralSembleEtreMaintenantActive, My.Resources.TxtRelancezLApplicationDesQuePossibleAfinDeTravaillerEnModeConnecte, My.Resources.TxtReactivationDeLaConnexion, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        MyBase.DisplayStatusText(My.Resources.TxtRedemarrezLApplicationPourVousConnecterAuCentral)
        sbpConnection.ToolTip = My.Resources.TxtRedemarrezLApplicationPourVousConnecterAuCentral
    End Sub

    Private Sub frmCaisse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Any held Ctrl, Shift or Alt key makes the handler exit at once, so only plain F2 to F7
        ' switch tabs.
        If e.Modifiers <> 0 Then Exit Sub
        Select Case e.KeyCode
            Case Keys.F2
                rbTabCaisse.Selected = True
                ' Setting Handled marks the function key as consumed once its tab is selected.
                e.Handled = True
            Case Keys.F3
                rbTabBons.Selected = True
                e.Handled = True
            Case Keys.F4
                rbTabInterne.Selected = True
                e.Handled = True
            Case Keys.F5
                rbTabStocks.Selected = True
                e.Handled = True
            Case Keys.F6
                rbTabGestion.Selected = True
                e.Handled = True
            Case Keys.F7
                rbTabTools.Selected = True
                e.Handled = True
            ' Keys outside F2 to F7 are left unhandled and keep their normal processing.
            Case Else
        End Select
    End Sub

End Class
