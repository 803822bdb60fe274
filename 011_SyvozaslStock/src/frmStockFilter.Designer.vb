Imports C1.Data
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockFilter
    Inherits Syvoza.slBase.frmBaseDlg

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStockFilter))
        Me.DSCT = New C1.Data.C1DataSet
        Me.dvCoul = New C1.Data.C1DataView
        Me.dvTail = New C1.Data.C1DataView
        Me.cbTail = New System.Windows.Forms.ComboBox
        Me.cbLong = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnLongueur = New System.Windows.Forms.Panel
        Me.cbCouleur = New System.Windows.Forms.ComboBox
        Me.btVider = New System.Windows.Forms.Button
        Me.btOK = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.dvLong = New C1.Data.C1DataView
        CType(Me.DSCT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnLongueur.SuspendLayout()
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DSCT
        '
        Me.DSCT.BindingContextCtrl = Me
        Me.DSCT.CaseSensitive = False
        Me.DSCT.DataLibrary = "slDataLibrary"
        Me.DSCT.DataLibraryUrl = ""
        Me.DSCT.DataSetDef = "DSCT"
        Me.DSCT.EnforceConstraints = False
        Me.DSCT.FillOnRequest = False
        Me.DSCT.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSCT.Name = "DSCT"
        Me.DSCT.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSCT.SchemaDef = Nothing
        '
        'dvCoul
        '
        Me.dvCoul.AllowDelete = False
        Me.dvCoul.BindingContextCtrl = Me
        Me.dvCoul.DataSet = Me.DSCT
        Me.dvCoul.Sort = "nom"
        Me.dvCoul.TableName = "couleur"
        Me.dvCoul.TableViewName = ""
        '
        'dvTail
        '
        Me.dvTail.AllowDelete = False
        Me.dvTail.BindingContextCtrl = Me
        Me.dvTail.DataSet = Me.DSCT
        Me.dvTail.Sort = "nom"
        Me.dvTail.TableName = "Taille"
        Me.dvTail.TableViewName = ""
        '
        'cbTail
        '
        Me.cbTail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbTail, "cbTail")
        Me.cbTail.Name = "cbTail"
        '
        'cbLong
        '
        Me.cbLong.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbLong, "cbLong")
        Me.cbLong.Name = "cbLong"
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
        'pnLongueur
        '
        Me.pnLongueur.Controls.Add(Me.cbLong)
        Me.pnLongueur.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.pnLongueur, "pnLongueur")
        Me.pnLongueur.Name = "pnLongueur"
        '
        'cbCouleur
        '
        Me.cbCouleur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbCouleur, "cbCouleur")
        Me.cbCouleur.Name = "cbCouleur"
        '
        'btVider
        '
        Me.btVider.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btVider, "btVider")
        Me.btVider.Name = "btVider"
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'dvLong
        '
        Me.dvLong.AllowDelete = False
        Me.dvLong.BindingContextCtrl = Me
        Me.dvLong.DataSet = Me.DSCT
        Me.dvLong.Sort = "nom"
        Me.dvLong.TableName = "Taille"
        Me.dvLong.TableViewName = ""
        '
        'frmStockFilter
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CancelButton = Me.btCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btVider)
        Me.Controls.Add(Me.cbCouleur)
        Me.Controls.Add(Me.pnLongueur)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbTail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmStockFilter"
        CType(Me.DSCT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnLongueur.ResumeLayout(False)
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Protected Friend WithEvents dvCoul As C1.Data.C1DataView
    Protected Friend WithEvents dvTail As C1.Data.C1DataView
    Friend WithEvents cbTail As System.Windows.Forms.ComboBox
    Friend WithEvents cbLong As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnLongueur As System.Windows.Forms.Panel
    Friend WithEvents cbCouleur As System.Windows.Forms.ComboBox
    Friend WithEvents btVider As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Protected Friend WithEvents DSCT As C1.Data.C1DataSet
    Protected Friend WithEvents dvLong As C1.Data.C1DataView

End Class
