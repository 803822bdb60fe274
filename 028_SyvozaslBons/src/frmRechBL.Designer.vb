<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRechBL
    Inherits frmRechBon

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRechBL))
        Me.chkAvecFact = New System.Windows.Forms.CheckBox()
        Me.lblEtat = New System.Windows.Forms.Label()
        Me.cbEtat = New System.Windows.Forms.ComboBox()
        Me.lblPointage = New System.Windows.Forms.Label()
        Me.cbPointe = New System.Windows.Forms.ComboBox()
        Me.chkDisplayCA = New System.Windows.Forms.CheckBox()
        Me.btMerge = New System.Windows.Forms.Button()
        Me.btCreaStock = New System.Windows.Forms.Button()
        Me.btLoadFile = New System.Windows.Forms.Button()
        Me.btSaisie = New System.Windows.Forms.Button()
        Me.pnlCA = New System.Windows.Forms.Panel()
        Me.lblCA = New C1.Win.C1Input.C1Label()
        Me.SuspendLayout()
        Me.pnlCA.Controls.Add(Me.lblCA)
        Me.gbFilter.Controls.Add(Me.lblEtat)
        Me.gbFilter.Controls.Add(Me.cbEtat)
        Me.gbFilter.Controls.Add(Me.lblPointage)
        Me.gbFilter.Controls.Add(Me.cbPointe)
        resources.ApplyResources(Me.chkAvecFact, "chkAvecFact")
        Me.chkAvecFact.Name = "chkAvecFact"
        resources.ApplyResources(Me.lblEtat, "lblEtat")
        Me.lblEtat.Name = "lblEtat"
        resources.ApplyResources(Me.cbEtat, "cbEtat")
        Me.cbEtat.Name = "cbEtat"
        Me.cbEtat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblPointage, "lblPointage")
        Me.lblPointage.Name = "lblPointage"
        resources.ApplyResources(Me.cbPointe, "cbPointe")
        Me.cbPointe.Name = "cbPointe"
        Me.cbPointe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.chkDisplayCA, "chkDisplayCA")
        Me.chkDisplayCA.Name = "chkDisplayCA"
        resources.ApplyResources(Me.btMerge, "btMerge")
        Me.btMerge.Name = "btMerge"
        resources.ApplyResources(Me.btCreaStock, "btCreaStock")
        Me.btCreaStock.Name = "btCreaStock"
        resources.ApplyResources(Me.btLoadFile, "btLoadFile")
        Me.btLoadFile.Name = "btLoadFile"
        resources.ApplyResources(Me.btSaisie, "btSaisie")
        Me.btSaisie.Name = "btSaisie"
        resources.ApplyResources(Me.pnlCA, "pnlCA")
        Me.pnlCA.Name = "pnlCA"
        resources.ApplyResources(Me.lblCA, "lblCA")
        Me.lblCA.Name = "lblCA"
        Me.szDialog.Controls.Add(Me.chkAvecFact)
        Me.szDialog.Controls.Add(Me.chkDisplayCA)
        Me.szDialog.Controls.Add(Me.btMerge)
        Me.szDialog.Controls.Add(Me.btCreaStock)
        Me.szDialog.Controls.Add(Me.btLoadFile)
        Me.szDialog.Controls.Add(Me.btSaisie)
        Me.szDialog.Controls.Add(Me.pnlCA)
        resources.ApplyResources(Me.gbFilter, "gbFilter")
        resources.ApplyResources(Me.gbResult, "gbResult")
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmRechBL"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents chkAvecFact As System.Windows.Forms.CheckBox
    Protected Friend WithEvents lblEtat As System.Windows.Forms.Label
    Protected Friend WithEvents cbEtat As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblPointage As System.Windows.Forms.Label
    Protected Friend WithEvents cbPointe As System.Windows.Forms.ComboBox
    Protected Friend WithEvents chkDisplayCA As System.Windows.Forms.CheckBox
    Protected Friend WithEvents btMerge As System.Windows.Forms.Button
    Protected Friend WithEvents btCreaStock As System.Windows.Forms.Button
    Protected Friend WithEvents btLoadFile As System.Windows.Forms.Button
    Protected Friend WithEvents btSaisie As System.Windows.Forms.Button
    Protected Friend WithEvents pnlCA As System.Windows.Forms.Panel
    Protected Friend WithEvents lblCA As C1.Win.C1Input.C1Label
End Class
