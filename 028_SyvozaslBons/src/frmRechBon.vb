Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect.defs

''' <summary>
''' Base of the document searches: filters (period, store, supplier/client, observations), the
''' result grid, the balance of the checked rows, zoom on a document and deletion of the checked
''' documents. Subclasses fill the grid and name the detail screen (InitDetailForm).
''' </summary>
Public Class frmRechBon

    Protected typeBon As TypeBon = TypeBon.General
    Protected modeBon As ModeBon = ModeBon.Fournisseur
    Protected colId As Integer = 1
    Protected colNumBon As Integer = 2
    Protected colAtypique As Integer = -1
    Protected soldeColPlus As Integer = -1
    Protected soldeColMoins As Integer = -1
    ''' <summary>Single supplier/client searched, -1 = all.</summary>
    Protected idDest As Integer = -1
    ''' <summary>Single store searched, -1 = the selection.</summary>
    Protected idMag As Integer = -1
    Protected modeSaisie As Boolean
    ''' <summary>Extra table a subclass prepares in PostPrintGrid; printed after the grid.</summary>
    Protected infoTable As C1.C1Preview.RenderTable

    Public Sub New()
        ' The controls keep the places of the resources and follow the form by their anchors: the
        ' sizer's grid is off before they are added, else it binds them to its lines at the form's
        ' first size and moves them when the form takes its own.
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        InitializeComponent()
        fgAllowEdit = True
        ' Placed again once the dialog has its final size: the sizer, docked in the form, grew after
        ' they were placed, and those anchored to its right or bottom followed it.
        Dim res As New System.ComponentModel.ComponentResourceManager(GetType(frmRechBon))
        For Each c As Control In szDialog.Controls.Cast(Of Control).Append(Label1).ToList()
            res.ApplyResources(c, c.Name)
        Next
        ucDateSel.InitValues(Today.AddMonths(-1), Today)
    End Sub

    ''' <summary>
    ''' The searches of supplier and internal invoices (002 frmRechFA, frmRechFAInterne) work from one
    ''' store, chosen in elemSel, which they read there (StoreMonoSelection): the selector is set before
    ''' it is shown.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        If typeBon = TypeBon.Facture Then elemSel.SingleSelection = True
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>Entry mode: the search picks documents to act on (delivery of an order, invoice...).</summary>
    Public Overridable Sub SetModeSaisie()
        modeSaisie = True
        btDelete.Visible = False
    End Sub

    ''' <summary>
    ''' The supplier/client list, filled after InitializeDialog: a subclass may override that without
    ''' calling the base (002 frmRechBLFactInterne).
    ''' </summary>
    Protected Overrides Sub PostInitializeDialog()
        MyBase.PostInitializeDialog()
        Using dc As New dcBonsDataContext(gDBConfigMgr.cxString)
            Dim typeFM As Integer = If(modeBon = ModeBon.Client, DestType.Client, If(modeBon = ModeBon.Interne, DestType.Mag, DestType.Fourn))
            cbFournMag.DisplayMember = "raison_sociale"
            cbFournMag.ValueMember = "id"
            cbFournMag.DataSource = (From f In dc.FournMags Where f.type = typeFM Order By f.raison_sociale Select f).ToList()
        End Using
    End Sub

    Protected Overrides Function PreProcessSearch() As Boolean
        ' A single sender chosen in the store selector (entry of internal invoices) is the store searched.
        If elemSel.SingleSelection Then idMag = elemSel.MonoSelectionId
        idMag = If(chkAllMag.Checked, -1, idMag)
        If rbFournMag.Checked AndAlso cbFournMag.SelectedValue IsNot Nothing Then
            idDest = CInt(cbFournMag.SelectedValue)
        ElseIf rbAllFournMag.Checked Then
            idDest = -1
        End If
        Return MyBase.PreProcessSearch()
    End Function

    ''' <summary>
    ''' Fills the grid from a search view of the data set dsDef: one row per document, the grid
    ''' columns taken from the view columns named in cols (in ColList order, "" = left empty), the
    ''' conditions joined by AND.
    ''' </summary>
    Protected Function FillFromView(ByVal dsDef As String, ByVal viewName As String, ByVal conditions As List(Of String), ByVal cols() As String) As Integer
        Dim ds As New C1.Data.C1DataSet With {.DataLibrary = "slDataLibrary", .SchemaClassName = "Syvoza.slDataLibrary.DataClass", .DataSetDef = dsDef, .Name = dsDef}
        Dim fc As New C1.Data.FilterConditions
        For Each c In conditions
            If c IsNot Nothing AndAlso c.Length <> 0 Then fc.Add(New C1.Data.FilterCondition(ds, viewName, c))
        Next
        ds.Fill(fc, viewName)
        Dim dv As New C1.Data.C1DataView With {.DataSet = ds, .TableViewName = viewName}
        For i = 0 To dv.Count - 1
            Dim r = AddRow()
            For c = 0 To cols.Length - 1
                If cols(c).Length <> 0 Then r(c) = dv(i)(cols(c))
            Next
        Next
        Return dv.Count
    End Function

    ''' <summary>Runs an action on the screen's thread (FillGrid runs on a worker thread, or before the form is shown).</summary>
    Protected Sub OnUi(ByVal action As Action)
        If Me.IsHandleCreated AndAlso Me.InvokeRequired Then Me.Invoke(action) Else action()
    End Sub

    ''' <summary>Conditions common to the searches: period on dateField, store selection, supplier/client, observations.</summary>
    Protected Function CommonConditions(ByVal dateField As String, ByVal magField As String, ByVal destField As String, Optional ByVal includeTime As Boolean = False) As List(Of String)
        Dim l As New List(Of String)
        OnUi(Sub()
                      l.Add(ucDateSel.SearchInterval(dateField, includeTime))
                      If idMag <> -1 Then
                          l.Add(magField & " = " & CStr(idMag))
                      Else
                          l.Add(gMagSelector.BuildElemFilter(magField))
                      End If
                      If idDest <> -1 Then l.Add(destField & " = " & CStr(idDest))
                      If tbObs.Text.Length <> 0 Then l.Add("obs LIKE '%" & tbObs.Text.Replace("'", "''") & "%'")
                  End Sub)
        Return l
    End Function

    ''' <summary>Detail screen of one document of this search.</summary>
    Protected Overridable Function InitDetailForm() As frmDetailBon
        Return Nothing
    End Function

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Using frm = InitDetailForm()
            If frm Is Nothing Then Exit Sub
            If frm.ShowDialog(CInt(gridRow(colId)), AutoPrintMode.Disabled) = DialogResult.OK Then ProcessStartSearch()
        End Using
    End Sub

    Protected Overrides Sub ComputeTotal()
        MyBase.ComputeTotal()
        RefreshSolde()
    End Sub

    ''' <summary>A search that finds nothing has no balance (not the one of the previous search).</summary>
    Protected Overrides Sub NoResult()
        MyBase.NoResult()
        lblSolde.Value = 0
    End Sub

    ''' <summary>Balance of the listed documents: column soldeColPlus less column soldeColMoins.</summary>
    Protected Sub RefreshSolde()
        If soldeColPlus < 0 OrElse firstDataRow < 0 Then Exit Sub
        Dim tot As Double
        For r = firstDataRow To lastDataRow
            If fgResult.Rows(r).IsNode Then Continue For
            If fgResult(r, soldeColPlus) IsNot Nothing AndAlso Not IsDBNull(fgResult(r, soldeColPlus)) Then tot += CDbl(fgResult(r, soldeColPlus))
            If soldeColMoins >= 0 AndAlso fgResult(r, soldeColMoins) IsNot Nothing AndAlso Not IsDBNull(fgResult(r, soldeColMoins)) Then tot -= CDbl(fgResult(r, soldeColMoins))
        Next
        lblSolde.Value = tot
    End Sub

    ''' <summary>Label of a document type read from a grid cell (TypeFact for invoices, TypeBonLivraison for notes).</summary>
    Protected Function TypeBonText(ByVal type As Object) As String
        If typeBon = TypeBon.Facture Then Return CV.TypeBonText(CType(CInt(type), TypeFact))
        Return CV.TypeBonText(CType(CInt(type), TypeBonLivraison))
    End Function

    ''' <summary>Journal entry of a change made from this search (stock and statistics touched).</summary>
    Protected Sub LogOperation(ByVal idMagasin As Integer, ByVal operation As String, ByVal montant As Double, ByVal qtt As Decimal, ByVal typeOp As TypeOperation, ByVal idInterne As Integer)
        Syvoza.slCommun.Utils.LogOperation(idMagasin, operation, montant, qtt, typeOp, idInterne, True, True)
    End Sub

    Protected Overrides Sub PostPrintGrid()
        If infoTable IsNot Nothing Then
            cp.AddElement(infoTable)
            infoTable = Nothing
        End If
        MyBase.PostPrintGrid()
    End Sub

    ''' <summary>Deletes the document of a grid row; False leaves it.</summary>
    Protected Overridable Function ProcessDeleteBon(ByVal row As Integer) As Boolean
        Return False
    End Function

    Protected Overridable Sub WriteDeleteLog(ByVal row As Integer)
        Syvoza.slCommun.Utils.LogOperation(gMagSelector.SelectedElemId, "Suppression bon N°" & CStr(fgResult(row, colNumBon)), 0, 0, TypeOperation.Divers, CInt(fgResult(row, colId)), True, True)
    End Sub

    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDelete.Click
        If Not HasRowChecked() Then
            SyvozaMessage.Show("Vous devez sélectionner au moins un bon.", "Suppression")
            Exit Sub
        End If
        If SyvozaMessage.Show("Supprimer les bons sélectionnés ?", "Suppression", SyvozaMessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
        For r = fgResult.Rows.Count - 1 To fgResult.Rows.Fixed Step -1
            If selectionCol >= 0 AndAlso fgResult.GetCellCheck(r, selectionCol) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                If ProcessDeleteBon(r) Then WriteDeleteLog(r)
            End If
        Next
        ProcessStartSearch()
    End Sub

End Class
