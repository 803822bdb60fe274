Partial Class cBaseImportCaisse

    ''' <summary>The tills of the database (id, store, date), for the partial import.</summary>
    Protected WithEvents DSImportCaisse As C1.Data.C1DataSet
    Protected WithEvents dvCaisse As C1.Data.C1DataView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DSImportCaisse = New C1.Data.C1DataSet
        Me.dvCaisse = New C1.Data.C1DataView
        Me.SuspendLayout()
        '
        'DSImportCaisse
        '
        Me.DSImportCaisse.DataLibrary = "slDataLibrary"
        Me.DSImportCaisse.DataSetDef = "DSImportCaisse"
        Me.DSImportCaisse.Name = "DSImportCaisse"
        Me.DSImportCaisse.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        '
        'dvCaisse
        '
        Me.dvCaisse.DataSet = Me.DSImportCaisse
        Me.dvCaisse.TableViewName = "Caisse"
        '
        'cBaseImportCaisse
        '
        Me.Name = "cBaseImportCaisse"
        Me.ResumeLayout(False)
    End Sub

End Class
