Partial Class cBaseImportCat

    Protected WithEvents DSImportCat2 As cImportCatDataSet
    ''' <summary>Categories, by their position in categ.dat.</summary>
    Protected WithEvents dvImportCat As C1.Data.C1DataView
    ''' <summary>Sub-categories, by position and category.</summary>
    Protected WithEvents dvImportSCat As C1.Data.C1DataView
    ''' <summary>Ranges, by name (ga_ and the category).</summary>
    Protected WithEvents dvImportGam As C1.Data.C1DataView
    ''' <summary>Colour of each position of a category, by position and category.</summary>
    Protected WithEvents dvImportCoul As C1.Data.C1DataView
    ''' <summary>Colours, by name.</summary>
    Protected WithEvents dvCoul As C1.Data.C1DataView
    ''' <summary>Colours of the ranges, by range and colour.</summary>
    Protected WithEvents dvGamCoul As C1.Data.C1DataView
    ''' <summary>Size grids, by name (gr_ and the category).</summary>
    Protected WithEvents dvImportGri As C1.Data.C1DataView
    ''' <summary>Size of each position of a category, by position and category.</summary>
    Protected WithEvents dvImportTail As C1.Data.C1DataView
    ''' <summary>Sizes, by name.</summary>
    Protected WithEvents dvTail As C1.Data.C1DataView
    ''' <summary>Sizes of the grids, by grid and size.</summary>
    Protected WithEvents dvGriTail As C1.Data.C1DataView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DSImportCat2 = New cImportCatDataSet
        Me.dvImportCat = New C1.Data.C1DataView
        Me.dvImportSCat = New C1.Data.C1DataView
        Me.dvImportGam = New C1.Data.C1DataView
        Me.dvImportCoul = New C1.Data.C1DataView
        Me.dvCoul = New C1.Data.C1DataView
        Me.dvGamCoul = New C1.Data.C1DataView
        Me.dvImportGri = New C1.Data.C1DataView
        Me.dvImportTail = New C1.Data.C1DataView
        Me.dvTail = New C1.Data.C1DataView
        Me.dvGriTail = New C1.Data.C1DataView
        Me.SuspendLayout()
        '
        'DSImportCat2
        '
        Me.DSImportCat2.DataLibrary = "slDataLibrary"
        Me.DSImportCat2.DataSetDef = "DSImportCat2"
        Me.DSImportCat2.Name = "DSImportCat2"
        Me.DSImportCat2.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        Me.DSImportCat2.FillOnRequest = False
        '
        'views
        '
        InitView(Me.dvImportCat, "ImportCat", "pos ASC")
        InitView(Me.dvImportSCat, "ImportSCat", "posSCat ASC, idCat ASC")
        InitView(Me.dvImportGam, "ImportGam", "nom ASC")
        InitView(Me.dvImportCoul, "ImportCoul", "pos ASC, idCat ASC")
        InitView(Me.dvCoul, "Coul", "nom ASC")
        InitView(Me.dvGamCoul, "GamCoul", "idGam ASC, idCoul ASC")
        InitView(Me.dvImportGri, "ImportGri", "nom ASC")
        InitView(Me.dvImportTail, "ImportTail", "pos ASC, idCat ASC")
        InitView(Me.dvTail, "Tail", "nom ASC")
        InitView(Me.dvGriTail, "GriTail", "idGri ASC, idTail ASC")
        '
        'cBaseImportCat
        '
        Me.Name = "cBaseImportCat"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>The sort orders say ASC: a sort written as the table's key gives an index without fields under Mono.</summary>
    Private Sub InitView(ByVal view As C1.Data.C1DataView, ByVal tableView As String, ByVal sort As String)
        view.DataSet = Me.DSImportCat2
        view.TableViewName = tableView
        view.Sort = sort
    End Sub

End Class
