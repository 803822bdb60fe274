Partial Class frmFidelRecherche
    Inherits slBaseGrid.frmBaseRech

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFidelRecherche))
        Me.gbFilterClient = New System.Windows.Forms.GroupBox
        Me.tblFilterCli = New System.Windows.Forms.TableLayoutPanel
        Me.cbOptinSMS = New System.Windows.Forms.ComboBox
        Me.cbOptinMail = New System.Windows.Forms.ComboBox
        Me.ucFDateDerniereVisite = New Syvoza.Detail.UcFidelFilterDate
        Me.cbIntitule = New System.Windows.Forms.ComboBox
        Me.ucFDepartement = New Syvoza.Detail.UcFidelFilterIntervalInt
        Me.Label3 = New System.Windows.Forms.Label
        Me.ucFDateCrea = New Syvoza.Detail.UcFidelFilterDate
        Me.cbMobile = New System.Windows.Forms.ComboBox
        Me.ucFDateModif = New Syvoza.Detail.UcFidelFilterDate
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkAnniv = New System.Windows.Forms.CheckBox
        Me.cbEmail = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.DSFidelRech = New C1.Data.C1DataSet
        Me.dvFidelRech = New C1.Data.C1DataView
        Me.gbFilterAchats = New System.Windows.Forms.GroupBox
        Me.ucFCA = New Syvoza.Detail.ucFidelFilterIntervalCurrency
        Me.ucFPassages = New Syvoza.Detail.UcFidelFilterIntervalInt
        Me.chkFilterPeriode = New System.Windows.Forms.CheckBox
        Me.ucDateAchats = New Syvoza.slCommun.ucDateRange
        Me.dvFidelRechPeriode = New C1.Data.C1DataView
        Me.btPrintEtiq = New System.Windows.Forms.Button
        Me.lblPrintCountT = New System.Windows.Forms.Label
        Me.lblPrintCount = New C1.Win.C1Input.C1Label
        Me.chkDisplayLastMag = New System.Windows.Forms.CheckBox
        Me.dvFidelRechLastMag = New C1.Data.C1DataView
        Me.dvFidelRechPeriodeLastMag = New C1.Data.C1DataView
        Me.btSendSMS = New System.Windows.Forms.Button
        Me.btDeleteMobile = New System.Windows.Forms.Button
        Me.btBonusFidel = New System.Windows.Forms.Button
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFilterClient.SuspendLayout()
        Me.tblFilterCli.SuspendLayout()
        CType(Me.DSFidelRech, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvFidelRech, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFilterAchats.SuspendLayout()
        CType(Me.dvFidelRechPeriode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblPrintCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvFidelRechLastMag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvFidelRechPeriodeLastMag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
        Me.elemSel.Title = "Magasins:"
        '
        'lblNoResult
        '
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 19
        Me.fgResult.StyleInfo = resources.GetString("fgResult.StyleInfo")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.btBonusFidel)
        Me.szDialog.Controls.Add(Me.btDeleteMobile)
        Me.szDialog.Controls.Add(Me.btSendSMS)
        Me.szDialog.Controls.Add(Me.chkDisplayLastMag)
        Me.szDialog.Controls.Add(Me.lblPrintCount)
        Me.szDialog.Controls.Add(Me.lblPrintCountT)
        Me.szDialog.Controls.Add(Me.btPrintEtiq)
        Me.szDialog.Controls.Add(Me.gbFilterAchats)
        Me.szDialog.Controls.Add(Me.gbFilterClient)
        Me.szDialog.GridDefinition = resources.GetString("szDialog.GridDefinition")
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.gbFilterClient, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbFilterAchats, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrintEtiq, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblPrintCountT, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblPrintCount, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkDisplayLastMag, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSendSMS, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btDeleteMobile, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btBonusFidel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 518)
        Me.C1StatusBar1.Size = New System.Drawing.Size(858, 23)
        '
        'stBarMenu
        '
        resources.ApplyResources(Me.stBarMenu, "stBarMenu")
        '
        'stBarMnuColSel
        '
        resources.ApplyResources(Me.stBarMnuColSel, "stBarMnuColSel")
        '
        'gbFilterClient
        '
        Me.gbFilterClient.Controls.Add(Me.tblFilterCli)
        resources.ApplyResources(Me.gbFilterClient, "gbFilterClient")
        Me.gbFilterClient.Name = "gbFilterClient"
        Me.gbFilterClient.TabStop = False
        '
        'tblFilterCli
        '
        resources.ApplyResources(Me.tblFilterCli, "tblFilterCli")
        Me.tblFilterCli.Controls.Add(Me.cbOptinSMS, 7, 5)
        Me.tblFilterCli.Controls.Add(Me.cbOptinMail, 9, 5)
        Me.tblFilterCli.Controls.Add(Me.ucFDateDerniereVisite, 0, 4)
        Me.tblFilterCli.Controls.Add(Me.cbIntitule, 5, 5)
        Me.tblFilterCli.Controls.Add(Me.ucFDepartement, 0, 3)
        Me.tblFilterCli.Controls.Add(Me.Label3, 4, 5)
        Me.tblFilterCli.Controls.Add(Me.ucFDateCrea, 0, 0)
        Me.tblFilterCli.Controls.Add(Me.cbMobile, 3, 5)
        Me.tblFilterCli.Controls.Add(Me.ucFDateModif, 0, 1)
        Me.tblFilterCli.Controls.Add(Me.Label2, 2, 5)
        Me.tblFilterCli.Controls.Add(Me.chkAnniv, 0, 2)
        Me.tblFilterCli.Controls.Add(Me.cbEmail, 1, 5)
        Me.tblFilterCli.Controls.Add(Me.Label1, 0, 5)
        Me.tblFilterCli.Controls.Add(Me.Label4, 6, 5)
        Me.tblFilterCli.Controls.Add(Me.Label5, 8, 5)
        Me.tblFilterCli.Name = "tblFilterCli"
        '
        'cbOptinSMS
        '
        resources.ApplyResources(Me.cbOptinSMS, "cbOptinSMS")
        Me.cbOptinSMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOptinSMS.Items.AddRange(New Object() {resources.GetString("cbOptinSMS.Items"), resources.GetString("cbOptinSMS.Items1"), resources.GetString("cbOptinSMS.Items2")})
        Me.cbOptinSMS.Name = "cbOptinSMS"
        '
        'cbOptinMail
        '
        resources.ApplyResources(Me.cbOptinMail, "cbOptinMail")
        Me.cbOptinMail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOptinMail.Items.AddRange(New Object() {resources.GetString("cbOptinMail.Items"), resources.GetString("cbOptinMail.Items1"), resources.GetString("cbOptinMail.Items2")})
        Me.cbOptinMail.Name = "cbOptinMail"
        '
        'ucFDateDerniereVisite
        '
        Me.tblFilterCli.SetColumnSpan(Me.ucFDateDerniereVisite, 10)
        Me.ucFDateDerniereVisite.DisplayText = "Dernière visite"
        resources.ApplyResources(Me.ucFDateDerniereVisite, "ucFDateDerniereVisite")
        Me.ucFDateDerniereVisite.FidelFilterValueCheckCallback = Nothing
        Me.ucFDateDerniereVisite.Name = "ucFDateDerniereVisite"
        Me.ucFDateDerniereVisite.SQLFieldName = "dernierAchat"
        Me.ucFDateDerniereVisite.ValidationMessage = Nothing
        '
        'cbIntitule
        '
        resources.ApplyResources(Me.cbIntitule, "cbIntitule")
        Me.cbIntitule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIntitule.Name = "cbIntitule"
        '
        'ucFDepartement
        '
        Me.tblFilterCli.SetColumnSpan(Me.ucFDepartement, 10)
        Me.ucFDepartement.DisplayText = "Département"
        resources.ApplyResources(Me.ucFDepartement, "ucFDepartement")
        Me.ucFDepartement.FidelFilterValueCheckCallback = Nothing
        Me.ucFDepartement.IsDepartement = True
        Me.ucFDepartement.Name = "ucFDepartement"
        Me.ucFDepartement.SQLFieldName = "cp"
        Me.ucFDepartement.ValidationMessage = "Erreur de saisie. Le département doit contenir 1, 2 ou 5 chiffres."
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ucFDateCrea
        '
        Me.tblFilterCli.SetColumnSpan(Me.ucFDateCrea, 10)
        Me.ucFDateCrea.DisplayText = "Date de création"
        resources.ApplyResources(Me.ucFDateCrea, "ucFDateCrea")
        Me.ucFDateCrea.FidelFilterValueCheckCallback = Nothing
        Me.ucFDateCrea.Name = "ucFDateCrea"
        Me.ucFDateCrea.SQLFieldName = "dateCreation"
        Me.ucFDateCrea.ValidationMessage = Nothing
        '
        'cbMobile
        '
        resources.ApplyResources(Me.cbMobile, "cbMobile")
        Me.cbMobile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMobile.Items.AddRange(New Object() {resources.GetString("cbMobile.Items"), resources.GetString("cbMobile.Items1"), resources.GetString("cbMobile.Items2")})
        Me.cbMobile.Name = "cbMobile"
        '
        'ucFDateModif
        '
        Me.tblFilterCli.SetColumnSpan(Me.ucFDateModif, 10)
        Me.ucFDateModif.DisplayText = "Date de modification"
        resources.ApplyResources(Me.ucFDateModif, "ucFDateModif")
        Me.ucFDateModif.FidelFilterValueCheckCallback = Nothing
        Me.ucFDateModif.Name = "ucFDateModif"
        Me.ucFDateModif.SQLFieldName = "dateModif"
        Me.ucFDateModif.ValidationMessage = Nothing
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'chkAnniv
        '
        Me.tblFilterCli.SetColumnSpan(Me.chkAnniv, 10)
        resources.ApplyResources(Me.chkAnniv, "chkAnniv")
        Me.chkAnniv.Name = "chkAnniv"
        '
        'cbEmail
        '
        resources.ApplyResources(Me.cbEmail, "cbEmail")
        Me.cbEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEmail.Items.AddRange(New Object() {resources.GetString("cbEmail.Items"), resources.GetString("cbEmail.Items1"), resources.GetString("cbEmail.Items2")})
        Me.cbEmail.Name = "cbEmail"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'DSFidelRech
        '
        Me.DSFidelRech.BindingContextCtrl = Me
        Me.DSFidelRech.CaseSensitive = False
        Me.DSFidelRech.DataLibrary = "slDataLibrary"
        Me.DSFidelRech.DataLibraryUrl = ""
        Me.DSFidelRech.DataSetDef = "DSFidelRech"
        Me.DSFidelRech.FillOnRequest = False
        Me.DSFidelRech.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSFidelRech.Name = "DSFidelRech"
        Me.DSFidelRech.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSFidelRech.SchemaDef = Nothing
        '
        'dvFidelRech
        '
        Me.dvFidelRech.AllowAddNew = False
        Me.dvFidelRech.AllowDelete = False
        Me.dvFidelRech.AutoRefresh = False
        Me.dvFidelRech.BindingContextCtrl = Me
        Me.dvFidelRech.DataSet = Me.DSFidelRech
        Me.dvFidelRech.TableName = ""
        Me.dvFidelRech.TableViewName = "fidelRech"
        '
        'gbFilterAchats
        '
        Me.gbFilterAchats.Controls.Add(Me.ucFCA)
        Me.gbFilterAchats.Controls.Add(Me.ucFPassages)
        Me.gbFilterAchats.Controls.Add(Me.chkFilterPeriode)
        Me.gbFilterAchats.Controls.Add(Me.ucDateAchats)
        resources.ApplyResources(Me.gbFilterAchats, "gbFilterAchats")
        Me.gbFilterAchats.Name = "gbFilterAchats"
        Me.gbFilterAchats.TabStop = False
        '
        'ucFCA
        '
        Me.ucFCA.DisplayText = "C.A."
        Me.ucFCA.FidelFilterValueCheckCallback = Nothing
        resources.ApplyResources(Me.ucFCA, "ucFCA")
        Me.ucFCA.Name = "ucFCA"
        Me.ucFCA.SQLFieldName = Nothing
        Me.ucFCA.ValidationMessage = Nothing
        '
        'ucFPassages
        '
        Me.ucFPassages.DisplayText = "Passages"
        Me.ucFPassages.FidelFilterValueCheckCallback = Nothing
        Me.ucFPassages.IsDepartement = False
        resources.ApplyResources(Me.ucFPassages, "ucFPassages")
        Me.ucFPassages.Name = "ucFPassages"
        Me.ucFPassages.SQLFieldName = Nothing
        Me.ucFPassages.ValidationMessage = Nothing
        '
        'chkFilterPeriode
        '
        resources.ApplyResources(Me.chkFilterPeriode, "chkFilterPeriode")
        Me.chkFilterPeriode.Name = "chkFilterPeriode"
        '
        'ucDateAchats
        '
        resources.ApplyResources(Me.ucDateAchats, "ucDateAchats")
        Me.ucDateAchats.IsReadOnly = False
        Me.ucDateAchats.Name = "ucDateAchats"
        Me.ucDateAchats.TitleBold = False
        Me.ucDateAchats.TitleText = ""
        '
        'dvFidelRechPeriode
        '
        Me.dvFidelRechPeriode.AllowAddNew = False
        Me.dvFidelRechPeriode.AllowDelete = False
        Me.dvFidelRechPeriode.AutoRefresh = False
        Me.dvFidelRechPeriode.BindingContextCtrl = Me
        Me.dvFidelRechPeriode.DataSet = Me.DSFidelRech
        Me.dvFidelRechPeriode.TableName = ""
        Me.dvFidelRechPeriode.TableViewName = "fidelRechPeriode"
        '
        'btPrintEtiq
        '
        resources.ApplyResources(Me.btPrintEtiq, "btPrintEtiq")
        Me.btPrintEtiq.Name = "btPrintEtiq"
        '
        'lblPrintCountT
        '
        resources.ApplyResources(Me.lblPrintCountT, "lblPrintCountT")
        Me.lblPrintCountT.Name = "lblPrintCountT"
        '
        'lblPrintCount
        '
        Me.lblPrintCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPrintCount.DataType = GetType(Integer)
        Me.lblPrintCount.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblPrintCount, "lblPrintCount")
        Me.lblPrintCount.Name = "lblPrintCount"
        '
        'chkDisplayLastMag
        '
        resources.ApplyResources(Me.chkDisplayLastMag, "chkDisplayLastMag")
        Me.chkDisplayLastMag.Name = "chkDisplayLastMag"
        Me.tTip.SetToolTip(Me.chkDisplayLastMag, resources.GetString("chkDisplayLastMag.ToolTip"))
        Me.chkDisplayLastMag.UseVisualStyleBackColor = True
        '
        'dvFidelRechLastMag
        '
        Me.dvFidelRechLastMag.AllowAddNew = False
        Me.dvFidelRechLastMag.AllowDelete = False
        Me.dvFidelRechLastMag.AutoRefresh = False
        Me.dvFidelRechLastMag.BindingContextCtrl = Me
        Me.dvFidelRechLastMag.DataSet = Me.DSFidelRech
        Me.dvFidelRechLastMag.TableName = ""
        Me.dvFidelRechLastMag.TableViewName = "fidelRechLastMag"
        '
        'dvFidelRechPeriodeLastMag
        '
        Me.dvFidelRechPeriodeLastMag.AllowAddNew = False
        Me.dvFidelRechPeriodeLastMag.AllowDelete = False
        Me.dvFidelRechPeriodeLastMag.AutoRefresh = False
        Me.dvFidelRechPeriodeLastMag.BindingContextCtrl = Me
        Me.dvFidelRechPeriodeLastMag.DataSet = Me.DSFidelRech
        Me.dvFidelRechPeriodeLastMag.TableName = ""
        Me.dvFidelRechPeriodeLastMag.TableViewName = "fidelRechPeriodeLastMag"
        '
        'btSendSMS
        '
        resources.ApplyResources(Me.btSendSMS, "btSendSMS")
        Me.btSendSMS.Name = "btSendSMS"
        '
        'btDeleteMobile
        '
        resources.ApplyResources(Me.btDeleteMobile, "btDeleteMobile")
        Me.btDeleteMobile.Name = "btDeleteMobile"
        Me.tTip.SetToolTip(Me.btDeleteMobile, resources.GetString("btDeleteMobile.ToolTip"))
        '
        'btBonusFidel
        '
        resources.ApplyResources(Me.btBonusFidel, "btBonusFidel")
        Me.btBonusFidel.Name = "btBonusFidel"
        '
        'frmFidelRecherche
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmFidelRecherche"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFilterClient.ResumeLayout(False)
        Me.tblFilterCli.ResumeLayout(False)
        Me.tblFilterCli.PerformLayout()
        CType(Me.DSFidelRech, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvFidelRech, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFilterAchats.ResumeLayout(False)
        CType(Me.dvFidelRechPeriode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblPrintCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvFidelRechLastMag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvFidelRechPeriodeLastMag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents chkAnniv As System.Windows.Forms.CheckBox
    Protected Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected Friend WithEvents cbEmail As System.Windows.Forms.ComboBox
    Protected Friend WithEvents cbMobile As System.Windows.Forms.ComboBox
    Protected Friend WithEvents Label2 As System.Windows.Forms.Label
    Protected Friend WithEvents Label3 As System.Windows.Forms.Label
    Protected Friend WithEvents cbIntitule As System.Windows.Forms.ComboBox
    Protected Friend WithEvents DSFidelRech As C1.Data.C1DataSet
    Protected Friend WithEvents dvFidelRech As C1.Data.C1DataView
    Protected Friend WithEvents gbFilterClient As System.Windows.Forms.GroupBox
    Protected Friend WithEvents gbFilterAchats As System.Windows.Forms.GroupBox
    Protected Friend WithEvents chkFilterPeriode As System.Windows.Forms.CheckBox
    Protected Friend WithEvents ucDateAchats As slCommun.ucDateRange
    Protected Friend WithEvents dvFidelRechPeriode As C1.Data.C1DataView
    Protected Friend WithEvents btPrintEtiq As System.Windows.Forms.Button
    Protected Friend WithEvents lblPrintCountT As System.Windows.Forms.Label
    Protected Friend WithEvents ucFDateDerniereVisite As Syvoza.Detail.UcFidelFilterDate
    Protected Friend WithEvents ucFDateModif As Syvoza.Detail.UcFidelFilterDate
    Protected Friend WithEvents ucFDateCrea As Syvoza.Detail.UcFidelFilterDate
    Protected Friend WithEvents ucFPassages As Syvoza.Detail.UcFidelFilterIntervalInt
    Protected Friend WithEvents ucFDepartement As Syvoza.Detail.UcFidelFilterIntervalInt
    Protected Friend WithEvents tblFilterCli As System.Windows.Forms.TableLayoutPanel
    Protected Friend WithEvents ucFCA As Syvoza.Detail.ucFidelFilterIntervalCurrency
    Friend WithEvents chkDisplayLastMag As System.Windows.Forms.CheckBox
    Protected Friend WithEvents dvFidelRechLastMag As C1.Data.C1DataView
    Protected Friend WithEvents dvFidelRechPeriodeLastMag As C1.Data.C1DataView
    Protected Friend WithEvents btSendSMS As System.Windows.Forms.Button
    Protected Friend WithEvents btDeleteMobile As System.Windows.Forms.Button
    Protected Friend WithEvents btBonusFidel As System.Windows.Forms.Button
    Protected Friend WithEvents cbOptinSMS As System.Windows.Forms.ComboBox
    Protected Friend WithEvents cbOptinMail As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Protected Friend WithEvents lblPrintCount As C1.Win.C1Input.C1Label

End Class
