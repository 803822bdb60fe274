<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetailBaseBL
    Inherits frmDetailBon

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDetailBaseBL))
        Me.DSDetailBL = New C1.Data.C1DataSet()
        Me.dvDetailBL = New C1.Data.C1DataView()
        Me.chkEtiq = New System.Windows.Forms.CheckBox()
        Me.chkAffichageDesPrixDachatExpediteur = New System.Windows.Forms.CheckBox()
        Me.lblTGainGlobal = New System.Windows.Forms.Label()
        Me.lblGainGlobal = New C1.Win.C1Input.C1Label()
        Me.lblTMargeGlobale = New System.Windows.Forms.Label()
        Me.lblMargeGlobale = New C1.Win.C1Input.C1Label()
        CType(Me.DSDetailBL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvDetailBL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DSDetailBL
        '
        Me.DSDetailBL.DataLibrary = "slDataLibrary"
        Me.DSDetailBL.DataSetDef = "DSDetailBL"
        Me.DSDetailBL.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        '
        'dvDetailBL
        '
        Me.dvDetailBL.DataSet = Me.DSDetailBL
        Me.dvDetailBL.TableViewName = "LigneDetailBL"
        resources.ApplyResources(Me.chkEtiq, "chkEtiq")
        Me.chkEtiq.Name = "chkEtiq"
        resources.ApplyResources(Me.chkAffichageDesPrixDachatExpediteur, "chkAffichageDesPrixDachatExpediteur")
        Me.chkAffichageDesPrixDachatExpediteur.Name = "chkAffichageDesPrixDachatExpediteur"
        resources.ApplyResources(Me.lblTGainGlobal, "lblTGainGlobal")
        Me.lblTGainGlobal.Name = "lblTGainGlobal"
        resources.ApplyResources(Me.lblGainGlobal, "lblGainGlobal")
        Me.lblGainGlobal.Name = "lblGainGlobal"
        resources.ApplyResources(Me.lblTMargeGlobale, "lblTMargeGlobale")
        Me.lblTMargeGlobale.Name = "lblTMargeGlobale"
        resources.ApplyResources(Me.lblMargeGlobale, "lblMargeGlobale")
        Me.lblMargeGlobale.Name = "lblMargeGlobale"
        '
        'frmDetailBaseBL
        '
        Me.szDialog.Controls.Add(Me.chkEtiq)
        Me.szDialog.Controls.Add(Me.chkAffichageDesPrixDachatExpediteur)
        Me.gbInfo.Controls.Add(Me.lblTGainGlobal)
        Me.gbInfo.Controls.Add(Me.lblGainGlobal)
        Me.gbInfo.Controls.Add(Me.lblTMargeGlobale)
        Me.gbInfo.Controls.Add(Me.lblMargeGlobale)
        resources.ApplyResources(Me.gbResult, "gbResult")
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmDetailBaseBL"
        CType(Me.DSDetailBL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvDetailBL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents DSDetailBL As C1.Data.C1DataSet
    Protected Friend WithEvents dvDetailBL As C1.Data.C1DataView
    Protected Friend WithEvents chkEtiq As System.Windows.Forms.CheckBox
    Protected Friend WithEvents chkAffichageDesPrixDachatExpediteur As System.Windows.Forms.CheckBox
    Protected Friend WithEvents lblTGainGlobal As System.Windows.Forms.Label
    Protected Friend WithEvents lblGainGlobal As C1.Win.C1Input.C1Label
    Protected Friend WithEvents lblTMargeGlobale As System.Windows.Forms.Label
    Protected Friend WithEvents lblMargeGlobale As C1.Win.C1Input.C1Label
End Class
