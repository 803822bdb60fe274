<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFicheModele
    Inherits Syvoza.slBase.frmBaseDlg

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFicheModele))
        Me.lblTCat = New System.Windows.Forms.Label()
        Me.cbCat = New System.Windows.Forms.ComboBox()
        Me.lblTSCat = New System.Windows.Forms.Label()
        Me.cbSCat = New System.Windows.Forms.ComboBox()
        Me.lblTGri = New System.Windows.Forms.Label()
        Me.cbGri = New System.Windows.Forms.ComboBox()
        Me.lblTFourn = New System.Windows.Forms.Label()
        Me.cbFourn = New System.Windows.Forms.ComboBox()
        Me.lblTRef = New System.Windows.Forms.Label()
        Me.tbRef = New System.Windows.Forms.TextBox()
        Me.lblTNom = New System.Windows.Forms.Label()
        Me.tbNom = New System.Windows.Forms.TextBox()
        Me.lblTPA = New System.Windows.Forms.Label()
        Me.tbPA = New C1.Win.C1Input.C1NumericEdit()
        Me.lblTPV = New System.Windows.Forms.Label()
        Me.tbPV = New C1.Win.C1Input.C1NumericEdit()
        Me.lblTCrit = New System.Windows.Forms.Label()
        Me.clbCrit = New System.Windows.Forms.CheckedListBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btAnnuler = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        resources.ApplyResources(Me.lblTCat, "lblTCat")
        Me.lblTCat.Name = "lblTCat"
        resources.ApplyResources(Me.cbCat, "cbCat")
        Me.cbCat.Name = "cbCat"
        Me.cbCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblTSCat, "lblTSCat")
        Me.lblTSCat.Name = "lblTSCat"
        resources.ApplyResources(Me.cbSCat, "cbSCat")
        Me.cbSCat.Name = "cbSCat"
        Me.cbSCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblTGri, "lblTGri")
        Me.lblTGri.Name = "lblTGri"
        resources.ApplyResources(Me.cbGri, "cbGri")
        Me.cbGri.Name = "cbGri"
        Me.cbGri.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblTFourn, "lblTFourn")
        Me.lblTFourn.Name = "lblTFourn"
        resources.ApplyResources(Me.cbFourn, "cbFourn")
        Me.cbFourn.Name = "cbFourn"
        Me.cbFourn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.lblTRef, "lblTRef")
        Me.lblTRef.Name = "lblTRef"
        resources.ApplyResources(Me.tbRef, "tbRef")
        Me.tbRef.Name = "tbRef"
        resources.ApplyResources(Me.lblTNom, "lblTNom")
        Me.lblTNom.Name = "lblTNom"
        resources.ApplyResources(Me.tbNom, "tbNom")
        Me.tbNom.Name = "tbNom"
        resources.ApplyResources(Me.lblTPA, "lblTPA")
        Me.lblTPA.Name = "lblTPA"
        resources.ApplyResources(Me.tbPA, "tbPA")
        Me.tbPA.Name = "tbPA"
        resources.ApplyResources(Me.lblTPV, "lblTPV")
        Me.lblTPV.Name = "lblTPV"
        resources.ApplyResources(Me.tbPV, "tbPV")
        Me.tbPV.Name = "tbPV"
        resources.ApplyResources(Me.lblTCrit, "lblTCrit")
        Me.lblTCrit.Name = "lblTCrit"
        resources.ApplyResources(Me.clbCrit, "clbCrit")
        Me.clbCrit.Name = "clbCrit"
        Me.clbCrit.CheckOnClick = True
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        resources.ApplyResources(Me.btAnnuler, "btAnnuler")
        Me.btAnnuler.Name = "btAnnuler"
        Me.btAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Me.lblTCat)
        Me.Controls.Add(Me.cbCat)
        Me.Controls.Add(Me.lblTSCat)
        Me.Controls.Add(Me.cbSCat)
        Me.Controls.Add(Me.lblTGri)
        Me.Controls.Add(Me.cbGri)
        Me.Controls.Add(Me.lblTFourn)
        Me.Controls.Add(Me.cbFourn)
        Me.Controls.Add(Me.lblTRef)
        Me.Controls.Add(Me.tbRef)
        Me.Controls.Add(Me.lblTNom)
        Me.Controls.Add(Me.tbNom)
        Me.Controls.Add(Me.lblTPA)
        Me.Controls.Add(Me.tbPA)
        Me.Controls.Add(Me.lblTPV)
        Me.Controls.Add(Me.tbPV)
        Me.Controls.Add(Me.lblTCrit)
        Me.Controls.Add(Me.clbCrit)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btAnnuler)
        resources.ApplyResources(Me, "$this")
        Me.AcceptButton = Me.btOK
        Me.CancelButton = Me.btAnnuler
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFicheModele"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Protected Friend WithEvents lblTCat As System.Windows.Forms.Label
    Protected Friend WithEvents cbCat As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblTSCat As System.Windows.Forms.Label
    Protected Friend WithEvents cbSCat As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblTGri As System.Windows.Forms.Label
    Protected Friend WithEvents cbGri As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblTFourn As System.Windows.Forms.Label
    Protected Friend WithEvents cbFourn As System.Windows.Forms.ComboBox
    Protected Friend WithEvents lblTRef As System.Windows.Forms.Label
    Protected Friend WithEvents tbRef As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblTNom As System.Windows.Forms.Label
    Protected Friend WithEvents tbNom As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblTPA As System.Windows.Forms.Label
    Protected Friend WithEvents tbPA As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents lblTPV As System.Windows.Forms.Label
    Protected Friend WithEvents tbPV As C1.Win.C1Input.C1NumericEdit
    Protected Friend WithEvents lblTCrit As System.Windows.Forms.Label
    Protected Friend WithEvents clbCrit As System.Windows.Forms.CheckedListBox
    Protected Friend WithEvents btOK As System.Windows.Forms.Button
    Protected Friend WithEvents btAnnuler As System.Windows.Forms.Button
End Class
