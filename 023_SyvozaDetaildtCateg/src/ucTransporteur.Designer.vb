<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTransporteur
  Inherits System.Windows.Forms.UserControl

  'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.cbZone = New System.Windows.Forms.ComboBox
    Me.cbGrille = New System.Windows.Forms.ComboBox
    Me.cbTransporteur = New System.Windows.Forms.ComboBox
    Me.lblNoTransport = New System.Windows.Forms.Label
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.Label3)
    Me.GroupBox1.Controls.Add(Me.Label2)
    Me.GroupBox1.Controls.Add(Me.Label1)
    Me.GroupBox1.Controls.Add(Me.cbZone)
    Me.GroupBox1.Controls.Add(Me.cbGrille)
    Me.GroupBox1.Controls.Add(Me.cbTransporteur)
    Me.GroupBox1.Controls.Add(Me.lblNoTransport)
    Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(230, 125)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Transport"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(6, 98)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(32, 13)
    Me.Label3.TabIndex = 7
    Me.Label3.Text = "Zone"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(6, 63)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(30, 13)
    Me.Label2.TabIndex = 6
    Me.Label2.Text = "Grille"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(6, 28)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(67, 13)
    Me.Label1.TabIndex = 5
    Me.Label1.Text = "Transporteur"
    '
    'cbZone
    '
    Me.cbZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbZone.FormattingEnabled = True
    Me.cbZone.Location = New System.Drawing.Point(79, 95)
    Me.cbZone.Name = "cbZone"
    Me.cbZone.Size = New System.Drawing.Size(145, 21)
    Me.cbZone.TabIndex = 4
    '
    'cbGrille
    '
    Me.cbGrille.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbGrille.FormattingEnabled = True
    Me.cbGrille.Location = New System.Drawing.Point(79, 60)
    Me.cbGrille.Name = "cbGrille"
    Me.cbGrille.Size = New System.Drawing.Size(145, 21)
    Me.cbGrille.TabIndex = 3
    '
    'cbTransporteur
    '
    Me.cbTransporteur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbTransporteur.FormattingEnabled = True
    Me.cbTransporteur.Location = New System.Drawing.Point(79, 25)
    Me.cbTransporteur.Name = "cbTransporteur"
    Me.cbTransporteur.Size = New System.Drawing.Size(145, 21)
    Me.cbTransporteur.TabIndex = 2
    '
    'lblNoTransport
    '
    Me.lblNoTransport.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblNoTransport.Location = New System.Drawing.Point(3, 16)
    Me.lblNoTransport.Name = "lblNoTransport"
    Me.lblNoTransport.Size = New System.Drawing.Size(224, 106)
    Me.lblNoTransport.TabIndex = 8
    Me.lblNoTransport.Text = "Aucun transporteur n'a été défini." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Allez dans l'onglet " & _
        "fiche pour définir les transporteurs."
    Me.lblNoTransport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'ucTransporteur
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.GroupBox1)
    Me.Name = "ucTransporteur"
    Me.Size = New System.Drawing.Size(230, 125)
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents cbTransporteur As System.Windows.Forms.ComboBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents cbZone As System.Windows.Forms.ComboBox
  Friend WithEvents cbGrille As System.Windows.Forms.ComboBox
  Friend WithEvents lblNoTransport As System.Windows.Forms.Label

End Class
