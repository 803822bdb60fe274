Partial Class frmMag
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dvMag As C1.Data.C1DataView
    Friend WithEvents DSMagFull As C1.Data.C1DataSet
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents lblMag As System.Windows.Forms.Label
    Friend WithEvents tbCodePostal As System.Windows.Forms.TextBox
    Friend WithEvents tbTelTwo As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbTelOne As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbResponsable As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tbSiren As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbVille As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbFax As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbAdresse As System.Windows.Forms.TextBox
    Friend WithEvents tbInitiales As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbPays As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tbNom As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblTypeTVA As C1.Win.C1Input.C1Label
    Friend WithEvents gbTypeTVA As System.Windows.Forms.GroupBox
    Friend WithEvents rbInternational As System.Windows.Forms.RadioButton
    Friend WithEvents rbNational As System.Windows.Forms.RadioButton
    Friend WithEvents gbFacturation As System.Windows.Forms.GroupBox
    Friend WithEvents tbTransportTVA As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents gbTransport As System.Windows.Forms.GroupBox
    Friend WithEvents tbTransportMontant As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tbTransportPTotal As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents tbTransportMontantPiece As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbRemise As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbEscompte As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btCopyFactInfo As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents tbChange As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbShortName As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ucMentionFacture1 As Syvoza.slCommun.ucMentionFacture
    Friend WithEvents lblMention As C1.Win.C1Input.C1Label
    Friend WithEvents dtMag As C1.Win.C1Command.C1DockingTab
    Friend WithEvents dtpInfo As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents dtpFacturation As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents gbCompta As System.Windows.Forms.GroupBox
    Friend WithEvents tbCompteAux As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents tbLibelle As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents UcModeRetrocession1 As Syvoza.slCommun.ucModeRetrocession
    Friend WithEvents tbAdresse2 As System.Windows.Forms.TextBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMag))
        Me.dvMag = New C1.Data.C1DataView()
        Me.DSMagFull = New C1.Data.C1DataSet()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.lblMag = New System.Windows.Forms.Label()
        Me.tbCodePostal = New System.Windows.Forms.TextBox()
        Me.tbTelTwo = New C1.Win.C1Input.C1TextBox()
        Me.tbTelOne = New C1.Win.C1Input.C1TextBox()
        Me.tbResponsable = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.tbSiren = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbEmail = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbVille = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbFax = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbAdresse = New System.Windows.Forms.TextBox()
        Me.tbInitiales = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbPays = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tbAdresse2 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbNom = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblTypeTVA = New C1.Win.C1Input.C1Label()
        Me.gbTypeTVA = New System.Windows.Forms.GroupBox()
        Me.rbInternational = New System.Windows.Forms.RadioButton()
        Me.rbNational = New System.Windows.Forms.RadioButton()
        Me.gbFacturation = New System.Windows.Forms.GroupBox()
        Me.ucMentionFacture1 = New Syvoza.slCommun.ucMentionFacture()
        Me.btCopyFactInfo = New System.Windows.Forms.Button()
        Me.tbEscompte = New C1.Win.C1Input.C1TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.tbTransportTVA = New C1.Win.C1Input.C1TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.gbTransport = New System.Windows.Forms.GroupBox()
        Me.tbTransportMontant = New C1.Win.C1Input.C1TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tbTransportPTotal = New C1.Win.C1Input.C1TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.tbTransportMontantPiece = New C1.Win.C1Input.C1TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tbRemise = New C1.Win.C1Input.C1TextBox()
        Me.lblMention = New C1.Win.C1Input.C1Label()
        Me.tbChange = New C1.Win.C1Input.C1TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tbShortName = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.dtMag = New C1.Win.C1Command.C1DockingTab()
        Me.dtpInfo = New C1.Win.C1Command.C1DockingTabPage()
        Me.UcModeRetrocession1 = New Syvoza.slCommun.ucModeRetrocession()
        Me.gbCompta = New System.Windows.Forms.GroupBox()
        Me.tbCompteAux = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.tbLibelle = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.dtpFacturation = New C1.Win.C1Command.C1DockingTabPage()
        CType(Me.dvMag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSMagFull, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTelTwo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTelOne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblTypeTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbTypeTVA.SuspendLayout()
        Me.gbFacturation.SuspendLayout()
        CType(Me.tbEscompte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTransportTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbTransport.SuspendLayout()
        CType(Me.tbTransportMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTransportPTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTransportMontantPiece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblMention, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtMag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dtMag.SuspendLayout()
        Me.dtpInfo.SuspendLayout()
        Me.gbCompta.SuspendLayout()
        Me.dtpFacturation.SuspendLayout()
        Me.SuspendLayout()
        '
        'dvMag
        '
        Me.dvMag.BindingContextCtrl = Me
        Me.dvMag.DataSet = Me.DSMagFull
        Me.dvMag.Sort = "id"
        Me.dvMag.TableName = ""
        Me.dvMag.TableViewName = "FournMag"
        '
        'DSMagFull
        '
        Me.DSMagFull.BindingContextCtrl = Me
        Me.DSMagFull.DataLibrary = "slDataLibrary"
        Me.DSMagFull.DataLibraryUrl = ""
        Me.DSMagFull.DataSetDef = "DSMagFull"
        Me.DSMagFull.FillOnRequest = False
        Me.DSMagFull.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSMagFull.Name = "DSMagFull"
        Me.DSMagFull.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSMagFull.SchemaDef = Nothing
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
        'lblMag
        '
        resources.ApplyResources(Me.lblMag, "lblMag")
        Me.lblMag.Name = "lblMag"
        '
        'tbCodePostal
        '
        Me.tbCodePostal.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "code_postal", True))
        resources.ApplyResources(Me.tbCodePostal, "tbCodePostal")
        Me.tbCodePostal.Name = "tbCodePostal"
        '
        'tbTelTwo
        '
        resources.ApplyResources(Me.tbTelTwo, "tbTelTwo")
        Me.tbTelTwo.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "telephone2", True))
        Me.tbTelTwo.Name = "tbTelTwo"
        '
        'tbTelOne
        '
        resources.ApplyResources(Me.tbTelOne, "tbTelOne")
        Me.tbTelOne.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "telephone1", True))
        Me.tbTelOne.Name = "tbTelOne"
        '
        'tbResponsable
        '
        Me.tbResponsable.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "responsable", True))
        resources.ApplyResources(Me.tbResponsable, "tbResponsable")
        Me.tbResponsable.Name = "tbResponsable"
        '
        'Label21
        '
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'tbSiren
        '
        Me.tbSiren.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "siret", True))
        resources.ApplyResources(Me.tbSiren, "tbSiren")
        Me.tbSiren.Name = "tbSiren"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'tbEmail
        '
        Me.tbEmail.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "email", True))
        resources.ApplyResources(Me.tbEmail, "tbEmail")
        Me.tbEmail.Name = "tbEmail"
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'tbVille
        '
        Me.tbVille.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "ville", True))
        resources.ApplyResources(Me.tbVille, "tbVille")
        Me.tbVille.Name = "tbVille"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'tbFax
        '
        Me.tbFax.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "telecopie", True))
        resources.ApplyResources(Me.tbFax, "tbFax")
        Me.tbFax.Name = "tbFax"
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbAdresse
        '
        Me.tbAdresse.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "adresse", True))
        resources.ApplyResources(Me.tbAdresse, "tbAdresse")
        Me.tbAdresse.Name = "tbAdresse"
        '
        'tbInitiales
        '
        Me.tbInitiales.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "initiales", True))
        resources.ApplyResources(Me.tbInitiales, "tbInitiales")
        Me.tbInitiales.Name = "tbInitiales"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbPays
        '
        Me.tbPays.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "pays", True))
        resources.ApplyResources(Me.tbPays, "tbPays")
        Me.tbPays.Name = "tbPays"
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'tbAdresse2
        '
        Me.tbAdresse2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "adresse2", True))
        resources.ApplyResources(Me.tbAdresse2, "tbAdresse2")
        Me.tbAdresse2.Name = "tbAdresse2"
        '
        'Label12
        '
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'tbNom
        '
        Me.tbNom.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "societe", True))
        resources.ApplyResources(Me.tbNom, "tbNom")
        Me.tbNom.Name = "tbNom"
        '
        'TextBox1
        '
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "codeTVA", True))
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        '
        'Label13
        '
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TextBox2
        '
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "codeAPE", True))
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        '
        'TextBox3
        '
        Me.TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "capital", True))
        resources.ApplyResources(Me.TextBox3, "TextBox3")
        Me.TextBox3.Name = "TextBox3"
        '
        'Label14
        '
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'lblTypeTVA
        '
        resources.ApplyResources(Me.lblTypeTVA, "lblTypeTVA")
        Me.lblTypeTVA.BackColor = System.Drawing.Color.Transparent
        Me.lblTypeTVA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTypeTVA.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "typeTVA", True))
        Me.lblTypeTVA.DataType = GetType(Integer)
        Me.lblTypeTVA.ForeColor = System.Drawing.Color.Black
        Me.lblTypeTVA.Name = "lblTypeTVA"
        '
        'gbTypeTVA
        '
        Me.gbTypeTVA.Controls.Add(Me.rbInternational)
        Me.gbTypeTVA.Controls.Add(Me.rbNational)
        resources.ApplyResources(Me.gbTypeTVA, "gbTypeTVA")
        Me.gbTypeTVA.Name = "gbTypeTVA"
        Me.gbTypeTVA.TabStop = False
        '
        'rbInternational
        '
        resources.ApplyResources(Me.rbInternational, "rbInternational")
        Me.rbInternational.Name = "rbInternational"
        Me.rbInternational.UseVisualStyleBackColor = True
        '
        'rbNational
        '
        resources.ApplyResources(Me.rbNational, "rbNational")
        Me.rbNational.Checked = True
        Me.rbNational.Name = "rbNational"
        Me.rbNational.TabStop = True
        Me.rbNational.UseVisualStyleBackColor = True
        '
        'gbFacturation
        '
        Me.gbFacturation.Controls.Add(Me.lblMention)
        Me.gbFacturation.Controls.Add(Me.ucMentionFacture1)
        Me.gbFacturation.Controls.Add(Me.btCopyFactInfo)
        Me.gbFacturation.Controls.Add(Me.tbEscompte)
        Me.gbFacturation.Controls.Add(Me.Label18)
        Me.gbFacturation.Controls.Add(Me.tbTransportTVA)
        Me.gbFacturation.Controls.Add(Me.Label37)
        Me.gbFacturation.Controls.Add(Me.gbTransport)
        Me.gbFacturation.Controls.Add(Me.Label17)
        Me.gbFacturation.Controls.Add(Me.tbRemise)
        resources.ApplyResources(Me.gbFacturation, "gbFacturation")
        Me.gbFacturation.Name = "gbFacturation"
        Me.gbFacturation.TabStop = False
        '
        'ucMentionFacture1
        '
        Me.ucMentionFacture1.idMentionFacture = 0
        resources.ApplyResources(Me.ucMentionFacture1, "ucMentionFacture1")
        Me.ucMentionFacture1.Name = "ucMentionFacture1"
        '
        'btCopyFactInfo
        '
        resources.ApplyResources(Me.btCopyFactInfo, "btCopyFactInfo")
        Me.btCopyFactInfo.Name = "btCopyFactInfo"
        '
        'tbEscompte
        '
        resources.ApplyResources(Me.tbEscompte, "tbEscompte")
        Me.tbEscompte.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "pEscompte", True))
        Me.tbEscompte.DataType = GetType(Decimal)
        Me.tbEscompte.Name = "tbEscompte"
        '
        'Label18
        '
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'tbTransportTVA
        '
        resources.ApplyResources(Me.tbTransportTVA, "tbTransportTVA")
        Me.tbTransportTVA.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "transportTVA", True))
        Me.tbTransportTVA.DataType = GetType(Decimal)
        Me.tbTransportTVA.Name = "tbTransportTVA"
        '
        'Label37
        '
        Me.Label37.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'gbTransport
        '
        Me.gbTransport.Controls.Add(Me.tbTransportMontant)
        Me.gbTransport.Controls.Add(Me.Label36)
        Me.gbTransport.Controls.Add(Me.Label16)
        Me.gbTransport.Controls.Add(Me.tbTransportPTotal)
        Me.gbTransport.Controls.Add(Me.Label27)
        Me.gbTransport.Controls.Add(Me.tbTransportMontantPiece)
        resources.ApplyResources(Me.gbTransport, "gbTransport")
        Me.gbTransport.Name = "gbTransport"
        Me.gbTransport.TabStop = False
        '
        'tbTransportMontant
        '
        resources.ApplyResources(Me.tbTransportMontant, "tbTransportMontant")
        Me.tbTransportMontant.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "transportMontant", True))
        Me.tbTransportMontant.DataType = GetType(Decimal)
        Me.tbTransportMontant.Name = "tbTransportMontant"
        '
        'Label36
        '
        Me.Label36.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'Label16
        '
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'tbTransportPTotal
        '
        resources.ApplyResources(Me.tbTransportPTotal, "tbTransportPTotal")
        Me.tbTransportPTotal.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "transportPTotal", True))
        Me.tbTransportPTotal.DataType = GetType(Decimal)
        Me.tbTransportPTotal.Name = "tbTransportPTotal"
        '
        'Label27
        '
        Me.Label27.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'tbTransportMontantPiece
        '
        resources.ApplyResources(Me.tbTransportMontantPiece, "tbTransportMontantPiece")
        Me.tbTransportMontantPiece.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "transportMontantPiece", True))
        Me.tbTransportMontantPiece.DataType = GetType(Decimal)
        Me.tbTransportMontantPiece.Name = "tbTransportMontantPiece"
        '
        'Label17
        '
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'tbRemise
        '
        resources.ApplyResources(Me.tbRemise, "tbRemise")
        Me.tbRemise.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "remise", True))
        Me.tbRemise.DataType = GetType(Decimal)
        Me.tbRemise.Name = "tbRemise"
        '
        'lblMention
        '
        resources.ApplyResources(Me.lblMention, "lblMention")
        Me.lblMention.BackColor = System.Drawing.Color.Transparent
        Me.lblMention.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMention.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "idMentionFacture", True))
        Me.lblMention.DataType = GetType(Integer)
        Me.lblMention.ForeColor = System.Drawing.Color.Black
        Me.lblMention.Name = "lblMention"
        '
        'tbChange
        '
        resources.ApplyResources(Me.tbChange, "tbChange")
        Me.tbChange.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dvMag, "tauxChange", True))
        Me.tbChange.DataType = GetType(Decimal)
        Me.tbChange.Name = "tbChange"
        Me.tTip.SetToolTip(Me.tbChange, resources.GetString("tbChange.ToolTip"))
        '
        'Label19
        '
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'tbShortName
        '
        Me.tbShortName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "nomCourt", True))
        resources.ApplyResources(Me.tbShortName, "tbShortName")
        Me.tbShortName.Name = "tbShortName"
        Me.tTip.SetToolTip(Me.tbShortName, resources.GetString("tbShortName.ToolTip"))
        '
        'Label20
        '
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'dtMag
        '
        Me.dtMag.Controls.Add(Me.dtpInfo)
        Me.dtMag.Controls.Add(Me.dtpFacturation)
        resources.ApplyResources(Me.dtMag, "dtMag")
        Me.dtMag.Name = "dtMag"
        Me.dtMag.SelectedIndex = 1
        Me.dtMag.SelectedTabBold = True
        Me.dtMag.TabsSpacing = 5
        Me.dtMag.TabStyle = C1.Win.C1Command.TabStyleEnum.VisualStudio
        Me.dtMag.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.dtMag.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        '
        'dtpInfo
        '
        Me.dtpInfo.BackColor = System.Drawing.Color.DarkGray
        Me.dtpInfo.Controls.Add(Me.UcModeRetrocession1)
        Me.dtpInfo.Controls.Add(Me.gbCompta)
        Me.dtpInfo.Controls.Add(Me.tbInitiales)
        Me.dtpInfo.Controls.Add(Me.tbShortName)
        Me.dtpInfo.Controls.Add(Me.Label20)
        Me.dtpInfo.Controls.Add(Me.Label2)
        Me.dtpInfo.Controls.Add(Me.tbNom)
        Me.dtpInfo.Controls.Add(Me.Label12)
        Me.dtpInfo.Controls.Add(Me.tbAdresse)
        Me.dtpInfo.Controls.Add(Me.Label1)
        Me.dtpInfo.Controls.Add(Me.Label4)
        Me.dtpInfo.Controls.Add(Me.Label3)
        Me.dtpInfo.Controls.Add(Me.tbVille)
        Me.dtpInfo.Controls.Add(Me.tbTelTwo)
        Me.dtpInfo.Controls.Add(Me.tbCodePostal)
        Me.dtpInfo.Controls.Add(Me.tbEmail)
        Me.dtpInfo.Controls.Add(Me.Label8)
        Me.dtpInfo.Controls.Add(Me.tbTelOne)
        Me.dtpInfo.Controls.Add(Me.Label10)
        Me.dtpInfo.Controls.Add(Me.tbResponsable)
        Me.dtpInfo.Controls.Add(Me.Label21)
        Me.dtpInfo.Controls.Add(Me.tbPays)
        Me.dtpInfo.Controls.Add(Me.tbAdresse2)
        Me.dtpInfo.Controls.Add(Me.Label11)
        Me.dtpInfo.Controls.Add(Me.tbFax)
        Me.dtpInfo.Controls.Add(Me.Label6)
        Me.dtpInfo.Controls.Add(Me.Label5)
        Me.dtpInfo.Controls.Add(Me.Label7)
        resources.ApplyResources(Me.dtpInfo, "dtpInfo")
        Me.dtpInfo.Name = "dtpInfo"
        '
        'UcModeRetrocession1
        '
        resources.ApplyResources(Me.UcModeRetrocession1, "UcModeRetrocession1")
        Me.UcModeRetrocession1.ModeUtilisation = Syvoza.slCommun.ucModeRetrocession.ModeUtilisationRetro.Modification
        Me.UcModeRetrocession1.Name = "UcModeRetrocession1"
        Me.UcModeRetrocession1.SelectedTypeRetro = Syvoza.slBase.TypeRetro.None
        '
        'gbCompta
        '
        Me.gbCompta.Controls.Add(Me.tbCompteAux)
        Me.gbCompta.Controls.Add(Me.Label39)
        Me.gbCompta.Controls.Add(Me.tbLibelle)
        Me.gbCompta.Controls.Add(Me.Label38)
        resources.ApplyResources(Me.gbCompta, "gbCompta")
        Me.gbCompta.Name = "gbCompta"
        Me.gbCompta.TabStop = False
        '
        'tbCompteAux
        '
        Me.tbCompteAux.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "compteAuxiliaire", True))
        resources.ApplyResources(Me.tbCompteAux, "tbCompteAux")
        Me.tbCompteAux.Name = "tbCompteAux"
        '
        'Label39
        '
        Me.Label39.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'tbLibelle
        '
        Me.tbLibelle.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dvMag, "libelleCompta", True))
        resources.ApplyResources(Me.tbLibelle, "tbLibelle")
        Me.tbLibelle.Name = "tbLibelle"
        '
        'Label38
        '
        Me.Label38.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'dtpFacturation
        '
        Me.dtpFacturation.BackColor = System.Drawing.Color.DarkGray
        Me.dtpFacturation.Controls.Add(Me.gbTypeTVA)
        Me.dtpFacturation.Controls.Add(Me.lblTypeTVA)
        Me.dtpFacturation.Controls.Add(Me.tbSiren)
        Me.dtpFacturation.Controls.Add(Me.gbFacturation)
        Me.dtpFacturation.Controls.Add(Me.Label19)
        Me.dtpFacturation.Controls.Add(Me.Label9)
        Me.dtpFacturation.Controls.Add(Me.tbChange)
        Me.dtpFacturation.Controls.Add(Me.Label13)
        Me.dtpFacturation.Controls.Add(Me.TextBox1)
        Me.dtpFacturation.Controls.Add(Me.TextBox2)
        Me.dtpFacturation.Controls.Add(Me.TextBox3)
        Me.dtpFacturation.Controls.Add(Me.Label15)
        Me.dtpFacturation.Controls.Add(Me.Label14)
        resources.ApplyResources(Me.dtpFacturation, "dtpFacturation")
        Me.dtpFacturation.Name = "dtpFacturation"
        '
        'frmMag
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.dtMag)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblMag)
        Me.Name = "frmMag"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        CType(Me.dvMag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSMagFull, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTelTwo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTelOne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblTypeTVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbTypeTVA.ResumeLayout(False)
        Me.gbTypeTVA.PerformLayout()
        Me.gbFacturation.ResumeLayout(False)
        Me.gbFacturation.PerformLayout()
        CType(Me.tbEscompte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTransportTVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbTransport.ResumeLayout(False)
        CType(Me.tbTransportMontant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTransportPTotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTransportMontantPiece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbRemise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblMention, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtMag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dtMag.ResumeLayout(False)
        Me.dtpInfo.ResumeLayout(False)
        Me.dtpInfo.PerformLayout()
        Me.gbCompta.ResumeLayout(False)
        Me.gbCompta.PerformLayout()
        Me.dtpFacturation.ResumeLayout(False)
        Me.dtpFacturation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
