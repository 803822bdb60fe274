<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVendeursDet
    Inherits slBaseGrid.frmBaseRech

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
                If db IsNot Nothing Then
                    db.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVendeursDet))
        Me.btResetPass = New System.Windows.Forms.Button()
        Me.btChangeActiveState = New System.Windows.Forms.Button()
        Me.btChangeMag = New System.Windows.Forms.Button()
        Me.tbNameFilter = New System.Windows.Forms.TextBox()
        Me.Label = New System.Windows.Forms.Label()
        Me.btAddVendeur = New System.Windows.Forms.Button()
        Me.chkMultiMag = New System.Windows.Forms.CheckBox()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'elemSel
        '
        resources.ApplyResources(Me.elemSel, "elemSel")
        '
        'lblNoResult
        '
        resources.ApplyResources(Me.lblNoResult, "lblNoResult")
        '
        'btSearch
        '
        resources.ApplyResources(Me.btSearch, "btSearch")
        '
        'gbResult
        '
        resources.ApplyResources(Me.gbResult, "gbResult")
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 17
        resources.ApplyResources(Me.fgResult, "fgResult")
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.szDialog.Controls.Add(Me.chkMultiMag)
        Me.szDialog.Controls.Add(Me.btAddVendeur)
        Me.szDialog.Controls.Add(Me.Label)
        Me.szDialog.Controls.Add(Me.tbNameFilter)
        Me.szDialog.Controls.Add(Me.btChangeActiveState)
        Me.szDialog.Controls.Add(Me.btChangeMag)
        Me.szDialog.Controls.Add(Me.btResetPass)
        resources.ApplyResources(Me.szDialog, "szDialog")
        Me.szDialog.Controls.SetChildIndex(Me.btResetPass, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btChangeActiveState, 0)
        Me.szDialog.Controls.SetChildIndex(Me.tbNameFilter, 0)
        Me.szDialog.Controls.SetChildIndex(Me.Label, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btAddVendeur, 0)
        Me.szDialog.Controls.SetChildIndex(Me.chkMultiMag, 0)
        '
        'btClose
        '
        resources.ApplyResources(Me.btClose, "btClose")
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        '
        'btResetPass
        '
        resources.ApplyResources(Me.btResetPass, "btResetPass")
        Me.btResetPass.Name = "btResetPass"
        Me.btResetPass.UseVisualStyleBackColor = True
        '
        'btChangeActiveState
        '
        resources.ApplyResources(Me.btChangeActiveState, "btChangeActiveState")
        Me.btChangeActiveState.Name = "btChangeActiveState"
        Me.btChangeActiveState.UseVisualStyleBackColor = True
        '
        'btChangeMag
        '
        resources.ApplyResources(Me.btChangeMag, "btChangeMag")
        Me.btChangeMag.Name = "btChangeMag"
        Me.btChangeMag.UseVisualStyleBackColor = True
        '
        'tbNameFilter
        '
        resources.ApplyResources(Me.tbNameFilter, "tbNameFilter")
        Me.tbNameFilter.Name = "tbNameFilter"
        '
        'Label
        '
        resources.ApplyResources(Me.Label, "Label")
        Me.Label.Name = "Label"
        '
        'btAddVendeur
        '
        resources.ApplyResources(Me.btAddVendeur, "btAddVendeur")
        Me.btAddVendeur.Name = "btAddVendeur"
        Me.btAddVendeur.UseVisualStyleBackColor = True
        '
        'chkMultiMag
        '
        resources.ApplyResources(Me.chkMultiMag, "chkMultiMag")
        Me.chkMultiMag.Name = "chkMultiMag"
        Me.chkMultiMag.UseVisualStyleBackColor = True
        '
        'frmVendeursDet
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "frmVendeursDet"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        Me.szDialog.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btChangeActiveState As System.Windows.Forms.Button
    Friend WithEvents btChangeMag As System.Windows.Forms.Button
    Friend WithEvents btResetPass As System.Windows.Forms.Button
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents tbNameFilter As System.Windows.Forms.TextBox
    Friend WithEvents btAddVendeur As System.Windows.Forms.Button
    Friend WithEvents chkMultiMag As System.Windows.Forms.CheckBox
End Class
