<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBonMairie
    Inherits Syvoza.slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBonMairie))
    Me.tbNomClient = New System.Windows.Forms.TextBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.btOK = New System.Windows.Forms.Button()
    Me.btCancel = New System.Windows.Forms.Button()
    Me.tbMontant = New C1.Win.C1Input.C1TextBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.tbNumBon = New System.Windows.Forms.TextBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.tbTelClient = New System.Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.cbMairie = New Syvoza.slCommun.cComboAutoComplete(Me.components)
    Me.Label2 = New System.Windows.Forms.Label()
    Me.btNewMairie = New System.Windows.Forms.Button()
    Me.Label6 = New System.Windows.Forms.Label()
    CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox2.SuspendLayout()
    CType(Me.cbMairie, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'tbNomClient
    '
    resources.ApplyResources(Me.tbNomClient, "tbNomClient")
    Me.tbNomClient.Name = "tbNomClient"
    '
    'Label4
    '
    resources.ApplyResources(Me.Label4, "Label4")
    Me.Label4.Name = "Label4"
    '
    'btOK
    '
    resources.ApplyResources(Me.btOK, "btOK")
    Me.btOK.Name = "btOK"
    '
    'btCancel
    '
    Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    resources.ApplyResources(Me.btCancel, "btCancel")
    Me.btCancel.Name = "btCancel"
    '
    'tbMontant
    '
    Me.tbMontant.DataType = GetType(Decimal)
    resources.ApplyResources(Me.tbMontant, "tbMontant")
    Me.tbMontant.Name = "tbMontant"
    Me.tbMontant.NumericInputKeys = CType(72, C1.Win.C1Input.NumericInputKeyFlags)
    Me.tbMontant.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
    '
    'Label5
    '
    resources.ApplyResources(Me.Label5, "Label5")
    Me.Label5.Name = "Label5"
    '
    'tbNumBon
    '
    resources.ApplyResources(Me.tbNumBon, "tbNumBon")
    Me.tbNumBon.Name = "tbNumBon"
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.tbTelClient)
    Me.GroupBox2.Controls.Add(Me.Label3)
    Me.GroupBox2.Controls.Add(Me.tbNomClient)
    Me.GroupBox2.Controls.Add(Me.Label4)
    resources.ApplyResources(Me.GroupBox2, "GroupBox2")
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.TabStop = False
    '
    'tbTelClient
    '
    resources.ApplyResources(Me.tbTelClient, "tbTelClient")
    Me.tbTelClient.Name = "tbTelClient"
    '
    'Label3
    '
    resources.ApplyResources(Me.Label3, "Label3")
    Me.Label3.Name = "Label3"
    '
    'cbMairie
    '
    Me.cbMairie.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
    Me.cbMairie.AutoCompletion = True
    resources.ApplyResources(Me.cbMairie, "cbMairie")
    Me.cbMairie.CaptionVisible = False
    Me.cbMairie.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
    Me.cbMairie.ColumnHeaders = False
    Me.cbMairie.DeadAreaBackColor = System.Drawing.Color.Empty
    Me.cbMairie.EditorBackColor = System.Drawing.SystemColors.Window
    Me.cbMairie.EditorFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbMairie.EditorForeColor = System.Drawing.SystemColors.WindowText
    Me.cbMairie.ExtendRightColumn = True
    Me.cbMairie.Images.Add(CType(resources.GetObject("cbMairie.Images"), System.Drawing.Image))
    Me.cbMairie.LimitToList = True
    Me.cbMairie.MatchEntryTimeout = CType(2000, Long)
    Me.cbMairie.MaxDropDownItems = CType(5, Short)
    Me.cbMairie.MaxLength = 32767
    Me.cbMairie.MouseCursor = System.Windows.Forms.Cursors.Default
    Me.cbMairie.Name = "cbMairie"
    Me.cbMairie.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
    Me.cbMairie.RowSubDividerColor = System.Drawing.Color.DarkGray
    Me.cbMairie.RowTracking = False
    Me.cbMairie.SuperBack = True
    Me.cbMairie.PropBag = resources.GetString("cbMairie.PropBag")
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    '
    'btNewMairie
    '
    resources.ApplyResources(Me.btNewMairie, "btNewMairie")
    Me.btNewMairie.Name = "btNewMairie"
    Me.btNewMairie.UseVisualStyleBackColor = True
    '
    'Label6
    '
    Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    resources.ApplyResources(Me.Label6, "Label6")
    Me.Label6.Name = "Label6"
    '
    'frmBonMairie
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.btNewMairie)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.cbMairie)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.tbNumBon)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.btOK)
    Me.Controls.Add(Me.btCancel)
    Me.Controls.Add(Me.tbMontant)
    Me.Controls.Add(Me.Label5)
    Me.Name = "frmBonMairie"
    CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    CType(Me.cbMairie, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents tbNomClient As System.Windows.Forms.TextBox
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents btOK As System.Windows.Forms.Button
  Friend WithEvents btCancel As System.Windows.Forms.Button
  Friend WithEvents tbMontant As C1.Win.C1Input.C1TextBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents tbNumBon As System.Windows.Forms.TextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents tbTelClient As System.Windows.Forms.TextBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents cbMairie As slCommun.cComboAutoComplete
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents btNewMairie As System.Windows.Forms.Button
  Friend WithEvents Label6 As Label
End Class
