<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTarifTransport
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
        Me.lblTFourn = New System.Windows.Forms.Label()
        Me.lblTansporteur = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbGrilleTarif = New System.Windows.Forms.TextBox()
        Me.fgPrix = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btAddZone = New System.Windows.Forms.Button()
        Me.btDelZone = New System.Windows.Forms.Button()
        Me.btAddBorne = New System.Windows.Forms.Button()
        Me.btDelBorne = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        CType(Me.fgPrix, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTFourn
        '
        Me.lblTFourn.AutoSize = True
        Me.lblTFourn.Location = New System.Drawing.Point(13, 13)
        Me.lblTFourn.Name = "lblTFourn"
        Me.lblTFourn.Size = New System.Drawing.Size(70, 13)
        Me.lblTFourn.TabIndex = 0
        Me.lblTFourn.Text = "Transporteur:"
        '
        'lblTansporteur
        '
        Me.lblTansporteur.AutoSize = True
        Me.lblTansporteur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTansporteur.Location = New System.Drawing.Point(93, 13)
        Me.lblTansporteur.Name = "lblTansporteur"
        Me.lblTansporteur.Size = New System.Drawing.Size(19, 13)
        Me.lblTansporteur.TabIndex = 1
        Me.lblTansporteur.Text = "Tr"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Grille de tarif"
        '
        'tbGrilleTarif
        '
        Me.tbGrilleTarif.Location = New System.Drawing.Point(96, 39)
        Me.tbGrilleTarif.MaxLength = 50
        Me.tbGrilleTarif.Name = "tbGrilleTarif"
        Me.tbGrilleTarif.Size = New System.Drawing.Size(172, 20)
        Me.tbGrilleTarif.TabIndex = 3
        '
        'fgPrix
        '
        Me.fgPrix.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgPrix.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgPrix.ColumnInfo = "3,0,1,40,0,95,Columns:1{Style:""Format:""""c"""";DataType:System.Double;TextAlign:Gen" & _
    "eralCenter;ImageAlign:CenterCenter;"";}" & vbTab
        Me.fgPrix.Location = New System.Drawing.Point(16, 82)
        Me.fgPrix.Name = "fgPrix"
        Me.fgPrix.Rows.Count = 5
        Me.fgPrix.Rows.DefaultSize = 19
        Me.fgPrix.Size = New System.Drawing.Size(464, 285)
        Me.fgPrix.TabIndex = 4
        '
        'btAddZone
        '
        Me.btAddZone.Location = New System.Drawing.Point(16, 383)
        Me.btAddZone.Name = "btAddZone"
        Me.btAddZone.Size = New System.Drawing.Size(75, 23)
        Me.btAddZone.TabIndex = 5
        Me.btAddZone.Text = "Ajout zone"
        Me.btAddZone.UseVisualStyleBackColor = True
        '
        'btDelZone
        '
        Me.btDelZone.Location = New System.Drawing.Point(98, 383)
        Me.btDelZone.Name = "btDelZone"
        Me.btDelZone.Size = New System.Drawing.Size(82, 23)
        Me.btDelZone.TabIndex = 6
        Me.btDelZone.Text = "Effacer zone"
        Me.btDelZone.UseVisualStyleBackColor = True
        '
        'btAddBorne
        '
        Me.btAddBorne.Location = New System.Drawing.Point(323, 383)
        Me.btAddBorne.Name = "btAddBorne"
        Me.btAddBorne.Size = New System.Drawing.Size(75, 23)
        Me.btAddBorne.TabIndex = 7
        Me.btAddBorne.Text = "Ajout borne"
        Me.btAddBorne.UseVisualStyleBackColor = True
        '
        'btDelBorne
        '
        Me.btDelBorne.Location = New System.Drawing.Point(405, 383)
        Me.btDelBorne.Name = "btDelBorne"
        Me.btDelBorne.Size = New System.Drawing.Size(83, 23)
        Me.btDelBorne.TabIndex = 8
        Me.btDelBorne.Text = "Effacer borne"
        Me.btDelBorne.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Location = New System.Drawing.Point(405, 432)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 9
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(323, 432)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.TabIndex = 10
        Me.btCancel.Text = "Annuler"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'frmTarifTransport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 463)
        Me.ControlBox = False
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btDelBorne)
        Me.Controls.Add(Me.btAddBorne)
        Me.Controls.Add(Me.btDelZone)
        Me.Controls.Add(Me.btAddZone)
        Me.Controls.Add(Me.fgPrix)
        Me.Controls.Add(Me.tbGrilleTarif)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblTansporteur)
        Me.Controls.Add(Me.lblTFourn)
        Me.Name = "frmTarifTransport"
        Me.Text = "Grille de tarif"
        CType(Me.fgPrix, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTFourn As System.Windows.Forms.Label
    Friend WithEvents lblTansporteur As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbGrilleTarif As System.Windows.Forms.TextBox
    Friend WithEvents fgPrix As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btAddZone As System.Windows.Forms.Button
    Friend WithEvents btDelZone As System.Windows.Forms.Button
    Friend WithEvents btAddBorne As System.Windows.Forms.Button
    Friend WithEvents btDelBorne As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
End Class
