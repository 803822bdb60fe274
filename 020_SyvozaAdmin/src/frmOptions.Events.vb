Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports Syvoza.slFidele

Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

    ''' <summary>
    ''' Double-clicking the label column of a data row sets every store column of that row to the
    ''' opposite of the first store column (index 2; column 1 is the hidden right key). For example,
    ''' cells True, False, True all become False, and False, True, True all become True; row 0 is
    ''' the header and is ignored.
    ''' </summary>
    Private Sub fgCaisseOpt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgCaisseOpt.DoubleClick
        Dim firstTicked As Boolean
        Dim i As Integer

        'Double clic sur la colonne 0 -> Si la ligne est non cliquée alors on clique
        If fgCaisseOpt.Col = 0 AndAlso fgCaisseOpt.Row >= 1 Then
            'Si la ligne est non cliquée alors on clique
            firstTicked = CBool(fgCaisseOpt(fgCaisseOpt.Row, 2))
            For i = 2 To fgCaisseOpt.Cols.Count - 1
                fgCaisseOpt(fgCaisseOpt.Row, i) = Not firstTicked
            Next
        End If
    End Sub
    
    ''' <summary>
    ''' Resetting the form's DialogResult to None on invalid input keeps the dialog open so the
    ''' entries can be corrected; SaveData runs only after ValidateData succeeds.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        'Validation de la saisie
        If ValidateData() Then
            'Sauvegarde
            SaveData()
        Else
            DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub
    
    Private Sub btBrowseImageDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBrowseImageDir.Click
        ' Length is converted to Boolean, so any non-empty text becomes the browser's starting
        ' folder and an empty box starts with no selection.
        If tbImageDir.Text.Length Then
            fbImage.SelectedPath = tbImageDir.Text
        Else
            fbImage.SelectedPath = ""
        End If
        fbImage.ShowNewFolderButton = True
        fbImage.RootFolder = Environment.SpecialFolder.MyComputer
        fbImage.Description = My.Resources.SelectionnerLeRepertoireContenantLesImagesDesModeles
        If fbImage.ShowDialog = Windows.Forms.DialogResult.OK Then
            tbImageDir.Text = fbImage.SelectedPath
        End If
    End Sub


    Private Sub btValidateLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btValidateLicense.Click
        ValidateLicense()
    End Sub

    ''' <summary>
    ''' Turning loyalty off disables the formula and the store-sharing box; the exclusion button
    ''' instead follows chkShareFidelMag in that box's own handler.
    ''' </summary>
    Private Sub chkUseFidel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseFidel.CheckedChanged
        UcFormuleFidel1.Enabled = chkUseFidel.Checked
        chkShareFidelMag.Enabled = chkUseFidel.Checked
    End Sub

    Private Sub btAddCreditCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddCreditCard.Click
        AddCreditCard()
    End Sub

    Private Sub btAddTaux_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddTaux.Click
        AddTauxFidel()
    End Sub

    Private Sub btAddDevise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddDevise.Click
        AddDevise()
    End Sub

    ''' <summary>
    ''' Column 1 holds the discount label. The edited text is trimmed and lower-cased before the
    ''' lookup in reservedMessages, which Load fills with the built-in words and the sale message,
    ''' so " Soldes " is refused; Cancel keeps the editor open.
    ''' </summary>
    Private Sub fgRemise_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgRemise.ValidateEdit
        'On teste la validité de la colonne LibRemise si c'est un mot réservé
        If e.Col = 1 Then
            If reservedMessages.Contains(fgRemise.Editor.Text.Trim.ToLower()) Then
                e.Cancel = True
                SyvozaMessage.Show(My.Resources.ErrorMessageReserve, My.Resources.TxtErreur)

            End If
        End If
    End Sub

    Private Sub btAddTypeRemise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddTypeRemise.Click
        AddRemise()
    End Sub

    Private Sub lstCreditCard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCreditCard.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveCreditCard()
        End If
    End Sub

    Private Sub lstTauxFidelFixes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstTauxFidelFixes.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveTauxFidel()
        End If
    End Sub

    ''' <summary>
    ''' This box and chkFreeEANCode each set the EAN id field from their own state only, so the
    ''' field follows whichever of the two changed last.
    ''' </summary>
    Private Sub chkUseEAN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseEAN.CheckedChanged
        tbIdCodeEAN.Enabled = Not chkUseEAN.Checked
    End Sub

    ''' <summary>
    ''' Each formula button is usable only while its box is ticked; the number passed to
    ''' ChangePRFormula is the same slot, 1 to 5, that Load uses for PRCheckTable and PRTextTable.
    ''' </summary>
    Private Sub chkPR1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPR1.CheckedChanged
        btPR1.Enabled = chkPR1.Checked
    End Sub

    Private Sub btPR1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPR1.Click
        ChangePRFormula(1)
    End Sub

    Private Sub chkPR2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPR2.CheckedChanged
        btPR2.Enabled = chkPR2.Checked
    End Sub

    Private Sub btPR2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPR2.Click
        ChangePRFormula(2)
    End Sub

    Private Sub chkPR3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPR3.CheckedChanged
        btPR3.Enabled = chkPR3.Checked
    End Sub

    Private Sub btPR3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPR3.Click
        ChangePRFormula(3)
    End Sub

    Private Sub chkPR4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPR4.CheckedChanged
        btPR4.Enabled = chkPR4.Checked
    End Sub

    Private Sub btPR4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPR4.Click
        ChangePRFormula(4)
    End Sub

    Private Sub chkPR5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPR5.CheckedChanged
        btPR5.Enabled = chkPR5.Checked
    End Sub

    Private Sub btPR5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPR5.Click
        ChangePRFormula(5)
    End Sub

    ''' <summary>
    ''' Fills and masks the hosted connection fields only when the web key equals the code the
    ''' licence manager derives for this database; with any other key the radio changes but the
    ''' fields keep their values. During Load the radio is set before the stored FTP values are
    ''' read, so those stored values replace what this writes.
    ''' </summary>
    Private Sub rbFTPSyvoza_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFTPSyvoza.CheckedChanged
        Dim passWord As String
        If rbFTPSyvoza.Checked Then
            'Verify WebKey
            passWord = licenseMgr.GetWebCode(gDBConfigMgr.database)
            If tbWebKey.Text = passWord Then
                tbFTPServer.PasswordChar = "*"
                tbFTPDirectory.PasswordChar = "*"
                tbFTPPort.PasswordChar = "*"
                tbFTPUser.PasswordChar = "*"
                tbFTPServer.Text = "ftp.cluster003.ovh.net"
                tbFTPDirectory.Text = "/home/webuser/www/private/" & tbWebKey.Text
                tbFTPPort.Text = "22"
                tbFTPUser.Text = "webuser"
                tbFTPPass.Text = "YOUR_FTP_PASSWORD"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Choosing a custom server clears the fields, puts back port 21 and removes the masking, since
    ''' assigning an empty string to a Char gives the null character, which shows the text in clear.
    ''' </summary>
    Private Sub rbFTPPerso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFTPPerso.CheckedChanged
        If rbFTPPerso.Checked Then
            tbFTPServer.Text = ""
            tbFTPDirectory.Text = ""
            tbFTPPort.Text = "21"
            tbFTPUser.Text = ""
            tbFTPPass.Text = ""
            tbFTPServer.PasswordChar = ""
            tbFTPDirectory.PasswordChar = ""
            tbFTPPort.PasswordChar = ""
            tbFTPUser.PasswordChar = ""
        End If
    End Sub

    ''' <summary>
    ''' A single rate uses the text field and disables the grid, and several rates do the reverse,
    ''' so only one of the two can be edited.
    ''' </summary>
    Private Sub rbTVAUnique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTVAUnique.CheckedChanged
        tbTxTva.Enabled = rbTVAUnique.Checked
        fgTVA.Enabled = Not rbTVAUnique.Checked
    End Sub

    Private Sub chkFreeEANCode_CheckedChanged(sender As Object, e As EventArgs) Handles chkFreeEANCode.CheckedChanged
        tbIdCodeEAN.Enabled = Not chkFreeEANCode.Checked
    End Sub

    ''' <summary>
    ''' The edited stub is written into gGlobalOptions as soon as its own dialog returns OK, not
    ''' when this dialog's OK is pressed.
    ''' </summary>
    Private Sub btnFidelTalon_Click(sender As Object, e As EventArgs) Handles btnFidelTalon.Click
        Using frm As New frmTalonFidel
            If frm.ShowDialog(gGlobalOptions.TalonFidel) = DialogResult.OK Then
                gGlobalOptions.TalonFidel = frm.Result
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The starting client number, read from the NumBons counter in Load, can be edited only while
    ''' automatic numbering is on.
    ''' </summary>
    Private Sub chkNumClientAuto_CheckedChanged(sender As Object, e As EventArgs) Handles chkNumClientAuto.CheckedChanged
        tbNumClient.Enabled = chkNumClientAuto.Checked
    End Sub

    ''' <summary>
    ''' The warning appears only when ticking an option that is not already on in gGlobalOptions, so
    ''' Load restoring a saved state stays silent. The two uniqueness boxes exclude each other:
    ''' ticking one clears the other, whose handler then sees Checked False and shows nothing.
    ''' </summary>
    Private Sub chkFidelUniqueMobile_CheckedChanged(sender As Object, e As EventArgs) Handles chkFidelUniqueMobile.CheckedChanged

        If chkFidelUniqueMobile.Checked And Not gGlobalOptions.FidelUniqueMobile Then
            SyvozaMessage.Show("Cette option nécessite la mise en place d'un développement spécifique pour la normalisation des numéros de téléphone.", "Veuillez contacter Syvoza.", "Unicité téléphone")
        End If

        If chkFidelUniqueMobile.Checked Then
            chkFidelUniqueMobileSiMailVide.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' If both options are stored as on, Load ticks this box after chkFidelUniqueMobile, so this
    ''' one clears the other and ends up as the only one ticked.
    ''' </summary>
    Private Sub chkFidelUniqueMobileSiMailVide_CheckedChanged(sender As Object, e As EventArgs) Handles chkFidelUniqueMobileSiMailVide.CheckedChanged
        If chkFidelUniqueMobileSiMailVide.Checked And Not gGlobalOptions.FidelUniqueMobileSiMailVide Then
            SyvozaMessage.Show("Cette option nécessite la mise en place d'un développement spécifique pour la normalisation des numéros de téléphone.", "Veuillez contacter Syvoza.", "Unicité téléphone")
        End If

        If chkFidelUniqueMobileSiMailVide.Checked Then
            chkFidelUniqueMobile.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Unticking resets the months to 0, the value Load reads as no expiry for gift cards.
    ''' </summary>
    Private Sub chkValiditeCarteCadeau_CheckedChanged(sender As Object, e As EventArgs) Handles chkValiditeCarteCadeau.CheckedChanged
        If chkValiditeCarteCadeau.Checked Then
            tbMoisValiditeCartesCadeau.Enabled = True
        Else
            tbMoisValiditeCartesCadeau.Enabled = False
            tbMoisValiditeCartesCadeau.Value = 0
        End If
    End Sub

    Private Sub chkValiditeAvoirs_CheckedChanged(sender As Object, e As EventArgs) Handles chkValiditeAvoirs.CheckedChanged
        If chkValiditeAvoirs.Checked Then
            tbMoisValiditeAvoirs.Enabled = True
        Else
            tbMoisValiditeAvoirs.Enabled = False
            tbMoisValiditeAvoirs.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' The chosen store ids are joined with ';', so stores 3 and 7 give "3;7", the form Load splits
    ''' and converts back to names; the label shows the names and its tooltip repeats them for long
    ''' lists.
    ''' </summary>
    Private Sub btExcludeMagFidel_Click(sender As Object, e As EventArgs) Handles btExcludeMagFidel.Click
        If gMagSelector.SelectMultiElem("Magasins a exclure") Then
            FidelExcludedMagIds = String.Join(";", gMagSelector.SelectedElemListOfInt())
            lblMagExclusions.Text = gMagSelector.SelectedElemeListNames()
            tTip.SetToolTip(lblMagExclusions, lblMagExclusions.Text)
        End If
    End Sub

    ''' <summary>
    ''' The page is chosen by comparing the selected tab's TabIndex with each known tab's TabIndex,
    ''' so the tab pages need distinct TabIndex values. The resale tab and any tab not listed open
    ''' no help.
    ''' </summary>
    Protected Overrides Sub DisplayHelp()
        Select Case dtOptions.SelectedTab.TabIndex
            Case dtpGeneral.TabIndex
                LaunchHelp(HelpPage.GeneraliteOptions)
            Case dtpCaisses1.TabIndex
                LaunchHelp(HelpPage.CotesClient)
            Case dtpCaisses2.TabIndex
                LaunchHelp(HelpPage.CaissesOptions)
            Case dtpCaisseAccess.TabIndex
                LaunchHelp(HelpPage.PageSecuritéCaisses)
            Case dtpPosteAccess.TabIndex
                LaunchHelp(HelpPage.PageSecuritéPostes)
            Case dtpLicence.TabIndex
                LaunchHelp(HelpPage.Licence)
            Case dtpRevente.TabIndex
        End Select
    End Sub

    ''' <summary>
    ''' Only reports whether the typed key equals the code the licence manager derives for this
    ''' database; the comparison is exact, including case, and nothing is stored.
    ''' </summary>
    Private Sub btCheckiPhoneCode_Click(sender As Object, e As EventArgs) Handles btCheckiPhoneCode.Click
        Dim passWord As String
        'Verify WebKey
        passWord = licenseMgr.GetiPhoneCode(gDBConfigMgr.database)
        If tbIPhoneKey.Text = passWord Then
            SyvozaMessage.Show("Le code iPhone est valide", "Options")
        Else
            SyvozaMessage.Show("Le code iPhone n'est pas valide", "Options")
        End If
    End Sub

    ''' <summary>
    ''' Besides the message, shows or hides the FTP group by the same test Load applies to the
    ''' stored key.
    ''' </summary>
    Private Sub btCheckWebCode_Click(sender As Object, e As EventArgs) Handles btCheckWebCode.Click
        'Verify WebKey
        Dim passWord As String
        passWord = licenseMgr.GetWebCode(gDBConfigMgr.database)
        If tbWebKey.Text = passWord Then
            SyvozaMessage.Show("Le code web est valide", "Options")
            gbFTPSite.Visible = True
        Else
            SyvozaMessage.Show("Le code web n'est pas valide", "Options")
            gbFTPSite.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Writes three resource files under relative names, so they go to the process's current
    ''' directory, then uploads them with SFTPUploadHTML and deletes them. The status window is
    ''' hidden before each message so it does not cover it.
    ''' </summary>
    Private Sub btCheckFTP_Click(sender As Object, e As EventArgs) Handles btCheckFTP.Click
        Using frm As New frmStatus()
            frm.DisplayImage = frmStatus.StatusImageEnum.InProgress
            frm.Show("Connexion en cours, veuillez patienter ...")
            Try
                'Création des fichiers temporaires
                My.Computer.FileSystem.WriteAllText("index.htm", My.Resources.index, False)
                My.Computer.FileSystem.WriteAllText("Menu.htm", My.Resources.Menu, False)
                My.Resources.Logo.Save("Logo.png", System.Drawing.Imaging.ImageFormat.Png)

                Dim uploadList As New List(Of String)
                uploadList.Add("index.htm")
                uploadList.Add("Menu.htm")
                uploadList.Add("Logo.png")
                SFTPUploadHTML(uploadList)

                'Suppression des fichiers temporaires crées
                My.Computer.FileSystem.DeleteFile("index.htm")
                My.Computer.FileSystem.DeleteFile("Menu.htm")
                My.Computer.FileSystem.DeleteFile("Logo.png")

                frm.Hide()
                SyvozaMessage.Show("Les paramètres web ont été entrés correctement, le site web a bien été initialisé", "Options")
            Catch ex As Exception
                Dim errorMes As String = ""

                ' Reply codes 550 and 530 found in the exception text add a hint about the folder
                ' or the credentials; any other error gets no hint, only the full exception text.
                If ex.Message.Contains("(550)") Then
                    errorMes = "Vérifiez le répertoire de publication"
                ElseIf ex.Message.Contains("(530)") Then
                    errorMes = "Vérifiez le nom d'utilisateur et le mot de passe"
                End If


                frm.Hide()
                SyvozaMessage.Show("Les paramètres web ne sont pas corrects:" & errorMes, ex.ToString(), "Options")

            End Try
        End Using
    End Sub

    Private Sub SFTPUploadHTML(uploadList As List(Of String))
        ' The Using block disposes the connection when it ends, including when Connect or an
        ' upload throws; such exceptions propagate to the Catch in btCheckFTP_Click.
        Using oSecureFTP As New EnterpriseDT.Net.Ftp.SecureFTPConnection()
            oSecureFTP.LicenseOwner = "YOUR_LICENSE_OWNER"
            oSecureFTP.LicenseKey = "YOUR_LICENSE_KEY"
            oSecureFTP.Protocol = EnterpriseDT.Net.Ftp.FileTransferProtocol.SFTP
            oSecureFTP.ServerValidation = EnterpriseDT.Net.Ftp.SecureFTPServerValidationType.None

            oSecureFTP.ServerAddress = tbFTPServer.Text
            ' The port text is converted implicitly to a number, so a non-numeric entry throws
            ' before connecting.
            oSecureFTP.ServerPort = tbFTPPort.Text
            oSecureFTP.UserName = tbFTPUser.Text
            oSecureFTP.Password = tbFTPPass.Text
            oSecureFTP.Timeout = 5000
            oSecureFTP.Connect()

            Dim strRemoteFileName As String
            For Each sFileLocal As String In uploadList
                'We construct the destination file path 
                strRemoteFileName = String.Format("{0}/{1}", tbFTPDirectory.Text, sFileLocal)
                oSecureFTP.UploadFile(sFileLocal, strRemoteFileName, EnterpriseDT.Net.Ftp.WriteMode.Overwrite)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' -1 stands for no logo. The getter returns Right when none of the other three radios is
    ''' checked, and the setter leaves all radios unchanged for a value it does not list.
    ''' </summary>
    Private Property LogoPosition As LogoPos
        Get
            If rbLogoPositionNone.Checked Then
                Return -1
            ElseIf rbLogoPositionLeft.Checked Then
                Return LogoPos.Left
            ElseIf rbLogoPositionCenter.Checked Then
                Return LogoPos.Center
            Else
                Return LogoPos.Right
            End If
        End Get
        Set(value As LogoPos)
            Select Case value
                Case -1
                    rbLogoPositionNone.Checked = True
                Case LogoPos.Left
                    rbLogoPositionLeft.Checked = True
                Case LogoPos.Right
                    rbLogoPositionRight.Checked = True
                Case LogoPos.Center
                    rbLogoPositionCenter.Checked = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The store exclusion list is usable only while loyalty is shared between stores.
    ''' </summary>
    Private Sub chkShareFidelMag_CheckedChanged(sender As Object, e As EventArgs) Handles chkShareFidelMag.CheckedChanged
        btExcludeMagFidel.Enabled = chkShareFidelMag.Checked
    End Sub
End Class
