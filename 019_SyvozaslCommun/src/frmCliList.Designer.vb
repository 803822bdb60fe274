Partial Class frmCliList
    Inherits frmBaseElemList

    'Form remplace la méthode Dispose pour nettoyer la liste de composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DSClient As C1.Data.C1DataSet
    Friend WithEvents dvClient As C1.Data.C1DataView
    Friend WithEvents dvFilterCli As C1.Data.C1DataView
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCliList))
        Me.DSClient = New C1.Data.C1DataSet()
        Me.dvClient = New C1.Data.C1DataView()
        Me.dvFilterCli = New C1.Data.C1DataView()
        CType(Me.cbList,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.DSClient,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.dvClient,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.dvFilterCli,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'cbList
        '
        Me.cbList.RowDivider.Color = CType(resources.GetObject("resource.Color"),System.Drawing.Color)
        Me.cbList.RowDivider.Style = CType(resources.GetObject("resource.Style"),C1.Win.C1List.LineStyleEnum)
        '
        'DSClient
        '
        Me.DSClient.BindingContextCtrl = Me
        Me.DSClient.CaseSensitive = false
        Me.DSClient.DataLibrary = "slDataLibrary"
        Me.DSClient.DataLibraryUrl = ""
        Me.DSClient.DataSetDef = "DSClient"
        Me.DSClient.FillOnRequest = false
        Me.DSClient.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSClient.Name = "DSClient"
        Me.DSClient.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSClient.SchemaDef = Nothing
        '
        'dvClient
        '
        Me.dvClient.AllowAddNew = false
        Me.dvClient.AllowDelete = false
        Me.dvClient.AutoRefresh = false
        Me.dvClient.BindingContextCtrl = Me
        Me.dvClient.DataSet = Me.DSClient
        Me.dvClient.ReadOnly = true
        Me.dvClient.Sort = "raison_sociale"
        Me.dvClient.TableName = "FournMagSimple"
        Me.dvClient.TableViewName = ""
        '
        'dvFilterCli
        '
        Me.dvFilterCli.BindingContextCtrl = Me
        Me.dvFilterCli.DataSet = Me.DSClient
        Me.dvFilterCli.TableName = "FilterCli"
        Me.dvFilterCli.TableViewName = ""
        '
        'frmCliList
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Name = "frmCliList"
        CType(Me.cbList,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.DSClient,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.dvClient,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.dvFilterCli,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

End Class
