<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFiscalPrinterOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFiscalPrinterOptions))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbPrinterIP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbPrinterPort = New System.Windows.Forms.TextBox()
        Me.btCheckFiscalPrinter = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'tbPrinterIP
        '
        resources.ApplyResources(Me.tbPrinterIP, "tbPrinterIP")
        Me.tbPrinterIP.Name = "tbPrinterIP"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'tbPrinterPort
        '
        resources.ApplyResources(Me.tbPrinterPort, "tbPrinterPort")
        Me.tbPrinterPort.Name = "tbPrinterPort"
        '
        'btCheckFiscalPrinter
        '
        resources.ApplyResources(Me.btCheckFiscalPrinter, "btCheckFiscalPrinter")
        Me.btCheckFiscalPrinter.Name = "btCheckFiscalPrinter"
        Me.btCheckFiscalPrinter.UseVisualStyleBackColor = True
        '
        'ucFiscalPrinterOptions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btCheckFiscalPrinter)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbPrinterIP)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbPrinterPort)
        Me.Name = "ucFiscalPrinterOptions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbPrinterIP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbPrinterPort As System.Windows.Forms.TextBox
    Friend WithEvents btCheckFiscalPrinter As Button
End Class
