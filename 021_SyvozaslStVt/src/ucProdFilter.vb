' Filters products by supplier, category, subcategory, criterion, observation text and model,
' feeding combos from the tables of DSModFilter. Init loads the dataset, either from an encrypted
' XML file on distant posts or from the database, then adds one placeholder row (id 0, name " ")
' per view to mean "all" and binds each combo. After that, every selection change goes through
' FillModel, which rebuilds the model view's RowFilter and raises the filter-changed event. The
' initializing and skipFillModel flags keep FillModel from running while combos are being bound or
' reset. Criteria come either as one entry from cbCrit or as a multi-selection from a dialog,
' which disables the model combo.
Imports C1.Data
Imports Syvoza.slTools.cTools
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports C1.Win.C1Input

Public Class ucProdFilter

#Region "Variables"

  Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
  ''' <summary>
  ''' Stays True until Init has bound every combo, so the SelectedValueChanged events fired by
  ''' setting DataSource do not run FillModel on half-bound views.
  ''' </summary>
  Private initializing As Boolean = True
  ''' <summary>
  ''' Written by SaveXML and read by InitXML, relative to the application's startup folder.
  ''' </summary>
  Private prodFilterFileName As String = Application.StartupPath & "\Data\DBProdFilter.xml"

#End Region

#Region "Properties"
  Public Overrides ReadOnly Property ModText() As String
    Get
      Return Trim(cbMod.Text)
    End Get
  End Property

  Public Overrides ReadOnly Property ObsText() As String
    Get
      Return Trim(tbObs.Text)
    End Get
  End Property

  Protected Overrides ReadOnly Property FournText() As String
    Get
      Return Trim(cbFourn.Text)
    End Get
  End Property

  Protected Overrides ReadOnly Property CatText() As String
    Get
      Return Trim(cbCat.Text)
    End Get
  End Property
  Protected Overrides ReadOnly Property SCatText() As String
    Get
      Return Trim(cbSCat.Text)
    End Get
  End Property
  ''' <summary>
  ''' Past the first entry, the single criterion chosen in cbCrit is used; otherwise the text box
  ''' filled by SelectCrit with the readable multi-criterion list is used.
  ''' </summary>
  Protected Overrides ReadOnly Property CritText() As String
    Get
      If cbCrit.SelectedIndex > 0 Then
        Return Trim(cbCrit.Text)
      Else
        Return Trim(tbCrit.Text)
      End If
    End Get
  End Property
  ''' <summary>
  ''' Returns 0 when the placeholder row is selected, which FillModel treats as no supplier
  ''' constraint; the other id properties below behave the same way.
  ''' </summary>
  Public Overrides Property idFourn() As Integer
    Get
      Return CInt(cbFourn.SelectedValue)
    End Get
    Set(ByVal Value As Integer)
      cbFourn.SelectedValue = Value
    End Set
  End Property

  Public Overrides Property idCat() As Integer
    Get
      Return CInt(cbCat.SelectedValue)
    End Get
    Set(ByVal Value As Integer)
      cbCat.SelectedValue = Value
    End Set
  End Property
  Public Overrides Property idSCat() As Integer
    Get
      Return CInt(cbSCat.SelectedValue)
    End Get
    Set(ByVal Value As Integer)
      cbSCat.SelectedValue = Value
    End Set
  End Property
  Public Overrides Property idMod() As Integer
    Get
      Return CInt(cbMod.SelectedValue)
    End Get
    Set(ByVal Value As Integer)
      cbMod.SelectedValue = Value
    End Set
  End Property
  Public Overrides Property idCrit() As Integer
    Get
      Return CInt(cbCrit.SelectedValue)
    End Get
    Set(ByVal Value As Integer)
      cbCrit.SelectedValue = Value
    End Set
  End Property

#End Region

#Region "Methods"

  Public Sub New()
    ' cet appel est requis par le concepteur.
    InitializeComponent()

    Me.lblDesignWarning.Visible = False
  End Sub

  ''' <summary>
  ''' Builds the control from a base filter control and hides the supplier label and combo when the
  ''' post may not show suppliers.
  ''' </summary>
  Public Sub New(ByVal baseCtrl As ucBaseProdFilter)

    tr.TraceTimer = True
    tr.TraceFunctionEntry(False)

    ' cet appel est requis par le concepteur.
    InitializeComponent()

    InitControls(baseCtrl)

    If Not slCommun.Utils.CanShowFourn() Then
      lblFourn.Visible = False
      cbFourn.Visible = False
    End If

    tr.TraceFunctionExit()

  End Sub

  ''' <summary>
  ''' Order matters: load data, add placeholders, bind the combos, clear initializing, then run
  ''' FillModel once. On a distant post, a missing file is created by SaveXML, which also fills the
  ''' dataset from the database.
  ''' </summary>
  Public Overrides Sub Init(ByVal showOnlyVisibleModels As Boolean)
    tr.TraceFunctionEntry(False)

    MyBase.Init(showOnlyVisibleModels)

    initializing = True
    If MyPoste.IsDistant Then
      tr.TraceTime("Debut de lecture disque")

      If Not InitXML() Then
        SaveXML()
      End If
    Else
      tr.TraceTime("Debut de lecture base")
      DSModFilter.Fill()
    End If
    tr.TraceTime("Fin de lecture des données")

    tr.TraceMsg("Add Categ", Diagnostics.TraceLevel.Verbose)
    ' Placeholders use id 0 because DSModFilter_BeforeFill excludes id 0 from every fill, and name
    ' " " so FillModel and FillSCat can locate them with Find(" ").
    With dvCat.AddNew
      .Item("id") = 0
      .Item("nom") = " "
      .Item("idTva") = 1
      .EndEdit()
    End With

    tr.TraceMsg("Add Sous Categ", Diagnostics.TraceLevel.Verbose)
    With dvSCat.AddNew
      .Item("id") = 0
      .Item("nom") = " "
      .Item("idCat") = 0
      .EndEdit()
    End With

    tr.TraceMsg("Add Crit", Diagnostics.TraceLevel.Verbose)
    With dvCrit.AddNew
      .Item("id") = 0
      .Item("nom") = " "
      .EndEdit()
    End With

    tr.TraceMsg("Add Fourn", Diagnostics.TraceLevel.Verbose)
    With dvFourn.AddNew
      .Item("id") = 0
      .Item("raison_sociale") = " "
      .Item("type") = DestType.Fournisseur
      .EndEdit()
    End With

    tr.TraceMsg("Add crit", Diagnostics.TraceLevel.Verbose)
    With dvModCrit.AddNew
      .Item("id") = 0
      .Item("nom") = " "
      .Item("idSCat") = 0
      .Item("idFourn") = 0
      .Item("visible") = True
      .Item("idCat") = 0
      .Item("Crit") = ""
      .EndEdit()
    End With
    tr.TraceTime("Fin ajout elements bidons")

    cbFourn.DisplayMember = "raison_sociale"
    cbFourn.ValueMember = "id"
    cbFourn.DataSource = dvFourn
    ' 22/01/11
    cbFourn.RefreshCols()
    tr.TraceTime("Fin remplissage combo fourn")

    cbCat.DisplayMember = "nom"
    cbCat.ValueMember = "id"
    cbCat.DataSource = dvCat
    cbCat.RefreshCols()
    tr.TraceTime("Fin remplissage combo cat")

    cbSCat.DisplayMember = "nom"
    cbSCat.ValueMember = "id"
    cbSCat.DataSource = dvSCat
    cbSCat.RefreshCols()
    ' Subcategory stays disabled until FillSCat sees a non-zero category.
    cbSCat.Enabled = False
    cbSCat.SelectedValue = 0
    tr.TraceTime("Fin Remplissage combo scat")

    cbMod.DisplayMember = "nom"
    cbMod.ValueMember = "id"
    cbMod.DataSource = dvModCrit
    tr.TraceTime("Fin remplissage combo mod")

    cbCrit.DisplayMember = "nom"
    cbCrit.ValueMember = "id"
    cbCrit.DataSource = dvCrit
    cbCrit.RefreshCols()
    tr.TraceTime("Fin Remplissage combo crit")

    initializing = False

    ' Runs now for the first time, since initializing is False.
    FillModel()
    ' populate model list

    If Not supportZeroBarCode Then
      tbCodeBarre.PostValidation.Intervals.AddRange(New ValueInterval() {New ValueInterval(0L, Nothing, False, True)})
    End If

    tr.TraceFunctionExit()

  End Sub

  ''' <summary>
  ''' Fills every model regardless of visibility, writes the encrypted file, and restores
  ''' onlyVisibleMod in Finally even when the fill or the write fails.
  ''' </summary>
  Public Sub SaveXML()
    tr.TraceFunctionEntry(False)
    Dim prevOnlyVisibleMod As Boolean = onlyVisibleMod
    initializing = True
    Try
      ' force after filling disabled because some product can become visible by default
      onlyVisibleMod = False
      tr.TraceTime("Debut lecture base tous modèles")
      DSModFilter.Fill()
      tr.TraceTime("Fin lecture. Sauvegarde disque")

      slCommun.Utils.WriteCryptedXML(DSModFilter, prodFilterFileName)
      tr.TraceTime("Fin Sauvegarde disque")
    Catch ex As Exception
      ' Wraps the error with the last SQL text only when it came from this dataset; otherwise the
      ' original exception is rethrown unchanged.
      If LastC1DS.Equals("DSModFilter") AndAlso LastC1SQLRequest.Length <> 0 Then
        Throw New cTools.SyvozaException("Erreur de synchro: DSModFilter" & vbCrLf & LastC1SQLRequest, ex)
      Else
        Throw
      End If
    Finally
      onlyVisibleMod = prevOnlyVisibleMod
      tr.TraceFunctionExit()
    End Try
  End Sub
  ''' <summary>
  ''' Returns False when the file is absent so Init can rebuild it. The file holds all models, so
  ''' visibility is applied as a view filter here rather than at fill time.
  ''' </summary>
  Private Function InitXML() As Boolean
    If IO.File.Exists(prodFilterFileName) Then
      slCommun.Utils.ReadCryptedXML(DSModFilter, prodFilterFileName)
      If onlyVisibleMod Then
        dvModCrit.RowFilter = "visible=1"
      End If
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Builds the model view's filter from the current selections and copies the same values into the
  ''' placeholder row so it passes the filter and stays selectable. For example, supplier 5,
  ''' subcategory 12 and criterion 3 give "idFourn=5 and idSCat=12 and " plus a contains-test on
  ''' crit for ";3;". With onlyVisibleMod set, " and visible=1" is appended. Without a supplier, the
  ''' filter starts with "not(visible = 2)".
  ''' </summary>
  Private Sub FillModel()
    Dim filterStr As String
    Dim oldText As String = Nothing
    Dim row As Integer
    Dim dr As C1.Data.C1DataRow

    If Not (initializing Or skipFillModel) Then
      tr.TraceFunctionEntry(False)

      ' Text typed into cbMod that matches no entry is kept and restored after refiltering;
      ' otherwise the selection returns to the first entry.
      If cbMod.SelectedIndex = -1 And Me.ModText.Length <> 0 Then
        oldText = cbMod.Text
      End If

      row = dvModCrit.Find(" ")
      dr = dvModCrit.Item(row)
      If Me.idFourn <> 0 Then
        filterStr = "idFourn=" & Me.idFourn
        dr.Item("idFourn") = Me.idFourn
      Else
        filterStr = "not(visible = 2)"
      End If
      ' A subcategory overrides the category, so only one of the two is filtered.
      If Me.idSCat <> 0 Then
        filterStr &= " and idSCat=" & Me.idSCat
        dr.Item("idSCat") = Me.idSCat
      ElseIf Me.idCat <> 0 Then
        filterStr &= " and idCat=" & Me.idCat
        dr.Item("idCat") = Me.idCat
      End If
      If Me.idCrit <> 0 Then
        ' Semicolon delimiters make criterion 3 match ";3;" but not ";13;".
        dr.Item("Crit") = ";" & Me.idCrit & ";"
        filterStr &= " and " & PrepareDataviewLikeSearch("crit", SearchMode.SM_CONTAINS, ";" & Me.idCrit & ";")
      End If

      If Me.tbObs.Text.Length <> 0 Then
        filterStr &= " and " & PrepareSQLLikeSearch("obs", SearchMode.SM_CONTAINS, tbObs.Text)
        dr.Item("obs") = Me.tbObs.Text
      End If
      dr.EndEdit()

      If onlyVisibleMod Then
        filterStr &= " and visible=1"
      End If

      dvModCrit.RowFilter = filterStr
      If oldText IsNot Nothing Then
        cbMod.SelectedIndex = -1
        cbMod.Text = oldText
      Else
        cbMod.SelectedIndex = 0
      End If
      ' 23/10/07
      RaiseFilterChanged()

      tr.TraceFunctionExit()
    End If
  End Sub

  ''' <summary>
  ''' Sets skipFillModel so resetting the subcategory to 0 does not trigger FillModel through
  ''' cbSCat's event, then calls FillModel once at the end.
  ''' </summary>
  Private Sub FillSCat()
    tr.TraceFunctionEntry(False)

    skipFillModel = True
    ' force Scat to 'Tous' to avoid local obs on new cat

    If CInt(cbCat.SelectedValue) = 0 Then

      cbSCat.Enabled = False

    Else
      Dim row As Integer
      Dim dr As C1.Data.C1DataRow

      tr.TraceMsg("modif scat vide", Diagnostics.TraceLevel.Verbose)
      row = dvSCat.Find(" ")
      dr = dvSCat.Item(row)
      ' The placeholder's idCat is set to the new category so it survives the idCat filter applied
      ' next.
      dr.Item("idCat") = CInt(cbCat.SelectedValue)
      dr.EndEdit()
      ' save new setting before next sort

      tr.TraceMsg("modif filtre", Diagnostics.TraceLevel.Verbose)
      dvSCat.RowFilter = "idCat=" & CInt(cbCat.SelectedValue)

      cbSCat.Enabled = True
    End If
    cbSCat.SelectedValue = 0
    skipFillModel = False
    'call it just after sCat selection to avoid next one
    FillModel()
    tr.TraceFunctionExit()

  End Sub

  ''' <summary>
  ''' Opens the multi-criterion dialog with the current list and And/Or mode. On OK with nothing
  ''' checked, it returns to the single combo and clears the list. Otherwise it shows the readable
  ''' list, resets and disables the model combo, and stores the checked list and mode. Cancel
  ''' changes nothing.
  ''' </summary>
  Private Sub SelectCrit()
    Using dlg As New frmMultiCrit
      dlg.IsOr = critOr

      ' show dialog and recover if critics are checked
      If dlg.ShowDialog(dvCrit, critArray) = DialogResult.OK Then
        If dlg.CountChecked = 0 Then
          tbCrit.Visible = False
          cbCrit.Visible = True
          cbCrit.SelectedIndex = 0
          Me.cbMod.Enabled = True
          tbCrit.Text = ""
          tt.SetToolTip(tbCrit, "")
          critArray.Clear()
        Else
          tbCrit.Visible = True
          cbCrit.Visible = False
          cbCrit.SelectedIndex = 0
          If CInt(cbMod.SelectedValue) <> 0 Then cbMod.SelectedIndex = 0
          Me.cbMod.Enabled = False
          tbCrit.Text = dlg.ReadableCritList
          tt.SetToolTip(tbCrit, tbCrit.Text)
          critArray = dlg.GetCritList()
          critOr = dlg.IsOr
        End If
        RaiseFilterChanged()
      End If
    End Using

  End Sub

  ''' <summary>
  ''' The -1 guard skips events raised while nothing is selected, for example during rebinding.
  ''' </summary>
  Private Sub cbFourn_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFourn.SelectedValueChanged
    If cbFourn.SelectedIndex <> -1 Then FillModel()

  End Sub

  Private Sub cbCat_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCat.SelectedValueChanged
    If cbCat.SelectedIndex <> -1 Then FillSCat()
  End Sub

  Private Sub cbSCat_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSCat.SelectedValueChanged
    If cbSCat.SelectedIndex <> -1 Then FillModel()
  End Sub

  Private Sub cbCrit_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCrit.SelectedValueChanged
    If cbCrit.SelectedIndex <> -1 Then FillModel()
  End Sub

  ''' <summary>
  ''' Every key press in the model combo raises the filter-changed event, whether or not the text
  ''' changes.
  ''' </summary>
  Private Sub cbMod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbMod.KeyDown
    RaiseFilterChanged()
  End Sub

  Private Sub tbObs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbObs.Validated
    FillModel()
  End Sub

  Private Sub btMoreCrit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMoreCrit.Click
    SelectCrit()
  End Sub

  ''' <summary>
  ''' Shapes every database fill: id 0 rows are excluded in every table so they cannot clash with
  ''' the placeholders, suppliers are limited to type Fournisseur, and models are limited to visible
  ''' ones when onlyVisibleMod is set.
  ''' </summary>
  Private Sub DSModFilter_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSModFilter.BeforeFill
    If onlyVisibleMod Then
      e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvModCrit.TableViewName, "visible=1"))
      e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvModCrit.TableViewName, "id<>0"))
    Else
      e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvModCrit.TableViewName, "id<>0"))
    End If
    e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvFourn.TableViewName, "type=" & DestType.Fournisseur))
    e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvFourn.TableViewName, "id<>0"))
    e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvCat.TableViewName, "id<>0"))
    e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvSCat.TableViewName, "id<>0"))
    e.Filter.Add(New C1.Data.FilterCondition(DSModFilter, dvCrit.TableViewName, "id<>0"))
  End Sub

#End Region

End Class
