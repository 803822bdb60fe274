<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCOMOptions
    Inherits Global.Syvoza.slBase.frmBaseDlg

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCOMOptions))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbBaudRate = New System.Windows.Forms.ComboBox
        Me.cbDataBits = New System.Windows.Forms.ComboBox
        Me.cbParity = New System.Windows.Forms.ComboBox
        Me.cbStopBits = New System.Windows.Forms.ComboBox
        Me.cbHandshake = New System.Windows.Forms.ComboBox
        Me.btDefault = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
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
        'cbBaudRate
        '
        Me.cbBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBaudRate.FormattingEnabled = True
        Me.cbBaudRate.Items.AddRange(New Object() {resources.GetString("cbBaudRate.Items"), resources.GetString("cbBaudRate.Items1"), resources.GetString("cbBaudRate.Items2"), resources.GetString("cbBaudRate.Items3"), resources.GetString("cbBaudRate.Items4")})
        resources.ApplyResources(Me.cbBaudRate, "cbBaudRate")
        Me.cbBaudRate.Name = "cbBaudRate"
        '
        'cbDataBits
        '
        Me.cbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDataBits.FormattingEnabled = True
        Me.cbDataBits.Items.AddRange(New Object() {resources.GetString("cbDataBits.Items"), resources.GetString("cbDataBits.Items1"), resources.GetString("cbDataBits.Items2"), resources.GetString("cbDataBits.Items3")})
        resources.ApplyResources(Me.cbDataBits, "cbDataBits")
        Me.cbDataBits.Name = "cbDataBits"
        '
        'cbParity
        '
        Me.cbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbParity.FormattingEnabled = True
        Me.cbParity.Items.AddRange(New Object() {resources.GetString("cbParity.Items"), resources.GetString("cbParity.Items1"), resources.GetString("cbParity.Items2"), resources.GetString("cbParity.Items3"), resources.GetString("cbParity.Items4")})
        resources.ApplyResources(Me.cbParity, "cbParity")
        Me.cbParity.Name = "cbParity"
        '
        'cbStopBits
        '
        Me.cbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStopBits.FormattingEnabled = True
        Me.cbStopBits.Items.AddRange(New Object() {resources.GetString("cbStopBits.Items"), resources.GetString("cbStopBits.Items1"), resources.GetString("cbStopBits.Items2"), resources.GetString("cbStopBits.Items3")})
        resources.ApplyResources(Me.cbStopBits, "cbStopBits")
        Me.cbStopBits.Name = "cbStopBits"
        '
        'cbHandshake
        '
        Me.cbHandshake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHandshake.FormattingEnabled = True
        Me.cbHandshake.Items.AddRange(New Object() {resources.GetString("cbHandshake.Items"), resources.GetString("cbHandshake.Items1"), resources.GetString("cbHandshake.Items2")})
        resources.ApplyResources(Me.cbHandshake, "cbHandshake")
        Me.cbHandshake.Name = "cbHandshake"
        '
        'btDefault
        '
        resources.ApplyResources(Me.btDefault, "btDefault")
        Me.btDefault.Name = "btDefault"
        Me.btDefault.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'frmCOMOptions
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btDefault)
        Me.Controls.Add(Me.cbHandshake)
        Me.Controls.Add(Me.cbStopBits)
        Me.Controls.Add(Me.cbParity)
        Me.Controls.Add(Me.cbDataBits)
        Me.Controls.Add(Me.cbBaudRate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmCOMOptions"
        Me.VisualStyleHolder = C1.Win.C1Ribbon.VisualStyle.Office2007Blue
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents cbDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents cbParity As System.Windows.Forms.ComboBox
    Friend WithEvents cbStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents cbHandshake As System.Windows.Forms.ComboBox
    Friend WithEvents btDefault As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
End Class
