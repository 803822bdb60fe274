<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepartBase
    Inherits Syvoza.slBaseGrid.frmBaseRech

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRepartBase))
        Me.gbFilter = New System.Windows.Forms.GroupBox()
        Me.C1Sizer2 = New C1.Win.C1Sizer.C1Sizer()
        Me.lblSCat = New System.Windows.Forms.Label()
        Me.cbScat = New System.Windows.Forms.ComboBox()
        Me.lblEtat = New System.Windows.Forms.Label()
        Me.cbEtat = New System.Windows.Forms.ComboBox()
        Me.btBornes = New System.Windows.Forms.Button()
        Me.ucDRPeriode = New Syvoza.slCommun.ucDateRange()
        Me.lblFiltrage = New System.Windows.Forms.Label()
        Me.cbFourn = New System.Windows.Forms.ComboBox()
        Me.lblCrit = New System.Windows.Forms.Label()
        Me.btChangeCrit = New System.Windows.Forms.Button()
        Me.cbCategorie = New System.Windows.Forms.ComboBox()
        Me.btGraph = New System.Windows.Forms.Button()
        Me.dvFourn = New C1.Data.C1DataView()
        Me.DSRepart = New C1.Data.C1DataSet()
        Me.dvCat = New C1.Data.C1DataView()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFilter.SuspendLayout()
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer2.SuspendLayout()
        CType(Me.dvFourn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSRepart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvCat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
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
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.btGraph)
        Me.szDialog.Controls.Add(Me.gbFilter)
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbFilter, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btGraph, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'gbFilter
        '
        Me.gbFilter.Controls.Add(Me.C1Sizer2)
        Me.gbFilter.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.gbFilter, "gbFilter")
        Me.gbFilter.Name = "gbFilter"
        Me.gbFilter.TabStop = False
        '
        'C1Sizer2
        '
        Me.C1Sizer2.AllowDrop = True
        Me.C1Sizer2.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.C1Sizer2.Controls.Add(Me.lblSCat)
        Me.C1Sizer2.Controls.Add(Me.cbScat)
        Me.C1Sizer2.Controls.Add(Me.lblEtat)
        Me.C1Sizer2.Controls.Add(Me.cbEtat)
        Me.C1Sizer2.Controls.Add(Me.btBornes)
        Me.C1Sizer2.Controls.Add(Me.ucDRPeriode)
        Me.C1Sizer2.Controls.Add(Me.lblFiltrage)
        Me.C1Sizer2.Controls.Add(Me.cbFourn)
        Me.C1Sizer2.Controls.Add(Me.lblCrit)
        Me.C1Sizer2.Controls.Add(Me.btChangeCrit)
        Me.C1Sizer2.Controls.Add(Me.cbCategorie)
        resources.ApplyResources(Me.C1Sizer2, "C1Sizer2")
        Me.C1Sizer2.GridDefinition = "8.43373493975904:False:True;" & vbTab & "0.158730158730159:False:True;"
        Me.C1Sizer2.Name = "C1Sizer2"
        Me.C1Sizer2.SplitterWidth = 1
        Me.C1Sizer2.TabStop = False
        '
        'lblSCat
        '
        Me.lblSCat.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblSCat, "lblSCat")
        Me.lblSCat.Name = "lblSCat"
        '
        'cbScat
        '
        Me.cbScat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbScat, "cbScat")
        Me.cbScat.Name = "cbScat"
        '
        'lblEtat
        '
        Me.lblEtat.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblEtat, "lblEtat")
        Me.lblEtat.Name = "lblEtat"
        '
        'cbEtat
        '
        Me.cbEtat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEtat.Items.AddRange(New Object() {resources.GetString("cbEtat.Items"), resources.GetString("cbEtat.Items1")})
        resources.ApplyResources(Me.cbEtat, "cbEtat")
        Me.cbEtat.Name = "cbEtat"
        '
        'btBornes
        '
        resources.ApplyResources(Me.btBornes, "btBornes")
        Me.btBornes.Name = "btBornes"
        '
        'ucDRPeriode
        '
        Me.ucDRPeriode.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.ucDRPeriode, "ucDRPeriode")
        Me.ucDRPeriode.Name = "ucDRPeriode"
        Me.ucDRPeriode.TitleBold = False
        Me.ucDRPeriode.TitleText = "&Période:"
        '
        'lblFiltrage
        '
        Me.lblFiltrage.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblFiltrage, "lblFiltrage")
        Me.lblFiltrage.Name = "lblFiltrage"
        '
        'cbFourn
        '
        Me.cbFourn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbFourn, "cbFourn")
        Me.cbFourn.Name = "cbFourn"
        '
        'lblCrit
        '
        Me.lblCrit.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblCrit, "lblCrit")
        Me.lblCrit.Name = "lblCrit"
        '
        'btChangeCrit
        '
        resources.ApplyResources(Me.btChangeCrit, "btChangeCrit")
        Me.btChangeCrit.Name = "btChangeCrit"
        '
        'cbCategorie
        '
        Me.cbCategorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbCategorie, "cbCategorie")
        Me.cbCategorie.Name = "cbCategorie"
        '
        'btGraph
        '
        resources.ApplyResources(Me.btGraph, "btGraph")
        Me.btGraph.Name = "btGraph"
        '
        'dvFourn
        '
        Me.dvFourn.AllowDelete = False
        Me.dvFourn.BindingContextCtrl = Me
        Me.dvFourn.DataSet = Me.DSRepart
        Me.dvFourn.Sort = "raison_sociale"
        Me.dvFourn.TableName = ""
        Me.dvFourn.TableViewName = "FournMagSimple"
        '
        'DSRepart
        '
        Me.DSRepart.BindingContextCtrl = Me
        Me.DSRepart.DataLibrary = "slDataLibrary"
        Me.DSRepart.DataLibraryUrl = ""
        Me.DSRepart.DataSetDef = "DSRepart"
        Me.DSRepart.FillOnRequest = False
        Me.DSRepart.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSRepart.Name = "DSRepart"
        Me.DSRepart.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSRepart.SchemaDef = Nothing
        '
        'dvCat
        '
        Me.dvCat.AllowDelete = False
        Me.dvCat.BindingContextCtrl = Me
        Me.dvCat.DataSet = Me.DSRepart
        Me.dvCat.Sort = "nom"
        Me.dvCat.TableName = ""
        Me.dvCat.TableViewName = "Categorie"
        '
        'frmRepartBase
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmRepartBase"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFilter.ResumeLayout(False)
        CType(Me.C1Sizer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer2.ResumeLayout(False)
        CType(Me.dvFourn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSRepart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvCat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected Friend WithEvents gbFilter As System.Windows.Forms.GroupBox
    Protected Friend WithEvents C1Sizer2 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents ucDRPeriode As Syvoza.slCommun.ucDateRange
    Protected Friend WithEvents lblFiltrage As System.Windows.Forms.Label
    Protected Friend WithEvents cbFourn As System.Windows.Forms.ComboBox
    Protected Friend WithEvents cbCategorie As System.Windows.Forms.ComboBox
    Protected Friend WithEvents cbEtat As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblEtat As System.Windows.Forms.Label
    Protected Friend WithEvents btGraph As System.Windows.Forms.Button
    Friend WithEvents dvFourn As C1.Data.C1DataView
    Friend WithEvents DSRepart As C1.Data.C1DataSet
    Friend WithEvents dvCat As C1.Data.C1DataView
    Protected Friend WithEvents lblCrit As System.Windows.Forms.Label
    Protected Friend WithEvents btChangeCrit As System.Windows.Forms.Button
    Protected Friend WithEvents cbScat As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblSCat As System.Windows.Forms.Label
    Protected Friend WithEvents btBornes As System.Windows.Forms.Button
End Class
