Partial Class ucCTLBon
    Inherits Syvoza.slStVt.ucCTL

    Public Sub New()
        InitializeComponent()
    End Sub

    'Component remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected Friend WithEvents dvDetailLigneBon As C1.Data.C1DataView
    Protected Friend WithEvents DSDetailLigneBon As C1.Data.C1DataSet

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DSDetailLigneBon = New C1.Data.C1DataSet
        Me.dvDetailLigneBon = New C1.Data.C1DataView
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSModCTL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGros.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.pbLigneType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSDetailLigneBon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvDetailLigneBon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fgDetail
        '
        Me.fgDetail.Rows.Count = 10
        Me.fgDetail.Rows.DefaultSize = 18
        Me.fgDetail.Rows.Fixed = 2
        Me.fgDetail.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'DSDetailLigneBon
        '
        Me.DSDetailLigneBon.BindingContextCtrl = Me
        Me.DSDetailLigneBon.DataLibrary = "slDataLibrary"
        Me.DSDetailLigneBon.DataLibraryUrl = ""
        Me.DSDetailLigneBon.DataSetDef = "DSDetailLigneBon"
        Me.DSDetailLigneBon.FillOnRequest = False
        Me.DSDetailLigneBon.Locale = New System.Globalization.CultureInfo("fr-FR")
        Me.DSDetailLigneBon.Name = "DSDetailLigneBon"
        Me.DSDetailLigneBon.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSDetailLigneBon.SchemaDef = Nothing
        '
        'dvDetailLigneBon
        '
        Me.dvDetailLigneBon.AllowAddNew = False
        Me.dvDetailLigneBon.AllowDelete = False
        Me.dvDetailLigneBon.AutoRefresh = False
        Me.dvDetailLigneBon.BindingContextCtrl = Me
        Me.dvDetailLigneBon.DataSet = Me.DSDetailLigneBon
        Me.dvDetailLigneBon.TableName = ""
        Me.dvDetailLigneBon.TableViewName = ""
        '
        'ucCTLBon
        '
        Me.Name = "ucCTLBon"
        Me.Controls.SetChildIndex(Me.gbGros, 0)
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSModCTL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGros.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.pbLigneType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSDetailLigneBon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvDetailLigneBon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
