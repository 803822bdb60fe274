<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCaisseFilter
    Inherits Syvoza.Admin.frmPosteFilter

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCaisseFilter))
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        '
        'fgResult
        '
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.fgResult.Rows.Count = 2
        Me.fgResult.Rows.DefaultSize = 17
        Me.fgResult.Rows.Fixed = 2
        Me.tTip.SetToolTip(Me.fgResult, resources.GetString("fgResult.ToolTip"))
        '
        'frmCaisseFilter
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmCaisseFilter"
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSPoste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvPoste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
