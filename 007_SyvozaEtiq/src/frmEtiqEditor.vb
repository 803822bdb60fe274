' Main window of the label editor. On load it connects to the database behind the password splash,
' then asks for a password until an access level is accepted and checks the access right before
' building the label and page managers. Ribbon commands open, create, copy, import and delete
' labels, and each opened label is shown in one child editor form held in frmEt, paired with
' currentEtiq. Before another label is opened, ClosingEtiq lets the current editor refuse to
' close. Closing the window goes through the same check and then saves the label options.
' UpdateMenu enables the commands that fit the current state.
Imports Syvoza.slEtiq
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports System.Threading

Public Class frmEtiqEditor
    Inherits frmBaseDlg

    Const APP_TITLE As String = "Edition des étiquettes. "


    ''' <summary>
    ''' Supplies the default code type and code given to new labels; SelectPriceCoding can change
    ''' them and ClosingForm saves them.
    ''' </summary>
    Private etiqOptMgr As New cEtiqOptionManager
    ''' <summary>
    ''' The single open child editor, or Nothing when no label is open; UpdateMenu and several
    ''' commands test it before using it.
    ''' </summary>
    Private frmEt As frmBaseEditor
    ''' <summary>
    ''' Set only after an editor has been initialised for the label, and cleared together with frmEt
    ''' in CloseEtiq.
    ''' </summary>
    Private currentEtiq As cEtiq
    Private etiqMgr As cEtiqManager
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr
    ''' <summary>
    ''' Created with the form so the constructor can show it before InitializeComponent runs; it
    ''' serves as splash screen and password prompt until HideSplashScreen closes it and sets it to
    ''' Nothing.
    ''' </summary>
    Private frmPass As frmPassword = New frmPassword()

    ''' <summary>
    ''' The splash is shown before the designer components are built so it is visible during their
    ''' creation; the handler routes unhandled UI-thread exceptions to the application handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()


        'Cet appel est requis par le Concepteur Windows Form.
        frmPass.Show()

        InitializeComponent()

        'Ajoutez tout code d'initialisation après l'appel InitializeComponent().
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf OnThreadException

    End Sub

    Private Sub OnThreadException(ByVal sender As Object, ByVal t As ThreadExceptionEventArgs)
        My.Application.exceptionHandler.OnThreadException(t)
    End Sub

    ''' <summary>
    ''' Each failure path hides the splash, calls Application.Exit and leaves the Sub, so the
    ''' managers below are never created in that case.
    ''' </summary>
    Private Sub frmEtiqEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tr.TraceFunctionEntry(False)

        Me.Text = APP_TITLE

        ' Ouverture de la base de données
        frmPass.Connecting(True)


        ' Récupération des options
        gDBConfigMgr.LoadOptions()
        ' LoginSa false means the database login did not succeed after the options were loaded.
        If gTxMgr.LoginSa = False Then
            HideSplashScreen()
            System.Windows.Forms.Application.Exit()
            tr.TraceFunctionExit("Pas de DBConfig")
            Exit Sub
        End If

        frmPass.Connecting(False)

        ' Récup des droits
        slCommun.Utils.LoadAccessRights()
        ' Nothing from EnterPassword means the user cancelled. Any other text is passed to
        ' ChangeLevel, and a rejected password shows WrongPassword and prompts again, with no
        ' retry limit.
        While True
            Dim pass As String = frmPass.EnterPassword
            If pass Is Nothing Then
                tr.TraceFunctionExit("Annulation mot de passe")
                HideSplashScreen()
                System.Windows.Forms.Application.Exit()
                Exit Sub
            End If

            If gAccessRights.ChangeLevel(pass) Then
                Exit While
            End If

            frmPass.WrongPassword()

        End While

        ' The right is checked only after ChangeLevel has set the level from the accepted
        ' password.
        If gAccessRights.HasAccess(UserAccess.modMiroir) = False Then
            HideSplashScreen()
            SyvozaMessage.Show("Votre niveau d'accès ne vous permet pas de lancer cette application", "Erreur d'accès", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            tr.TraceFunctionExit("Pb de niveau d'accès")
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If

        ' Both objects must exist before any label command runs, since CreateNewEtiq and
        ' DisplayLayouts pass gEtiqPageMgr to their dialogs.
        gGlobalOptions = New cGlobalOptions
        gEtiqPageMgr = New cEtiqPageManager()
        gEtiqPageMgr.Load()

        etiqOptMgr.LoadOptions()
        etiqMgr = New cEtiqManager(-1)

        ' suppresion d'éléments inutiles
        C1Ribbon1.Qat.Visible = False
        ' A drop-down width of zero keeps the ribbon application menu from opening any visible
        ' panel.
        C1Ribbon1.ApplicationMenu.DropDownWidth = 0

        ' Mise à jour du menu général
        UpdateMenu()

        HideSplashScreen()

        tr.TraceFunctionExit("")
    End Sub

    ''' <summary>
    ''' Closes the splash if load ended before doing so; HideSplashScreen does nothing once frmPass
    ''' is Nothing.
    ''' </summary>
    Private Sub frmEtiqEditor_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        HideSplashScreen()
    End Sub

    ''' <summary>
    ''' With an editor open, six commands are always enabled, code selection only for product labels
    ''' and the PR function only for parcel labels; a loyalty label gets neither. It reads
    ''' currentEtiq whenever frmEt is set, so both must be assigned before it is called.
    ''' </summary>
    Private Sub UpdateMenu()
        If frmEt Is Nothing Then
            cmd_EtiqSave.Enabled = False
            cmd_EtiqPreview.Enabled = False
            cmd_EtiqDelete.Enabled = False
            cmd_EtiqCopy.Enabled = False
            cmd_Export.Enabled = False
            cmd_DeleteControl.Enabled = False
            cmd_EtiqSelectCode.Enabled = False
            cmd_EtiqSelectPRFunction.Enabled = False
        Else
            cmd_EtiqSave.Enabled = True
            cmd_EtiqPreview.Enabled = True
            cmd_EtiqDelete.Enabled = True
            cmd_EtiqCopy.Enabled = True
            cmd_Export.Enabled = True
            cmd_DeleteControl.Enabled = True
            cmd_EtiqSelectCode.Enabled = currentEtiq.utilisation = typeEtiqEnum.typeProduit
            cmd_EtiqSelectPRFunction.Enabled = currentEtiq.utilisation = typeEtiqEnum.typeColis
        End If
    End Sub


    ''' <summary>
    ''' Returns False to cancel the window closing; options are saved only when closing goes ahead.
    ''' </summary>
    Private Function ClosingForm() As Boolean
        If ClosingApp() = False Then
            tr.TraceMsg("Fermeture bloquée", TraceLevel.Verbose)
            Return False
        End If
        tr.TraceMsg("Fermeture OK", TraceLevel.Verbose)
        ' Sauvegarde des options
        etiqOptMgr.SaveOptions()
        Return True
    End Function

    Private Sub StyleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Office2007BlueStyleButton.Click, _
            Office2007SilverStyleButton.Click, _
            Office2007BlackStyleButton.Click

        ' The toggle's ID picks the ribbon style, which is also stored in gVisualStyle and
        ' reapplied by SetVisualStyle.
        Dim buttonId As String = CType(sender, C1.Win.C1Ribbon.RibbonToggleButton).ID

        If (buttonId = "Office2007BlueStyleButton") Then
            VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        ElseIf (buttonId = "Office2007SilverStyleButton") Then
            VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Silver
        ElseIf (buttonId = "Office2007BlackStyleButton") Then
            VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Black
        End If

        gVisualStyle = VisualStyle
        SetVisualStyle()
    End Sub

    Private Sub c1Ribbon1_VisualStyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1Ribbon1.VisualStyleChanged
        ' Keeps the pressed toggle matching the style, whether it changed from a button or from
        ' code.
        UpdateRibbonStyleMenuCheckMark()
    End Sub

    Private Sub UpdateRibbonStyleMenuCheckMark()
        Select Case VisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                Office2007BlueStyleButton.Pressed = True
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                Office2007SilverStyleButton.Pressed = True
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                Office2007BlackStyleButton.Pressed = True
        End Select
    End Sub
    ''' <summary>
    ''' Passes the new style on to the open editor as well.
    ''' </summary>
    Protected Overrides Sub SetVisualStyle()
        MyBase.SetVisualStyle()
        If frmEt Is Nothing = False Then
            frmEt.ChangeStyle()
        End If
    End Sub

    ''' <summary>
    ''' Picking the label already open, compared by name, does nothing. Otherwise the current editor
    ''' must agree to close before the selected value, converted to an integer, is loaded.
    ''' </summary>
    Private Sub OpenEtiq()
        Using dlg As New frmList
            If dlg.ShowDialog("Sélection de l'étiquette à ouvrir", etiqMgr.etiqListArray) = DialogResult.OK Then
                If currentEtiq Is Nothing = False AndAlso dlg.Result = currentEtiq.name Then Exit Sub
                If ClosingEtiq() Then
                    EditEtiq(etiqMgr.LoadEtiq(CInt(dlg.ResultValue)))
                End If
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Steps run in order: close the current label, choose a page layout, then enter a name of at
    ''' most 25 characters. A duplicate name shows the dialog again with an error, and cancelling
    ''' any step creates nothing. Code type and code come from the etiqOptMgr defaults.
    ''' </summary>
    Private Sub CreateNewEtiq(ByVal typeEtiquette As typeEtiqEnum)
        If ClosingEtiq() = False Then Exit Sub
        Dim etiqName As String = Nothing
        Dim etiqPageIdx As Integer
        Using dlg As New frmPageProperties
            If dlg.ShowDialog(gEtiqPageMgr) = DialogResult.Cancel Then Exit Sub
            etiqPageIdx = dlg.Result
        End Using

        Dim newEtiq As cEtiq
        ' Saisie du nom
        Using dlg As New frmEnterName
            Dim errMsg As String = Nothing
            Dim msg As String = ""
            ' A type not listed leaves the prompt empty.
            Select Case typeEtiquette
                Case typeEtiqEnum.typeProduit
                    msg = "Nom de l'étiquette produit"
                Case typeEtiqEnum.typeFidelite
                    msg = "Nom de l'étiquette fidélité"
                Case typeEtiqEnum.typeColis
                    msg = "Nom de l'étiquette colis"
            End Select
            dlg.MaxSize = 25
            While True
                If dlg.ShowDialog(msg, errMsg) = DialogResult.OK Then
                    If etiqMgr.EtiqNameExists(dlg.Result) Then
                        errMsg = "Ce nom d'étiquette existe déjà!"
                    Else
                        etiqName = dlg.Result
                        Exit While
                    End If
                Else
                    Exit Sub
                End If
            End While
        End Using

        newEtiq = etiqMgr.CreateEtiq(etiqName, etiqPageIdx, etiqOptMgr.CurrentCodeType, etiqOptMgr.CurrentCode, typeEtiquette)
        EditEtiq(newEtiq)


    End Sub
    ''' <summary>
    ''' The source name is read before ClosingEtiq, because closing disposes the editor and sets
    ''' frmEt to Nothing.
    ''' </summary>
    Private Sub CopyEtiq()
        Dim copyName As String = Nothing
        Dim etiqSrc As String
        etiqSrc = frmEt.EtiqName

        If ClosingEtiq() = False Then Exit Sub
        Dim etiqDest As Integer
        Using dlg As New frmEnterName
            Dim errMsg As String = Nothing
            dlg.MaxSize = 25
            While True
                If dlg.ShowDialog("Entrez le nom de la nouvelle étiquette", errMsg) = DialogResult.OK Then
                    If etiqMgr.EtiqNameExists(dlg.Result) Then
                        errMsg = "Ce nom d'étiquette existe déjà!"
                    Else
                        copyName = dlg.Result
                        Exit While
                    End If
                Else
                    Exit Sub
                End If
            End While
        End Using

        'Copy de l'étiquette source
        etiqDest = etiqMgr.CopyEtiq(etiqSrc, copyName)
        ' Edition de la copie
        EditEtiq(etiqMgr.LoadEtiq(etiqDest))

    End Sub

    ''' <summary>
    ''' The editor class follows the label's use, and an unknown use shows a message without
    ''' changing any state. MyParentForm is set before Initialize. If Initialize fails, the new form
    ''' is disposed and frmEt reset, and currentEtiq keeps its previous value.
    ''' </summary>
    Private Sub EditEtiq(ByVal etiq As cEtiq)

        Select Case etiq.utilisation
            Case typeEtiqEnum.typeProduit
                frmEt = New frmProductEditor()
            Case typeEtiqEnum.typeFidelite
                frmEt = New frmFidelEditor()
            Case typeEtiqEnum.typeColis
                frmEt = New frmColisEditor()
            Case Else
                SyvozaMessage.Show("Ce format d'étiquettes ne peut être édité", "Editeur d'étiquettes")
                Exit Sub
        End Select

        frmEt.MyParentForm = Me

        ' edition de l'étiquette
        If frmEt.Initialize(etiq) Then
            frmEt.MdiParent = Me
            frmEt.Show()
            currentEtiq = etiq
            UpdateMenu()
        Else
            frmEt.Dispose()
            frmEt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The editor is closed before the manager's DeleteEtiq runs; answering No leaves everything
    ''' open.
    ''' </summary>
    Private Sub DeleteCurrentEtiq()
        If SyvozaMessage.Show("Voulez vous réellement effacer l'étiquette en cours ?", "Confirmation d'effacement", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub

        CloseEtiq()
        etiqMgr.DeleteEtiq()
    End Sub

    ''' <summary>
    ''' Returns True when no editor is open, or when the editor's own CloseEtiq agrees, in which
    ''' case the editor is closed here. False makes every caller abort its command.
    ''' </summary>
    Private Function ClosingEtiq() As Boolean
        tr.TraceFunctionEntry(False)
        If frmEt Is Nothing Then
            tr.TraceFunctionExit("true")
            Return True
        End If
        If frmEt.CloseEtiq() = True Then
            CloseEtiq()
            tr.TraceFunctionExit(True)
            Return True
        End If
        tr.TraceFunctionExit(False)
        Return False

    End Function
    ''' <summary>
    ''' Requires frmEt to be set. It releases the editor, clears currentEtiq and refreshes the menu
    ''' so the label commands become disabled.
    ''' </summary>
    Friend Sub CloseEtiq()
        frmEt.Close()
        frmEt.Dispose()
        frmEt = Nothing
        currentEtiq = Nothing
        UpdateMenu()

    End Sub

    Friend Sub SaveEtiq()
        etiqMgr.SaveEtiq()
    End Sub

    ''' <summary>
    ''' Height available to an editor below the ribbon; for example, a client height of 800 with a
    ''' 150-pixel ribbon gives 650.
    ''' </summary>
    Public Function GetMaxEtiqFrmHeight() As Integer
        Return Me.ClientSize.Height - C1Ribbon1.Height
    End Function
    Public Function GetMaxEtiqFrmWidth() As Integer
        Return Me.ClientSize.Width

    End Function


    ''' <summary>
    ''' After the default formats are created, the manager is disposed and replaced by a new one
    ''' built with -1, as on load.
    ''' </summary>
    Private Sub CreateDefaultFormat()
        If ClosingEtiq() = False Then Exit Sub
        etiqMgr.CreateDefault()
        etiqMgr.Dispose()
        etiqMgr = New cEtiqManager(-1)
        SyvozaMessage.Show("Les formats par défaut ont été créés", "Opération effectuée", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Allows closing only if no editor is open or the open one agrees to close.
    ''' </summary>
    Private Function ClosingApp() As Boolean
        tr.TraceFunctionEntry(False)
        ' Vérification de l'étiquette
        If frmEt Is Nothing = False Then
            If ClosingEtiq() = False Then
                tr.TraceFunctionExit(False)
                Return False
            End If
        End If
        tr.TraceFunctionExit(True)
        Return True
    End Function

    ''' <summary>
    ''' Can be called repeatedly. After the first call frmPass is Nothing, and an exception from
    ''' Close is ignored.
    ''' </summary>
    Private Sub HideSplashScreen()
        Try
            If frmPass Is Nothing = False Then
                frmPass.Close()
                frmPass = Nothing
            End If
        Catch ex As Exception
            ' bug, on ne gère pas ici
        End Try

    End Sub
    Private Sub DefineTauxMarqueMin()
        Using dlg As New frmEnterNumber
            ' The dialog starts from the current value; the options are changed and saved only on
            ' OK.
            dlg.Result = gGlobalOptions.TauxMarqueMin
            If dlg.ShowDialog("Taux de marque minimum", C1.Win.C1Input.FormatTypeEnum.GeneralNumber, 1) = DialogResult.OK Then
                gGlobalOptions.TauxMarqueMin = CDbl(dlg.Result)
                gGlobalOptions.Save()
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Changes the code of the open label. When the dialog marks it as the default, the same code
    ''' type and code are also used for labels created later.
    ''' </summary>
    Private Sub SelectPriceCoding()
        Using dlg As New frmEtiqCode
            If dlg.ShowDialog(currentEtiq.codeType, currentEtiq.code) = DialogResult.OK Then
                currentEtiq.ChangeCode(dlg.CodeType, dlg.CodeStr)
                If dlg.IsDefaultCode() Then
                    etiqOptMgr.CurrentCodeType = dlg.CodeType
                    etiqOptMgr.CurrentCode = dlg.CodeStr
                End If
            End If
        End Using
    End Sub
    ''' <summary>
    ''' The entered coefficient is stored as text through CStr, with code type typePRCoeff, in place
    ''' of the label's code.
    ''' </summary>
    Private Sub SelectPReventeFormula()
        Using dlg As New frmEnterNumber
            dlg.DefaultValue = currentEtiq.code
            If dlg.ShowDialog("Coefficient entre P.V. et P.R.", C1.Win.C1Input.FormatTypeEnum.GeneralNumber) = DialogResult.OK Then
                currentEtiq.ChangeCode(codeTypeEnum.typePRCoeff, CStr(dlg.Result))
            End If
        End Using

    End Sub


    ''' <summary>
    ''' The same page dialog used at creation, but its result is ignored here.
    ''' </summary>
    Private Sub DisplayLayouts()
        Using dlg As New frmPageProperties
            dlg.ShowDialog(gEtiqPageMgr)
        End Using
    End Sub


    ''' <summary>
    ''' The name is chosen before the file, and cancelling either step imports nothing. The new
    ''' label then opens in its editor.
    ''' </summary>
    Private Sub ImportEtiq()
        If ClosingEtiq() = False Then Exit Sub
        ' Saisie du nom
        Dim dlgFileName As String
        Dim etiqName As String = ""
        Dim newEtiq As cEtiq

        Using dlgName As New frmEnterName
            Dim errMsg As String = Nothing
            dlgName.MaxSize = 25
            While True
                If dlgName.ShowDialog("Nom de la nouvelle étiquette", errMsg) = DialogResult.OK Then
                    If etiqMgr.EtiqNameExists(dlgName.Result) Then
                        errMsg = "Ce nom d'étiquette existe déjà!"
                    Else
                        etiqName = dlgName.Result
                        Exit While
                    End If
                Else
                    Exit Sub
                End If
            End While
        End Using
        ' Sélection du fichier à importer
        Using dlgFile As New OpenFileDialog
            ' RestoreDirectory makes the dialog restore the process current directory when it
            ' closes.
            dlgFile.InitialDirectory = System.Windows.Forms.Application.StartupPath
            dlgFile.Title = "Sélection du fichier"
            dlgFile.RestoreDirectory = True
            dlgFile.DefaultExt = "*.etiq"
            dlgFile.Filter = "Masque prédéfini (*.etiq)|*.etiq|Tous les fichiers|*.*"
            If dlgFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                dlgFileName = dlgFile.FileName
            Else
                Exit Sub
            End If
        End Using

        newEtiq = etiqMgr.ImportEtiq(etiqName, dlgFileName)
        EditEtiq(newEtiq)

    End Sub
    ''' <summary>
    ''' Writes the open label to the chosen file; the command is enabled only while an editor is
    ''' open.
    ''' </summary>
    Private Sub ExportEtiq()
        Using dlg As New SaveFileDialog
            dlg.InitialDirectory = System.Windows.Forms.Application.StartupPath
            dlg.Filter = "Masque prédéfini (*.etiq)|*.etiq|Tous les fichiers|*.*"
            dlg.Title = "Sélection du fichier d'exportation"
            If dlg.ShowDialog = DialogResult.OK Then
                currentEtiq.Export(dlg.FileName)
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Cancels the window closing when the open editor refuses to close.
    ''' </summary>
    Private Sub frmEtiqEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If ClosingForm() = False Then e.Cancel = True

    End Sub


#Region "Menus"


    Private Sub cmd_FileLayouts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_FileLayouts.Click
        DisplayLayouts()
    End Sub


    Private Sub cmd_EtiqNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqNew.Click
        CreateNewEtiq(typeEtiqEnum.typeProduit)
    End Sub
    Private Sub cmd_EtiqSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqSave.Click
        ' Saving goes through the editor's Save rather than straight to the manager.
        frmEt.Save()
    End Sub
    Private Sub cmd_EtiqCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqCopy.Click
        CopyEtiq()
    End Sub
    Private Sub cmd_EtiqDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqDelete.Click
        DeleteCurrentEtiq()
    End Sub
    Private Sub cmd_EtiqPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqPreview.Click
        ' The preview is produced by the label control hosted in the open editor.
        frmEt.UcEtiq1.PrintPreview()
    End Sub
    Private Sub cmd_DeleteControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_DeleteControl.Click
        ' Unlike the other editor commands, this one checks frmEt itself before using it.
        If frmEt Is Nothing = False Then
            frmEt.UcEtiq1.DeleteCurrentControl()
        End If

    End Sub

    Private Sub cmd_EtiqSelectCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqSelectCode.Click
        SelectPriceCoding()
    End Sub
    Private Sub cmd_EtiqSelectPRFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqSelectPRFunction.Click
        SelectPReventeFormula()
    End Sub
    Private Sub cmd_FidelNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_FidelNew.Click
        CreateNewEtiq(typeEtiqEnum.typeFidelite)
    End Sub
    Private Sub cmd_ColisNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_ColisNew.Click
        CreateNewEtiq(typeEtiqEnum.typeColis)
    End Sub
    Private Sub cmd_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Export.Click
        ExportEtiq()
    End Sub
    Private Sub cmd_EtiqOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_EtiqOpen.Click
        OpenEtiq()
    End Sub
    Private Sub cmd_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Import.Click
        ImportEtiq()
    End Sub
    Private Sub cmd_TauxMarqueMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_TauxMarqueMin.Click
        DefineTauxMarqueMin()
    End Sub
    Private Sub cmd_DefaultEtiq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_DefaultEtiq.Click
        CreateDefaultFormat()
    End Sub


#End Region


End Class
