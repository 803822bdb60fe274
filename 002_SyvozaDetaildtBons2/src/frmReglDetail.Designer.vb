<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReglDetail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReglDetail))
        Me.cbClient = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbMontant = New C1.Win.C1Input.C1TextBox
        Me.cbModeRegl = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.dtRegl = New System.Windows.Forms.DateTimePicker
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.fgFactures = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btAddFact = New System.Windows.Forms.Button
        Me.btValidate = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.lblReste = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.btDeleteFact = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbNumRemise = New C1.Win.C1Input.C1TextBox
        Me.pnlRemiseCheque = New System.Windows.Forms.Panel
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.fgFactures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbNumRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRemiseCheque.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbClient
        '
        Me.cbClient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClient.FormattingEnabled = True
        Me.cbClient.Location = New System.Drawing.Point(108, 10)
        Me.cbClient.Name = "cbClient"
        Me.cbClient.Size = New System.Drawing.Size(152, 21)
        Me.cbClient.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Client"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Montant"
        '
        'tbMontant
        '
        Me.tbMontant.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbMontant.DataType = GetType(Double)
        Me.tbMontant.ErrorInfo.ErrorMessage = "Le montant doit être positif"
        Me.tbMontant.ErrorInfo.ErrorMessageCaption = "Erreur de saisie"
        Me.tbMontant.FormatType = C1.Win.C1Input.FormatTypeEnum.Currency
        Me.tbMontant.Location = New System.Drawing.Point(108, 47)
        Me.tbMontant.Name = "tbMontant"
        Me.tbMontant.Size = New System.Drawing.Size(88, 18)
        Me.tbMontant.TabIndex = 3
        Me.tbMontant.Tag = Nothing
        '
        'cbModeRegl
        '
        Me.cbModeRegl.DisplayMember = "id"
        Me.cbModeRegl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbModeRegl.FormattingEnabled = True
        Me.cbModeRegl.Location = New System.Drawing.Point(108, 85)
        Me.cbModeRegl.Name = "cbModeRegl"
        Me.cbModeRegl.Size = New System.Drawing.Size(152, 21)
        Me.cbModeRegl.TabIndex = 4
        Me.cbModeRegl.ValueMember = "id"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Mode règlement"
        '
        'dtRegl
        '
        Me.dtRegl.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtRegl.Location = New System.Drawing.Point(108, 124)
        Me.dtRegl.Name = "dtRegl"
        Me.dtRegl.Size = New System.Drawing.Size(96, 20)
        Me.dtRegl.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 130)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Date règlement"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.fgFactures)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 170)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(401, 160)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Factures associées"
        '
        'fgFactures
        '
        Me.fgFactures.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgFactures.AllowEditing = False
        Me.fgFactures.ColumnInfo = resources.GetString("fgFactures.ColumnInfo")
        Me.fgFactures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgFactures.Location = New System.Drawing.Point(3, 16)
        Me.fgFactures.Name = "fgFactures"
        Me.fgFactures.Rows.Count = 5
        Me.fgFactures.Rows.DefaultSize = 19
        Me.fgFactures.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgFactures.Size = New System.Drawing.Size(395, 141)
        Me.fgFactures.TabIndex = 0
        '
        'btAddFact
        '
        Me.btAddFact.Location = New System.Drawing.Point(13, 350)
        Me.btAddFact.Name = "btAddFact"
        Me.btAddFact.Size = New System.Drawing.Size(75, 23)
        Me.btAddFact.TabIndex = 9
        Me.btAddFact.Text = "Ajouter ..."
        Me.btAddFact.UseVisualStyleBackColor = True
        '
        'btValidate
        '
        Me.btValidate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btValidate.Location = New System.Drawing.Point(342, 350)
        Me.btValidate.Name = "btValidate"
        Me.btValidate.Size = New System.Drawing.Size(75, 23)
        Me.btValidate.TabIndex = 10
        Me.btValidate.Text = "Valider"
        Me.btValidate.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(261, 350)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 11
        Me.btCancel.Text = "Annuler"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'lblReste
        '
        Me.lblReste.AutoSize = True
        Me.lblReste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReste.Location = New System.Drawing.Point(158, 334)
        Me.lblReste.Name = "lblReste"
        Me.lblReste.Size = New System.Drawing.Size(24, 13)
        Me.lblReste.TabIndex = 13
        Me.lblReste.Text = "x €"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 334)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Restant dans le règlement :"
        '
        'btDeleteFact
        '
        Me.btDeleteFact.Location = New System.Drawing.Point(94, 350)
        Me.btDeleteFact.Name = "btDeleteFact"
        Me.btDeleteFact.Size = New System.Drawing.Size(75, 23)
        Me.btDeleteFact.TabIndex = 14
        Me.btDeleteFact.Text = "Effacer"
        Me.btDeleteFact.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 1)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "N° remise"
        '
        'tbNumRemise
        '
        Me.tbNumRemise.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbNumRemise.DataType = GetType(Integer)
        Me.tbNumRemise.ErrorInfo.ErrorMessage = "Le montant doit être positif"
        Me.tbNumRemise.ErrorInfo.ErrorMessageCaption = "Erreur de saisie"
        Me.tbNumRemise.FormatType = C1.Win.C1Input.FormatTypeEnum.[Integer]
        Me.tbNumRemise.Location = New System.Drawing.Point(61, 0)
        Me.tbNumRemise.Name = "tbNumRemise"
        Me.tbNumRemise.Size = New System.Drawing.Size(88, 18)
        Me.tbNumRemise.TabIndex = 16
        Me.tbNumRemise.Tag = Nothing
        '
        'pnlRemiseCheque
        '
        Me.pnlRemiseCheque.Controls.Add(Me.tbNumRemise)
        Me.pnlRemiseCheque.Controls.Add(Me.Label6)
        Me.pnlRemiseCheque.Location = New System.Drawing.Point(271, 85)
        Me.pnlRemiseCheque.Name = "pnlRemiseCheque"
        Me.pnlRemiseCheque.Size = New System.Drawing.Size(158, 20)
        Me.pnlRemiseCheque.TabIndex = 17
        '
        'frmReglDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(432, 385)
        Me.Controls.Add(Me.pnlRemiseCheque)
        Me.Controls.Add(Me.btDeleteFact)
        Me.Controls.Add(Me.lblReste)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btValidate)
        Me.Controls.Add(Me.btAddFact)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dtRegl)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbModeRegl)
        Me.Controls.Add(Me.tbMontant)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbClient)
        Me.Name = "frmReglDetail"
        Me.Text = "Règlement facture client"
        CType(Me.tbMontant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.fgFactures, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbNumRemise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRemiseCheque.ResumeLayout(False)
        Me.pnlRemiseCheque.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbClient As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbMontant As C1.Win.C1Input.C1TextBox
    Friend WithEvents cbModeRegl As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtRegl As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btAddFact As System.Windows.Forms.Button
    Friend WithEvents btValidate As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents fgFactures As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblReste As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btDeleteFact As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbNumRemise As C1.Win.C1Input.C1TextBox
    Friend WithEvents pnlRemiseCheque As System.Windows.Forms.Panel

End Class
