<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucProdFilter
  Inherits ucBaseProdFilter

  'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Requise par le Concepteur Windows Form
  Private components As System.ComponentModel.IContainer

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucProdFilter))
    Me.cbFourn = New Syvoza.slCommun.cComboAutoComplete
    Me.lblFourn = New System.Windows.Forms.Label
    Me.lblModel = New System.Windows.Forms.Label
    Me.cbMod = New System.Windows.Forms.ComboBox
    Me.cbCat = New Syvoza.slCommun.cComboAutoComplete
    Me.Label9 = New System.Windows.Forms.Label
    Me.cbSCat = New Syvoza.slCommun.cComboAutoComplete
    Me.Label10 = New System.Windows.Forms.Label
    Me.cbCrit = New Syvoza.slCommun.cComboAutoComplete
    Me.Label4 = New System.Windows.Forms.Label
    Me.dvFourn = New C1.Data.C1DataView
    Me.DSModFilter = New C1.Data.C1DataSet
    Me.dvModCrit = New C1.Data.C1DataView
    Me.dvCrit = New C1.Data.C1DataView
    Me.tbCrit = New System.Windows.Forms.TextBox
    Me.btMoreCrit = New System.Windows.Forms.Button
    Me.dvSCat = New C1.Data.C1DataView
    Me.dvCat = New C1.Data.C1DataView
    CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.C1Sizer1.SuspendLayout()
    Me.gbFiltre.SuspendLayout()
    CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.tbObs, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cbFourn, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cbCat, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cbSCat, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cbCrit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvFourn, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.DSModFilter, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvModCrit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvCrit, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvSCat, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvCat, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'C1Sizer1
    '
    Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
    Me.C1Sizer1.Controls.Add(Me.tbCrit)
    Me.C1Sizer1.Controls.Add(Me.btMoreCrit)
    Me.C1Sizer1.Controls.Add(Me.cbFourn)
    Me.C1Sizer1.Controls.Add(Me.lblFourn)
    Me.C1Sizer1.Controls.Add(Me.lblModel)
    Me.C1Sizer1.Controls.Add(Me.cbMod)
    Me.C1Sizer1.Controls.Add(Me.cbCat)
    Me.C1Sizer1.Controls.Add(Me.Label9)
    Me.C1Sizer1.Controls.Add(Me.cbSCat)
    Me.C1Sizer1.Controls.Add(Me.Label10)
    Me.C1Sizer1.Controls.Add(Me.cbCrit)
    Me.C1Sizer1.Controls.Add(Me.Label4)
    Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
    Me.C1Sizer1.Controls.SetChildIndex(Me.tbObs, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.lblObs, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.lblDesignWarning, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.Label4, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.cbCrit, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.Label10, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.cbSCat, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.Label9, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.cbCat, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.cbMod, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.lblModel, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.lblFourn, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.cbFourn, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.btMoreCrit, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.tbCrit, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.tbCodeBarre, 0)
    Me.C1Sizer1.Controls.SetChildIndex(Me.lblCodeBarre, 0)
    '
    'lblCodeBarre
    '
    resources.ApplyResources(Me.lblCodeBarre, "lblCodeBarre")
    '
    'tbCodeBarre
    '
    resources.ApplyResources(Me.tbCodeBarre, "tbCodeBarre")
    '
    'tbCodeBarre.ErrorInfo
    '
    Me.tbCodeBarre.ErrorInfo.BeepOnError = CType(resources.GetObject("tbCodeBarre.ErrorInfo.BeepOnError"), Boolean)
    Me.tbCodeBarre.ErrorInfo.ErrorMessage = resources.GetString("tbCodeBarre.ErrorInfo.ErrorMessage")
    Me.tbCodeBarre.ErrorInfo.ErrorMessageCaption = resources.GetString("tbCodeBarre.ErrorInfo.ErrorMessageCaption")
    '
    'lblDesignWarning
    '
    resources.ApplyResources(Me.lblDesignWarning, "lblDesignWarning")
    '
    'lblObs
    '
    resources.ApplyResources(Me.lblObs, "lblObs")
    '
    'tbObs
    '
    Me.tbObs.ErrorInfo.BeepOnError = CType(resources.GetObject("tbObs.ErrorInfo.BeepOnError"), Boolean)
    Me.tbObs.ErrorInfo.ErrorMessage = resources.GetString("tbObs.ErrorInfo.ErrorMessage")
    Me.tbObs.ErrorInfo.ErrorMessageCaption = resources.GetString("tbObs.ErrorInfo.ErrorMessageCaption")
    resources.ApplyResources(Me.tbObs, "tbObs")
    '
    'cbFourn
    '
    Me.cbFourn.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
    Me.cbFourn.AutoCompletion = True
    resources.ApplyResources(Me.cbFourn, "cbFourn")
    Me.cbFourn.CaptionVisible = False
    Me.cbFourn.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
    Me.cbFourn.ColumnHeaders = False
    Me.cbFourn.DeadAreaBackColor = System.Drawing.Color.Empty
    Me.cbFourn.EditorBackColor = System.Drawing.SystemColors.Window
    Me.cbFourn.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbFourn.EditorForeColor = System.Drawing.SystemColors.WindowText
    Me.cbFourn.ExtendRightColumn = True
    Me.cbFourn.Images.Add(CType(resources.GetObject("cbFourn.Images"), System.Drawing.Image))
    Me.cbFourn.LimitToList = True
    Me.cbFourn.MatchEntryTimeout = CType(2000, Long)
    Me.cbFourn.MaxDropDownItems = CType(5, Short)
    Me.cbFourn.MaxLength = 32767
    Me.cbFourn.MouseCursor = System.Windows.Forms.Cursors.Default
    Me.cbFourn.Name = "cbFourn"
    Me.cbFourn.RowSubDividerColor = System.Drawing.Color.DarkGray
    Me.cbFourn.RowTracking = False
    Me.cbFourn.SuperBack = True
    Me.cbFourn.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Black
    Me.cbFourn.PropBag = resources.GetString("cbFourn.PropBag")
    '
    'lblFourn
    '
    Me.lblFourn.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.lblFourn, "lblFourn")
    Me.lblFourn.Name = "lblFourn"
    '
    'lblModel
    '
    Me.lblModel.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.lblModel, "lblModel")
    Me.lblModel.Name = "lblModel"
    '
    'cbMod
    '
    resources.ApplyResources(Me.cbMod, "cbMod")
    Me.cbMod.Name = "cbMod"
    '
    'cbCat
    '
    Me.cbCat.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
    Me.cbCat.AutoCompletion = True
    resources.ApplyResources(Me.cbCat, "cbCat")
    Me.cbCat.CaptionVisible = False
    Me.cbCat.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
    Me.cbCat.ColumnHeaders = False
    Me.cbCat.DeadAreaBackColor = System.Drawing.Color.Empty
    Me.cbCat.EditorBackColor = System.Drawing.SystemColors.Window
    Me.cbCat.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbCat.EditorForeColor = System.Drawing.SystemColors.WindowText
    Me.cbCat.ExtendRightColumn = True
    Me.cbCat.Images.Add(CType(resources.GetObject("cbCat.Images"), System.Drawing.Image))
    Me.cbCat.LimitToList = True
    Me.cbCat.MatchEntryTimeout = CType(2000, Long)
    Me.cbCat.MaxDropDownItems = CType(5, Short)
    Me.cbCat.MaxLength = 32767
    Me.cbCat.MouseCursor = System.Windows.Forms.Cursors.Default
    Me.cbCat.Name = "cbCat"
    Me.cbCat.RowSubDividerColor = System.Drawing.Color.DarkGray
    Me.cbCat.RowTracking = False
    Me.cbCat.SuperBack = True
    Me.cbCat.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Black
    Me.cbCat.PropBag = resources.GetString("cbCat.PropBag")
    '
    'Label9
    '
    Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.Label9, "Label9")
    Me.Label9.Name = "Label9"
    '
    'cbSCat
    '
    Me.cbSCat.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
    Me.cbSCat.AutoCompletion = True
    resources.ApplyResources(Me.cbSCat, "cbSCat")
    Me.cbSCat.CaptionVisible = False
    Me.cbSCat.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
    Me.cbSCat.ColumnHeaders = False
    Me.cbSCat.DeadAreaBackColor = System.Drawing.Color.Empty
    Me.cbSCat.EditorBackColor = System.Drawing.SystemColors.Window
    Me.cbSCat.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbSCat.EditorForeColor = System.Drawing.SystemColors.WindowText
    Me.cbSCat.ExtendRightColumn = True
    Me.cbSCat.Images.Add(CType(resources.GetObject("cbSCat.Images"), System.Drawing.Image))
    Me.cbSCat.LimitToList = True
    Me.cbSCat.MatchEntryTimeout = CType(2000, Long)
    Me.cbSCat.MaxDropDownItems = CType(5, Short)
    Me.cbSCat.MaxLength = 32767
    Me.cbSCat.MouseCursor = System.Windows.Forms.Cursors.Default
    Me.cbSCat.Name = "cbSCat"
    Me.cbSCat.RowSubDividerColor = System.Drawing.Color.DarkGray
    Me.cbSCat.RowTracking = False
    Me.cbSCat.SuperBack = True
    Me.cbSCat.VisualStyle = C1.Win.C1List.VisualStyle.Office2007Black
    Me.cbSCat.PropBag = resources.GetString("cbSCat.PropBag")
    '
    'Label10
    '
    Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.Label10, "Label10")
    Me.Label10.Name = "Label10"
    '
    'cbCrit
    '
    Me.cbCrit.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
    Me.cbCrit.AutoCompletion = True
    resources.ApplyResources(Me.cbCrit, "cbCrit")
    Me.cbCrit.CaptionVisible = False
    Me.cbCrit.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
    Me.cbCrit.ColumnHeaders = False
    Me.cbCrit.DeadAreaBackColor = System.Drawing.Color.Empty
    Me.cbCrit.EditorBackColor = System.Drawing.SystemColors.Window
    Me.cbCrit.EditorFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbCrit.EditorForeColor = System.Drawing.SystemColors.WindowText
    Me.cbCrit.ExtendRightColumn = True
    Me.cbCrit.Images.Add(CType(resources.GetObject("cbCrit.Images"), System.Drawing.Image))
    Me.cbCrit.LimitToList = True
    Me.cbCrit.MatchEntryTimeout = CType(2000, Long)
    Me.cbCrit.MaxDropDownItems = CType(5, Short)
    Me.cbCrit.MaxLength = 32767
    Me.cbCrit.MouseCursor = System.Windows.Forms.Cursors.Default
    Me.cbCrit.Name = "cbCrit"
    Me.cbCrit.RowSubDividerColor = System.Drawing.Color.DarkGray
    Me.cbCrit.RowTracking = False
    Me.cbCrit.SuperBack = True
    Me.cbCrit.PropBag = resources.GetString("cbCrit.PropBag")
    '
    'Label4
    '
    Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.Label4, "Label4")
    Me.Label4.Name = "Label4"
    '
    'dvFourn
    '
    Me.dvFourn.AllowDelete = False
    Me.dvFourn.DataSet = Me.DSModFilter
    Me.dvFourn.Sort = "raison_sociale"
    Me.dvFourn.TableName = ""
    Me.dvFourn.TableViewName = "FournMagSimple"
    '
    'DSModFilter
    '
    Me.DSModFilter.CaseSensitive = False
    Me.DSModFilter.DataLibrary = "slDataLibrary"
    Me.DSModFilter.DataLibraryUrl = ""
    Me.DSModFilter.DataSetDef = "DSModFilter"
    Me.DSModFilter.EnforceConstraints = False
    Me.DSModFilter.FillOnRequest = False
    Me.DSModFilter.Locale = New System.Globalization.CultureInfo("fr-FR")
    Me.DSModFilter.Name = "DSModFilter"
    Me.DSModFilter.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
    Me.DSModFilter.SchemaDef = Nothing
    '
    'dvModCrit
    '
    Me.dvModCrit.AllowDelete = False
    Me.dvModCrit.DataSet = Me.DSModFilter
    Me.dvModCrit.Sort = "nom"
    Me.dvModCrit.TableName = ""
    Me.dvModCrit.TableViewName = "ModelCritSimple"
    '
    'dvCrit
    '
    Me.dvCrit.AllowDelete = False
    Me.dvCrit.DataSet = Me.DSModFilter
    Me.dvCrit.Sort = "nom"
    Me.dvCrit.TableName = ""
    Me.dvCrit.TableViewName = "Critere"
    '
    'tbCrit
    '
    resources.ApplyResources(Me.tbCrit, "tbCrit")
    Me.tbCrit.Name = "tbCrit"
    '
    'btMoreCrit
    '
    resources.ApplyResources(Me.btMoreCrit, "btMoreCrit")
    Me.btMoreCrit.ForeColor = System.Drawing.SystemColors.ControlText
    Me.btMoreCrit.Name = "btMoreCrit"
    Me.btMoreCrit.UseVisualStyleBackColor = True
    '
    'dvSCat
    '
    Me.dvSCat.AllowDelete = False
    Me.dvSCat.DataSet = Me.DSModFilter
    Me.dvSCat.Sort = "nom"
    Me.dvSCat.TableName = ""
    Me.dvSCat.TableViewName = "SousCategorie"
    '
    'dvCat
    '
    Me.dvCat.AllowDelete = False
    Me.dvCat.DataSet = Me.DSModFilter
    Me.dvCat.Sort = "nom"
    Me.dvCat.TableName = ""
    Me.dvCat.TableViewName = "Categorie"
    '
    'ucProdFilter
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.MinimumSize = New System.Drawing.Size(448, 104)
    Me.Name = "ucProdFilter"
    CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.C1Sizer1.ResumeLayout(False)
    Me.C1Sizer1.PerformLayout()
    Me.gbFiltre.ResumeLayout(False)
    CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.tbObs, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cbFourn, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cbCat, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cbSCat, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cbCrit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvFourn, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.DSModFilter, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvModCrit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvCrit, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvSCat, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvCat, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents cbFourn As slCommun.cComboAutoComplete
  Friend WithEvents lblFourn As System.Windows.Forms.Label
  Friend WithEvents lblModel As System.Windows.Forms.Label
  Friend WithEvents cbMod As System.Windows.Forms.ComboBox
  Friend WithEvents cbCat As slCommun.cComboAutoComplete
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents cbSCat As slCommun.cComboAutoComplete
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents cbCrit As slCommun.cComboAutoComplete
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents dvFourn As C1.Data.C1DataView
  Friend WithEvents DSModFilter As C1.Data.C1DataSet
  Friend WithEvents dvModCrit As C1.Data.C1DataView
  Friend WithEvents dvCrit As C1.Data.C1DataView
  Friend WithEvents tbCrit As System.Windows.Forms.TextBox
  Friend WithEvents btMoreCrit As System.Windows.Forms.Button
  Friend WithEvents dvSCat As C1.Data.C1DataView
  Friend WithEvents dvCat As C1.Data.C1DataView

End Class
