<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGamList
    Inherits slBase.frmBaseDlg

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGamList))
        Me.DSGamList = New C1.Data.C1DataSet
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstCoulGam = New System.Windows.Forms.ListBox
        Me.dvGamCoul = New C1.Data.C1DataView
        Me.lstGammes = New System.Windows.Forms.ListBox
        Me.dvGam = New C1.Data.C1DataView
        Me.btCancel = New System.Windows.Forms.Button
        Me.btDelete = New System.Windows.Forms.Button
        Me.btChange = New System.Windows.Forms.Button
        Me.btNew = New System.Windows.Forms.Button
        Me.btRename = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btPrint = New System.Windows.Forms.Button
        CType(Me.DSGamList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvGamCoul, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvGam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DSGamList
        '
        Me.DSGamList.CaseSensitive = False
        Me.DSGamList.DataLibrary = "slDataLibrary"
        Me.DSGamList.DataLibraryUrl = ""
        Me.DSGamList.DataSetDef = "DSGamList"
        Me.DSGamList.EnforceConstraints = False
        Me.DSGamList.FillOnRequest = False
        Me.DSGamList.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSGamList.Name = "DSGamList"
        Me.DSGamList.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSGamList.SchemaDef = Nothing
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lstCoulGam
        '
        Me.lstCoulGam.DataSource = Me.dvGamCoul
        Me.lstCoulGam.DisplayMember = "nomCoul"
        resources.ApplyResources(Me.lstCoulGam, "lstCoulGam")
        Me.lstCoulGam.Name = "lstCoulGam"
        Me.lstCoulGam.ValueMember = "idCoul"
        '
        'dvGamCoul
        '
        Me.dvGamCoul.BindingContextCtrl = Me
        Me.dvGamCoul.DataSet = Me.DSGamList
        Me.dvGamCoul.Sort = "nomCoul"
        Me.dvGamCoul.TableName = ""
        Me.dvGamCoul.TableViewName = "CTGamCoul"
        '
        'lstGammes
        '
        Me.lstGammes.DataSource = Me.dvGam
        Me.lstGammes.DisplayMember = "nom"
        resources.ApplyResources(Me.lstGammes, "lstGammes")
        Me.lstGammes.Name = "lstGammes"
        Me.lstGammes.ValueMember = "id"
        '
        'dvGam
        '
        Me.dvGam.BindingContextCtrl = Me
        Me.dvGam.DataSet = Me.DSGamList
        Me.dvGam.Sort = "nom"
        Me.dvGam.TableName = ""
        Me.dvGam.TableViewName = "Gamme"
        '
        'btCancel
        '
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.Name = "btCancel"
        '
        'btDelete
        '
        resources.ApplyResources(Me.btDelete, "btDelete")
        Me.btDelete.Name = "btDelete"
        Me.btDelete.UseVisualStyleBackColor = True
        '
        'btChange
        '
        resources.ApplyResources(Me.btChange, "btChange")
        Me.btChange.Name = "btChange"
        Me.btChange.UseVisualStyleBackColor = True
        '
        'btNew
        '
        resources.ApplyResources(Me.btNew, "btNew")
        Me.btNew.Name = "btNew"
        Me.btNew.UseVisualStyleBackColor = True
        '
        'btRename
        '
        resources.ApplyResources(Me.btRename, "btRename")
        Me.btRename.Name = "btRename"
        Me.btRename.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstCoulGam)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'btPrint
        '
        resources.ApplyResources(Me.btPrint, "btPrint")
        Me.btPrint.Name = "btPrint"
        Me.btPrint.UseVisualStyleBackColor = True
        '
        'frmGamList
        '
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.CancelButton = Me.btCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btPrint)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btDelete)
        Me.Controls.Add(Me.btChange)
        Me.Controls.Add(Me.btNew)
        Me.Controls.Add(Me.btRename)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstGammes)
        Me.Controls.Add(Me.btCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGamList"
        CType(Me.DSGamList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvGamCoul, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvGam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DSGamList As C1.Data.C1DataSet
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstCoulGam As System.Windows.Forms.ListBox
    Friend WithEvents lstGammes As System.Windows.Forms.ListBox
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents dvGam As C1.Data.C1DataView
    Friend WithEvents dvGamCoul As C1.Data.C1DataView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents btChange As System.Windows.Forms.Button
    Friend WithEvents btNew As System.Windows.Forms.Button
    Friend WithEvents btRename As System.Windows.Forms.Button
    Friend WithEvents btPrint As System.Windows.Forms.Button
End Class
