<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmArtExportOptions
    Inherits slBase.frmBaseDlg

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
    'Modifiable à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmArtExportOptions))
        Me.ucExportFile = New Syvoza.slTools.ucFileSelector()
        Me.chkExportStock = New System.Windows.Forms.CheckBox()
        Me.chkExportStockMag = New System.Windows.Forms.CheckBox()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ucExportFile
        '
        Me.ucExportFile.CustomFilter = Nothing
        Me.ucExportFile.FileName = ""
        Me.ucExportFile.FileSelectionType = Syvoza.slTools.ucFileSelector.TypeRecherche.Fichier
        Me.ucExportFile.Filter = Syvoza.slTools.ucFileSelector.FilterType.TXT
        Me.ucExportFile.InitialDir = Syvoza.slTools.ucFileSelector.RepertoirInitial.ApplicationPath
        Me.ucExportFile.IsOptional = False
        resources.ApplyResources(Me.ucExportFile, "ucExportFile")
        Me.ucExportFile.LongDesc = "Nom du fichier"
        Me.ucExportFile.Name = "ucExportFile"
        Me.ucExportFile.ShortDesc = ""
        '
        'chkExportStock
        '
        resources.ApplyResources(Me.chkExportStock, "chkExportStock")
        Me.chkExportStock.Name = "chkExportStock"
        Me.chkExportStock.UseVisualStyleBackColor = True
        '
        'chkExportStockMag
        '
        resources.ApplyResources(Me.chkExportStockMag, "chkExportStockMag")
        Me.chkExportStockMag.Name = "chkExportStockMag"
        Me.chkExportStockMag.UseVisualStyleBackColor = True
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
        'frmArtExportOptions
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.chkExportStockMag)
        Me.Controls.Add(Me.chkExportStock)
        Me.Controls.Add(Me.ucExportFile)
        Me.Name = "frmArtExportOptions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucExportFile As Syvoza.slTools.ucFileSelector
    Friend WithEvents chkExportStock As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportStockMag As System.Windows.Forms.CheckBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
End Class
