Partial Class frmMagList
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

    Friend WithEvents DSMag As C1.Data.C1DataSet
    Friend WithEvents dvMag As C1.Data.C1DataView
    Friend WithEvents dvFilterMag As C1.Data.C1DataView

    'NOTE: la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMagList))
        Me.DSMag = New C1.Data.C1DataSet()
        Me.dvMag = New C1.Data.C1DataView()
        Me.dvFilterMag = New C1.Data.C1DataView()
        CType(Me.cbList,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.DSMag,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.dvMag,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.dvFilterMag,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'cbList
        '
        Me.cbList.RowDivider.Color = CType(resources.GetObject("resource.Color"),System.Drawing.Color)
        Me.cbList.RowDivider.Style = CType(resources.GetObject("resource.Style"),C1.Win.C1List.LineStyleEnum)
        '
        'DSMag
        '
        Me.DSMag.BindingContextCtrl = Me
        Me.DSMag.CaseSensitive = false
        Me.DSMag.DataLibrary = "slDataLibrary"
        Me.DSMag.DataLibraryUrl = ""
        Me.DSMag.DataSetDef = "DSMag"
        Me.DSMag.FillOnRequest = false
        Me.DSMag.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSMag.Name = "DSMag"
        Me.DSMag.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSMag.SchemaDef = Nothing
        '
        'dvMag
        '
        Me.dvMag.AllowAddNew = false
        Me.dvMag.AllowDelete = false
        Me.dvMag.AutoRefresh = false
        Me.dvMag.BindingContextCtrl = Me
        Me.dvMag.DataSet = Me.DSMag
        Me.dvMag.ReadOnly = true
        Me.dvMag.Sort = "raison_sociale"
        Me.dvMag.TableName = "FournMagSimple"
        Me.dvMag.TableViewName = ""
        '
        'dvFilterMag
        '
        Me.dvFilterMag.BindingContextCtrl = Me
        Me.dvFilterMag.DataSet = Me.DSMag
        Me.dvFilterMag.TableName = "FilterMag"
        Me.dvFilterMag.TableViewName = ""
        '
        'frmMagList
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "frmMagList"
        CType(Me.cbList,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.DSMag,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.dvMag,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.dvFilterMag,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

End Class
