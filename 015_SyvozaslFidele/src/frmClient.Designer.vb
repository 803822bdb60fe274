<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClient
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClient))
        Me.err = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.lblDateCrea = New C1.Win.C1Input.C1Label()
        Me.btDetails = New System.Windows.Forms.Button()
        Me.pnlTauxFixe = New System.Windows.Forms.Panel()
        Me.cbTauxFixe = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tbMoisNaiss = New C1.Win.C1Input.C1TextBox()
        Me.tbJourNaiss = New C1.Win.C1Input.C1TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbAnneeNaiss = New C1.Win.C1Input.C1TextBox()
        Me.lblMobile = New System.Windows.Forms.Label()
        Me.tbAdresse2 = New C1.Win.C1Input.C1TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btPrint = New System.Windows.Forms.Button()
        Me.lblMail = New System.Windows.Forms.Label()
        Me.tbVille = New C1.Win.C1Input.C1TextBox()
        Me.tbCodePostal = New C1.Win.C1Input.C1TextBox()
        Me.tbAdresse = New C1.Win.C1Input.C1TextBox()
        Me.tbNom = New C1.Win.C1Input.C1TextBox()
        Me.lblNumFidel = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbIntitule = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblVille = New System.Windows.Forms.Label()
        Me.lblCP = New System.Windows.Forms.Label()
        Me.lblAdr = New System.Windows.Forms.Label()
        Me.lblTel = New System.Windows.Forms.Label()
        Me.lblPrenom = New System.Windows.Forms.Label()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbNaissInvisible = New C1.Win.C1Input.C1TextBox()
        Me.pbMobileValidation = New System.Windows.Forms.PictureBox()
        Me.chkOptinMail = New System.Windows.Forms.CheckBox()
        Me.chkOptInSMS = New System.Windows.Forms.CheckBox()
        Me.lblInvalidMobile = New System.Windows.Forms.Label()
        Me.pbMailValidation = New System.Windows.Forms.PictureBox()
        Me.btValidateMail = New System.Windows.Forms.Button()
        Me.btMailGmail = New System.Windows.Forms.Button()
        Me.btMailHotmailFr = New System.Windows.Forms.Button()
        Me.btMailHotmailCom = New System.Windows.Forms.Button()
        Me.btMailYahoo = New System.Windows.Forms.Button()
        Me.btMailOrange = New System.Windows.Forms.Button()
        Me.btMailFree = New System.Windows.Forms.Button()
        Me.tbPrenom = New C1.Win.C1Input.C1TextBox()
        Me.tbPays = New C1.Win.C1Input.C1TextBox()
        Me.tbObs = New C1.Win.C1Input.C1TextBox()
        Me.tbNumInterne = New C1.Win.C1Input.C1TextBox()
        Me.tbEmail = New C1.Win.C1Input.C1TextBox()
        Me.tbTel = New C1.Win.C1Input.C1TextBox()
        Me.tbTelMobile = New C1.Win.C1Input.C1TextBox()
        Me.pnlNaissance = New System.Windows.Forms.Panel()
        Me.pnlBoutons = New System.Windows.Forms.Panel()
        Me.btSave = New System.Windows.Forms.Button()
        Me.pnlEnfants = New System.Windows.Forms.Panel()
        Me.dgvEnfants = New System.Windows.Forms.DataGridView()
        Me.chkEnceinte = New System.Windows.Forms.CheckBox()
        Me.dtpDateAccouchement = New System.Windows.Forms.DateTimePicker()
        Me.btAddEnfant = New System.Windows.Forms.Button()
        CType(Me.err, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDateCrea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTauxFixe.SuspendLayout()
        CType(Me.tbMoisNaiss, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbJourNaiss, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAnneeNaiss, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAdresse2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbVille, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbCodePostal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAdresse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbNom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbNaissInvisible, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMobileValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMailValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPrenom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbNumInterne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTelMobile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNaissance.SuspendLayout()
        Me.pnlBoutons.SuspendLayout()
        Me.pnlEnfants.SuspendLayout()
        CType(Me.dgvEnfants, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'err
        '
        Me.err.ContainerControl = Me
        '
        'lblDateCrea
        '
        Me.lblDateCrea.BackColor = System.Drawing.Color.Transparent
        Me.lblDateCrea.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDateCrea.DataType = GetType(Date)
        resources.ApplyResources(Me.lblDateCrea, "lblDateCrea")
        Me.lblDateCrea.ForeColor = System.Drawing.Color.Black
        Me.lblDateCrea.Name = "lblDateCrea"
        '
        'btDetails
        '
        resources.ApplyResources(Me.btDetails, "btDetails")
        Me.btDetails.Name = "btDetails"
        '
        'pnlTauxFixe
        '
        Me.pnlTauxFixe.Controls.Add(Me.cbTauxFixe)
        Me.pnlTauxFixe.Controls.Add(Me.Label16)
        resources.ApplyResources(Me.pnlTauxFixe, "pnlTauxFixe")
        Me.pnlTauxFixe.Name = "pnlTauxFixe"
        '
        'cbTauxFixe
        '
        Me.cbTauxFixe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTauxFixe.FormattingEnabled = True
        resources.ApplyResources(Me.cbTauxFixe, "cbTauxFixe")
        Me.cbTauxFixe.Name = "cbTauxFixe"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'tbMoisNaiss
        '
        resources.ApplyResources(Me.tbMoisNaiss, "tbMoisNaiss")
        Me.tbMoisNaiss.DataType = GetType(Short)
        Me.tbMoisNaiss.Name = "tbMoisNaiss"
        '
        'tbJourNaiss
        '
        resources.ApplyResources(Me.tbJourNaiss, "tbJourNaiss")
        Me.tbJourNaiss.DataType = GetType(Short)
        Me.tbJourNaiss.Name = "tbJourNaiss"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'tbAnneeNaiss
        '
        resources.ApplyResources(Me.tbAnneeNaiss, "tbAnneeNaiss")
        Me.tbAnneeNaiss.DataType = GetType(Short)
        Me.tbAnneeNaiss.Name = "tbAnneeNaiss"
        '
        'lblMobile
        '
        resources.ApplyResources(Me.lblMobile, "lblMobile")
        Me.lblMobile.Name = "lblMobile"
        '
        'tbAdresse2
        '
        resources.ApplyResources(Me.tbAdresse2, "tbAdresse2")
        Me.tbAdresse2.Name = "tbAdresse2"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        '
        'lblMail
        '
        resources.ApplyResources(Me.lblMail, "lblMail")
        Me.lblMail.Name = "lblMail"
        '
        'tbVille
        '
        resources.ApplyResources(Me.tbVille, "tbVille")
        Me.tbVille.Name = "tbVille"
        '
        'tbCodePostal
        '
        resources.ApplyResources(Me.tbCodePostal, "tbCodePostal")
        Me.tbCodePostal.Name = "tbCodePostal"
        '
        'tbAdresse
        '
        resources.ApplyResources(Me.tbAdresse, "tbAdresse")
        Me.tbAdresse.Name = "tbAdresse"
        '
        'tbNom
        '
        resources.ApplyResources(Me.tbNom, "tbNom")
        Me.tbNom.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbNom.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbNom.Name = "tbNom"
        '
        'lblNumFidel
        '
        resources.ApplyResources(Me.lblNumFidel, "lblNumFidel")
        Me.lblNumFidel.Name = "lblNumFidel"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'cbIntitule
        '
        Me.cbIntitule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbIntitule, "cbIntitule")
        Me.cbIntitule.Name = "cbIntitule"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'lblVille
        '
        resources.ApplyResources(Me.lblVille, "lblVille")
        Me.lblVille.Name = "lblVille"
        '
        'lblCP
        '
        resources.ApplyResources(Me.lblCP, "lblCP")
        Me.lblCP.Name = "lblCP"
        '
        'lblAdr
        '
        resources.ApplyResources(Me.lblAdr, "lblAdr")
        Me.lblAdr.Name = "lblAdr"
        '
        'lblTel
        '
        resources.ApplyResources(Me.lblTel, "lblTel")
        Me.lblTel.Name = "lblTel"
        '
        'lblPrenom
        '
        resources.ApplyResources(Me.lblPrenom, "lblPrenom")
        Me.lblPrenom.Name = "lblPrenom"
        '
        'lblNom
        '
        resources.ApplyResources(Me.lblNom, "lblNom")
        Me.lblNom.Name = "lblNom"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbNaissInvisible
        '
        resources.ApplyResources(Me.tbNaissInvisible, "tbNaissInvisible")
        Me.tbNaissInvisible.DataType = GetType(Short)
        Me.tbNaissInvisible.Name = "tbNaissInvisible"
        '
        'pbMobileValidation
        '
        Me.pbMobileValidation.BackgroundImage = My.Resources.button_ok
        resources.ApplyResources(Me.pbMobileValidation, "pbMobileValidation")
        Me.pbMobileValidation.Name = "pbMobileValidation"
        Me.pbMobileValidation.TabStop = False
        Me.tTip.SetToolTip(Me.pbMobileValidation, resources.GetString("pbMobileValidation.ToolTip"))
        '
        'chkOptinMail
        '
        resources.ApplyResources(Me.chkOptinMail, "chkOptinMail")
        Me.chkOptinMail.Name = "chkOptinMail"
        Me.tTip.SetToolTip(Me.chkOptinMail, resources.GetString("chkOptinMail.ToolTip"))
        Me.chkOptinMail.UseVisualStyleBackColor = True
        '
        'chkOptInSMS
        '
        resources.ApplyResources(Me.chkOptInSMS, "chkOptInSMS")
        Me.chkOptInSMS.Name = "chkOptInSMS"
        Me.tTip.SetToolTip(Me.chkOptInSMS, resources.GetString("chkOptInSMS.ToolTip"))
        Me.chkOptInSMS.UseVisualStyleBackColor = True
        '
        'lblInvalidMobile
        '
        resources.ApplyResources(Me.lblInvalidMobile, "lblInvalidMobile")
        Me.lblInvalidMobile.ForeColor = System.Drawing.Color.Red
        Me.lblInvalidMobile.Name = "lblInvalidMobile"
        Me.tTip.SetToolTip(Me.lblInvalidMobile, resources.GetString("lblInvalidMobile.ToolTip"))
        '
        'pbMailValidation
        '
        Me.pbMailValidation.BackgroundImage = My.Resources.button_ok
        resources.ApplyResources(Me.pbMailValidation, "pbMailValidation")
        Me.pbMailValidation.Name = "pbMailValidation"
        Me.pbMailValidation.TabStop = False
        Me.tTip.SetToolTip(Me.pbMailValidation, resources.GetString("pbMailValidation.ToolTip"))
        '
        'btValidateMail
        '
        resources.ApplyResources(Me.btValidateMail, "btValidateMail")
        Me.btValidateMail.Name = "btValidateMail"
        Me.tTip.SetToolTip(Me.btValidateMail, resources.GetString("btValidateMail.ToolTip"))
        Me.btValidateMail.UseVisualStyleBackColor = True
        '
        'btMailGmail
        '
        resources.ApplyResources(Me.btMailGmail, "btMailGmail")
        Me.btMailGmail.Name = "btMailGmail"
        Me.btMailGmail.UseVisualStyleBackColor = True
        '
        'btMailHotmailFr
        '
        resources.ApplyResources(Me.btMailHotmailFr, "btMailHotmailFr")
        Me.btMailHotmailFr.Name = "btMailHotmailFr"
        Me.btMailHotmailFr.UseVisualStyleBackColor = True
        '
        'btMailHotmailCom
        '
        resources.ApplyResources(Me.btMailHotmailCom, "btMailHotmailCom")
        Me.btMailHotmailCom.Name = "btMailHotmailCom"
        Me.btMailHotmailCom.UseVisualStyleBackColor = True
        '
        'btMailYahoo
        '
        resources.ApplyResources(Me.btMailYahoo, "btMailYahoo")
        Me.btMailYahoo.Name = "btMailYahoo"
        Me.btMailYahoo.UseVisualStyleBackColor = True
        '
        'btMailOrange
        '
        resources.ApplyResources(Me.btMailOrange, "btMailOrange")
        Me.btMailOrange.Name = "btMailOrange"
        Me.btMailOrange.UseVisualStyleBackColor = True
        '
        'btMailFree
        '
        resources.ApplyResources(Me.btMailFree, "btMailFree")
        Me.btMailFree.Name = "btMailFree"
        Me.btMailFree.UseVisualStyleBackColor = True
        '
        'tbPrenom
        '
        resources.ApplyResources(Me.tbPrenom, "tbPrenom")
        Me.tbPrenom.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbPrenom.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbPrenom.Name = "tbPrenom"
        '
        'tbPays
        '
        resources.ApplyResources(Me.tbPays, "tbPays")
        Me.tbPays.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbPays.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbPays.Name = "tbPays"
        '
        'tbObs
        '
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbObs.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbObs.Name = "tbObs"
        '
        'tbNumInterne
        '
        resources.ApplyResources(Me.tbNumInterne, "tbNumInterne")
        Me.tbNumInterne.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbNumInterne.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbNumInterne.Name = "tbNumInterne"
        '
        'tbEmail
        '
        resources.ApplyResources(Me.tbEmail, "tbEmail")
        Me.tbEmail.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbEmail.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbEmail.Name = "tbEmail"
        '
        'tbTel
        '
        resources.ApplyResources(Me.tbTel, "tbTel")
        Me.tbTel.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbTel.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbTel.Name = "tbTel"
        '
        'tbTelMobile
        '
        resources.ApplyResources(Me.tbTelMobile, "tbTelMobile")
        Me.tbTelMobile.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("tbTelMobile.ErrorInfo.ShowErrorMessage"), Boolean)
        Me.tbTelMobile.Name = "tbTelMobile"
        '
        'pnlNaissance
        '
        Me.pnlNaissance.BackColor = System.Drawing.Color.Transparent
        Me.pnlNaissance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNaissance.Controls.Add(Me.tbJourNaiss)
        Me.pnlNaissance.Controls.Add(Me.Label13)
        Me.pnlNaissance.Controls.Add(Me.tbMoisNaiss)
        Me.pnlNaissance.Controls.Add(Me.Label7)
        Me.pnlNaissance.Controls.Add(Me.Label14)
        Me.pnlNaissance.Controls.Add(Me.tbAnneeNaiss)
        Me.pnlNaissance.Controls.Add(Me.tbNaissInvisible)
        resources.ApplyResources(Me.pnlNaissance, "pnlNaissance")
        Me.pnlNaissance.Name = "pnlNaissance"
        '
        'pnlBoutons
        '
        Me.pnlBoutons.Controls.Add(Me.btSave)
        Me.pnlBoutons.Controls.Add(Me.btPrint)
        Me.pnlBoutons.Controls.Add(Me.btCancel)
        Me.pnlBoutons.Controls.Add(Me.btOK)
        Me.pnlBoutons.Controls.Add(Me.btDetails)
        resources.ApplyResources(Me.pnlBoutons, "pnlBoutons")
        Me.pnlBoutons.Name = "pnlBoutons"
        '
        'btSave
        '
        resources.ApplyResources(Me.btSave, "btSave")
        Me.btSave.Name = "btSave"
        '
        'pnlEnfants
        '
        Me.pnlEnfants.Controls.Add(Me.dgvEnfants)
        resources.ApplyResources(Me.pnlEnfants, "pnlEnfants")
        Me.pnlEnfants.Name = "pnlEnfants"
        '
        'dgvEnfants
        '
        Me.dgvEnfants.AllowUserToAddRows = False
        Me.dgvEnfants.AllowUserToResizeRows = False
        Me.dgvEnfants.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvEnfants.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvEnfants, "dgvEnfants")
        Me.dgvEnfants.MultiSelect = False
        Me.dgvEnfants.Name = "dgvEnfants"
        '
        'chkEnceinte
        '
        resources.ApplyResources(Me.chkEnceinte, "chkEnceinte")
        Me.chkEnceinte.Name = "chkEnceinte"
        Me.chkEnceinte.UseVisualStyleBackColor = True
        '
        'dtpDateAccouchement
        '
        resources.ApplyResources(Me.dtpDateAccouchement, "dtpDateAccouchement")
        Me.dtpDateAccouchement.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDateAccouchement.Name = "dtpDateAccouchement"
        Me.tTip.SetToolTip(Me.dtpDateAccouchement, resources.GetString("dtpDateAccouchement.ToolTip"))
        '
        'btAddEnfant
        '
        resources.ApplyResources(Me.btAddEnfant, "btAddEnfant")
        Me.btAddEnfant.Name = "btAddEnfant"
        '
        'frmClient
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.lblDateCrea)
        Me.Controls.Add(Me.btAddEnfant)
        Me.Controls.Add(Me.dtpDateAccouchement)
        Me.Controls.Add(Me.chkEnceinte)
        Me.Controls.Add(Me.pnlEnfants)
        Me.Controls.Add(Me.pnlBoutons)
        Me.Controls.Add(Me.pnlNaissance)
        Me.Controls.Add(Me.tbTelMobile)
        Me.Controls.Add(Me.tbTel)
        Me.Controls.Add(Me.tbEmail)
        Me.Controls.Add(Me.tbNumInterne)
        Me.Controls.Add(Me.tbObs)
        Me.Controls.Add(Me.tbPays)
        Me.Controls.Add(Me.tbPrenom)
        Me.Controls.Add(Me.btMailFree)
        Me.Controls.Add(Me.btMailOrange)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btMailYahoo)
        Me.Controls.Add(Me.btMailHotmailCom)
        Me.Controls.Add(Me.tbAdresse)
        Me.Controls.Add(Me.btMailHotmailFr)
        Me.Controls.Add(Me.tbCodePostal)
        Me.Controls.Add(Me.btMailGmail)
        Me.Controls.Add(Me.tbNom)
        Me.Controls.Add(Me.pbMobileValidation)
        Me.Controls.Add(Me.tbVille)
        Me.Controls.Add(Me.chkOptinMail)
        Me.Controls.Add(Me.lblNumFidel)
        Me.Controls.Add(Me.chkOptInSMS)
        Me.Controls.Add(Me.lblMail)
        Me.Controls.Add(Me.lblInvalidMobile)
        Me.Controls.Add(Me.pbMailValidation)
        Me.Controls.Add(Me.btValidateMail)
        Me.Controls.Add(Me.lblNom)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblPrenom)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.lblTel)
        Me.Controls.Add(Me.tbAdresse2)
        Me.Controls.Add(Me.pnlTauxFixe)
        Me.Controls.Add(Me.lblAdr)
        Me.Controls.Add(Me.lblMobile)
        Me.Controls.Add(Me.lblCP)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.lblVille)
        Me.Controls.Add(Me.cbIntitule)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Name = "frmClient"
        CType(Me.err, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDateCrea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTauxFixe.ResumeLayout(False)
        CType(Me.tbMoisNaiss, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbJourNaiss, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAnneeNaiss, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAdresse2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbVille, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbCodePostal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAdresse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbNom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbNaissInvisible, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMobileValidation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMailValidation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPrenom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbNumInterne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTelMobile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNaissance.ResumeLayout(False)
        Me.pnlBoutons.ResumeLayout(False)
        Me.pnlEnfants.ResumeLayout(False)
        CType(Me.dgvEnfants, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents err As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblDateCrea As C1.Win.C1Input.C1Label
    Friend WithEvents btDetails As System.Windows.Forms.Button
    Friend WithEvents pnlTauxFixe As System.Windows.Forms.Panel
    Friend WithEvents cbTauxFixe As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbMoisNaiss As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbJourNaiss As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbAnneeNaiss As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblMobile As System.Windows.Forms.Label
    Friend WithEvents tbAdresse2 As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btPrint As System.Windows.Forms.Button
    Friend WithEvents lblMail As System.Windows.Forms.Label
    Friend WithEvents tbVille As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbCodePostal As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbAdresse As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbNom As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblNumFidel As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cbIntitule As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblVille As System.Windows.Forms.Label
    Friend WithEvents lblCP As System.Windows.Forms.Label
    Friend WithEvents lblAdr As System.Windows.Forms.Label
    Friend WithEvents lblTel As System.Windows.Forms.Label
    Friend WithEvents lblPrenom As System.Windows.Forms.Label
    Friend WithEvents lblNom As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbNaissInvisible As C1.Win.C1Input.C1TextBox
    Friend WithEvents btValidateMail As System.Windows.Forms.Button
    Friend WithEvents pbMailValidation As System.Windows.Forms.PictureBox
    Friend WithEvents lblInvalidMobile As System.Windows.Forms.Label
    Friend WithEvents chkOptinMail As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptInSMS As System.Windows.Forms.CheckBox
    Friend WithEvents pbMobileValidation As System.Windows.Forms.PictureBox
    Friend WithEvents btMailFree As System.Windows.Forms.Button
    Friend WithEvents btMailOrange As System.Windows.Forms.Button
    Friend WithEvents btMailYahoo As System.Windows.Forms.Button
    Friend WithEvents btMailHotmailCom As System.Windows.Forms.Button
    Friend WithEvents btMailHotmailFr As System.Windows.Forms.Button
    Friend WithEvents btMailGmail As System.Windows.Forms.Button
    Friend WithEvents tbPrenom As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbPays As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbObs As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbTelMobile As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbTel As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbEmail As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbNumInterne As C1.Win.C1Input.C1TextBox
    Friend WithEvents pnlNaissance As System.Windows.Forms.Panel
    Friend WithEvents pnlBoutons As System.Windows.Forms.Panel
    Friend WithEvents pnlEnfants As System.Windows.Forms.Panel
    Friend WithEvents chkEnceinte As System.Windows.Forms.CheckBox
    Friend WithEvents dgvEnfants As System.Windows.Forms.DataGridView
    Friend WithEvents dtpDateAccouchement As System.Windows.Forms.DateTimePicker
    Friend WithEvents btAddEnfant As Button
    Friend WithEvents btSave As Button
End Class
