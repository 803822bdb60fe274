' Base report form: the kind of breakdown chosen in cbEtat decides which supplier, category,
' subcategory or bounds controls are shown, and those choices are checked before a search and
' folded into the report header. ShowDialog loads the supplier and category lists and adds a blank
' "no filter" row to each. Every filter change calls EnableActionButtons(False), so results must
' be regenerated before they can be used again. PreProcessSearch sets enableGraph, which
' EnableActionButtons later reads. DisplayGraph charts the first rows of fgResult, and subclasses
' can override hooks to add tooltip data and a second series.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmRepartBase

#Region "Variables"
    ''' <summary>
    ''' When True, GetTextReportHeader leaves out the period line; nothing in this class sets it.
    ''' </summary>
    Protected compareMode As Boolean = False
    ''' <summary>
    ''' Caps how many result rows are charted: with 40 data rows only the first 15 are plotted, and
    ''' with 8 rows all 8 are.
    ''' </summary>
    Private maxLines As Integer = 15
    ''' <summary>
    ''' True while every criterion is selected. btChangeCrit_Click passes this field ByRef to
    ''' SelectMultiCrit, and when it is False the header includes lblCrit's text.
    ''' </summary>
    Protected allCrit As Boolean = True
    ''' <summary>
    ''' Index of the fgResult column whose values become the chart's Y values; it is not assigned
    ''' here, so it must be set before DisplayGraph runs.
    ''' </summary>
    Protected colGraph As Integer
    ''' <summary>
    ''' Set by PreProcessSearch and combined with the enable flag in EnableActionButtons, so the
    ''' graph button lights up only when the last search allowed charting.
    ''' </summary>
    Protected enableGraph As Boolean
    ''' <summary>
    ''' cbEtat.SelectedValue is cast straight to this enum, so each combo item's ID must equal the
    ''' ordinal of its member, from fourn = 0 to remise = 23.
    ''' </summary>
    Protected Enum typeEtat
        fourn
        groupe
        categ
        prixAchat
        prixVente
        sCat
        coul
        taille
        modelFourn
        modelCat
        boutiqueFourn
        boutiqueCat
        vendeur
        heure
        jour
        mois
        commandeFourn
        commandeCat
        commandeCoul
        boutique
        critere
        panier
        client
        remise
    End Enum
#End Region

#Region "Initialization"
    Sub New()
        MyBase.New()

        InitializeComponent()

        ' Items later bound to cbEtat must expose "Value" and "ID" properties for the display and
        ' value members to resolve.
        rankCol = 0
        Me.cbEtat.DisplayMember = "Value"
        Me.cbEtat.ValueMember = "ID"

    End Sub

    ''' <summary>
    ''' Hides the base ShowDialog so the dataset is filled and the combos are bound before the form
    ''' appears. DSRepart_BeforeFill excludes id 0 rows, so each blank row added here is the only id
    ''' 0 entry and stands for "no filter".
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult

        DSRepart.Fill()

        ' Add blank row for Category list
        Dim categRow As C1.Data.C1DataRow = dvCat.AddNew()
        categRow("id") = 0
        categRow("nom") = " "
        categRow("idTva") = 1
        ' EndEdit commits the new row to the view before the view is used as the combo's data
        ' source.
        categRow.EndEdit()
        cbCategorie.DataSource = dvCat
        cbCategorie.DisplayMember = "nom"
        cbCategorie.ValueMember = "id"

        ' Add blank row for Fournisseurs list
        Dim fournRow As C1.Data.C1DataRow = dvFourn.AddNew()
        fournRow("id") = 0
        fournRow("raison_sociale") = " "
        fournRow("type") = 1
        fournRow.EndEdit()
        cbFourn.DataSource = dvFourn
        cbFourn.DisplayMember = "raison_sociale"
        cbFourn.ValueMember = "id"

        ' The graph button stays off until a search succeeds. The subcategory combo stays off
        ' until a category is picked.
        Me.btGraph.Enabled = False
        Me.cbScat.Enabled = False

        Return MyBase.ShowDialog()

    End Function

    ''' <summary>
    ''' A category value of 0 (the blank row) empties and disables the subcategory combo. Any other
    ''' value reloads it from the database. The UNION adds an id 0 row with an empty name, which
    ''' GetTextReportHeader treats as "no subcategory".
    ''' </summary>
    Private Sub RefreshSCat()
        If CInt(cbCategorie.SelectedValue) = 0 Then
            cbScat.DataSource = Nothing
            cbScat.Items.Clear()
            cbScat.Enabled = False
        Else
            ' The selected value goes through CInt before CStr, so only an integer's text is
            ' placed in the SQL string.
            SqlUtils.FillComboBox(cbScat, "SELECT id, nom FROM SousCategorie WHERE (idCat = " & CStr(CInt(cbCategorie.SelectedValue)) & ") UNION SELECT 0 , '' ORDER BY nom ")
            cbScat.Enabled = True
        End If
    End Sub

#End Region

#Region "Preparation Rapport"
    ''' <summary>
    ''' The graph button needs both the requested state and enableGraph; EnableActionButtons(True)
    ''' after a search that cleared enableGraph still leaves it disabled.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        Me.btGraph.Enabled = enable AndAlso enableGraph
        MyBase.EnableActionButtons(enable)
    End Sub

    ''' <summary>
    ''' Runs on each cbEtat change. It sets which filter controls are visible for the selected
    ''' breakdown, then disables the action buttons so results from a different breakdown cannot be
    ''' printed or charted.
    ''' </summary>
    Protected Overridable Sub SelectedStateChange()

        ' The element selector is editable only on a central station.
        elemSel.Enabled = slBase.defs.MyPoste.IsCentral

        ' All 24 enum members appear in one of the cases below, so every valid value sets the full
        ' group of visibility flags.
        Select Case CType(cbEtat.SelectedValue, typeEtat)
            ' Breakdowns filtered by supplier, and only where the supplier may be shown; otherwise
            ' no filter is visible.
            Case typeEtat.categ, typeEtat.modelFourn, typeEtat.commandeFourn
                btBornes.Visible = False
                cbFourn.Visible = slCommun.Utils.CanShowFourn
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False

                lblFiltrage.Visible = slCommun.Utils.CanShowFourn

                lblFiltrage.Text = My.Resources.Resources.LblFournisseur
                cbFourn.Select()

            ' Breakdowns filtered by category and, optionally, subcategory.
            Case typeEtat.commandeCat, typeEtat.fourn, typeEtat.groupe, typeEtat.coul, typeEtat.taille, typeEtat.modelCat, typeEtat.commandeCoul
                btBornes.Visible = False
                cbFourn.Visible = False
                cbCategorie.Visible = True

                cbScat.Visible = True
                lblSCat.Visible = True
                lblFiltrage.Visible = True
                lblFiltrage.Text = My.Resources.Resources.LblCategorie
                cbCategorie.Select()

            ' Breakdowns filtered by category only; PreProcessSearch requires a category for
            ' these.
            Case typeEtat.boutiqueCat, typeEtat.sCat
                btBornes.Visible = False
                cbFourn.Visible = False
                cbCategorie.Visible = True

                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = True
                lblFiltrage.Text = My.Resources.Resources.LblCategorie
                cbCategorie.Select()

            Case typeEtat.boutiqueFourn
                btBornes.Visible = False
                cbFourn.Visible = slCommun.Utils.CanShowFourn
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False

                lblFiltrage.Visible = slCommun.Utils.CanShowFourn

                lblFiltrage.Text = My.Resources.Resources.LblFournisseur
                cbFourn.Select()

            ' Range-based breakdowns have no list filter; btBornes opens the range dialog that
            ' btBornes_Click picks for the state.
            Case typeEtat.prixAchat, typeEtat.prixVente
                btBornes.Visible = True
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False

            Case typeEtat.remise
                btBornes.Visible = True
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False

            Case typeEtat.panier
                btBornes.Visible = True
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False
                ' This warning appears each time this breakdown is selected, before any search.
                SyvozaMessage.Show(My.Resources.Resources.CetteRépartitionUtiliseLesCaissesEtNonLesStatistiques, My.Resources.Resources.OnNePrendEnCompteQueLesVentesNonAnnuléesQuiNeSontPasDesAcomptesEtQuiNeContiennentPasDeRetour, My.Resources.Resources.Attention)

            Case typeEtat.boutique
                btBornes.Visible = False
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False

            Case typeEtat.jour, typeEtat.vendeur, typeEtat.mois
                btBornes.Visible = False
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False

            Case typeEtat.heure
                btBornes.Visible = True
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False

            Case typeEtat.critere
                btBornes.Visible = False
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False

            Case typeEtat.client
                btBornes.Visible = False
                cbFourn.Visible = False
                cbCategorie.Visible = False
                cbScat.Visible = False
                lblSCat.Visible = False
                lblFiltrage.Visible = False

        End Select
        ' Done after the Select so that any state, including one with no visible filter,
        ' invalidates the current results.
        EnableActionButtons(False)
    End Sub

    ''' <summary>
    ''' Writes the part of cbEtat's text before "/" into grid cell (1,1) as the heading of column 1,
    ''' and resets enableGraph to True. It then applies per-breakdown rules and returns False when a
    ''' required filter is still on its blank id 0 row.
    ''' </summary>
    Protected Overrides Function PreProcessSearch() As Boolean
        Dim ret As Boolean = True
        fgResult(1, 1) = cTools.SubstringBefore(cbEtat.Text, "/")
        fgResult.Cols(1).Visible = True
        enableGraph = True

        Select Case CType(cbEtat.SelectedValue, typeEtat)
            ' For supplier and group breakdowns, column 1 and the chart are hidden unless
            ' suppliers may be shown.
            Case typeEtat.fourn, typeEtat.groupe
                fgResult.Cols(1).Visible = slCommun.Utils.CanShowFourn
                enableGraph = slCommun.Utils.CanShowFourn
            ' These breakdowns need a real category, because the blank row carries id 0.
            Case typeEtat.boutiqueCat, typeEtat.sCat, typeEtat.taille
                If CType(cbCategorie.SelectedValue, Integer) = 0 Then
                    SyvozaMessage.Show(My.Resources.Resources.ErrorVousDevezSelectionnerUneCategorie, My.Resources.Resources.TitleRepartition, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
                    ret = False
                End If
            Case typeEtat.boutiqueFourn
                If CType(cbFourn.SelectedValue, Integer) = 0 Then
                    SyvozaMessage.Show(My.Resources.Resources.ErrorVousDevezSelectionnerUnFournisseur, My.Resources.Resources.TitleRepartition, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
                    ret = False
                End If
        End Select

        Return ret
    End Function

    Protected Overridable Sub DisplayGraph()
        Dim label1 As String = ""
        Dim label2 As String = ""
        Dim row As C1.Win.C1FlexGrid.Row
        ' dataRows = 0 gives max = 0, so the arrays are empty, the loop is skipped and the chart
        ' opens with no points.
        Dim max As Integer = Math.Min(maxLines, dataRows)
        Dim xp1(max - 1) As String
        Dim yp1(max - 1) As Double
        Dim xp2(max - 1) As String
        Dim y1p(max - 1) As String
        Dim y2p(max - 1) As String
        Dim yp2(max - 1) As Double

        ' Get graph values
        For i As Integer = 0 To max - 1
            ' Offsets by firstDataRow to skip header rows; column 1 supplies the X labels.
            row = fgResult.Rows(i + firstDataRow)
            xp1(i) = CStr(row(1))
            yp1(i) = CDbl(row(colGraph))
        Next

        Using graphForm As New frmGraph
            ' Integer columns are labelled as quantities and all other types as amounts.
            If fgResult.Cols(colGraph).DataType Is GetType(Int32) Then
                graphForm.SetData(xp1, yp1, "g", 0)
                graphForm.SetAxesText(cTools.SubstringBefore(cbEtat.Text, "/"), My.Resources.Resources.TxtQuantites)
            Else
                graphForm.SetData(xp1, yp1, "c", 0)
                graphForm.SetAxesText(cTools.SubstringBefore(cbEtat.Text, "/"), My.Resources.Resources.TxtMontants)
            End If

            ' In this class the hook returns False, so no hidden tooltip data is added unless a
            ' subclass overrides it. The arguments bind by position, so xp2 and y1p fill the
            ' parameters named y1p and y2p.
            If GetToolTipData(label1, xp2, label2, y1p, max) Then
                graphForm.AddHiddenData(label1, xp2, label2, y1p)
            End If

            ' legend has two slots (indices 0 and 1). It is passed ByVal, but an override can
            ' still fill its elements, since arrays are reference types.
            Dim legend(1) As String
            If GetOtherData(y2p, yp2, max, legend) Then
                graphForm.SetData(y2p, yp2, 1)
                graphForm.SetLegendText(legend)
                graphForm.ShowLegend()
            End If

            graphForm.RotateAxisX()
            graphForm.SetTitle(GetTextReportHeader())
            graphForm.SetGrid(fgResult)
            graphForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Overridable hook. An override fills both labels and the two arrays for the first max rows
    ''' and returns True to attach them to the chart.
    ''' </summary>
    Protected Overridable Function GetToolTipData(ByRef label1 As String, ByRef y1p() As String, ByRef label2 As String, ByRef y2p() As String, ByVal max As Integer) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Overridable hook for a second series plotted as series 1. It returns True only when the
    ''' arrays and the legend have been filled.
    ''' </summary>
    Protected Overridable Function GetOtherData(ByRef xp2() As String, ByRef yp2() As Double, ByVal max As Integer, ByVal legend() As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Builds the header from the subclass prefix, the breakdown text, then optional lines for the
    ''' period, store selector, criteria, category, subcategory and supplier, and finally the
    ''' subclass suffix.
    ''' </summary>
    Protected Overrides Function GetTextReportHeader() As String
        Dim title As String = GetStartTitle()

        title = title & cbEtat.Text & "."
        If ucDRPeriode.Enabled AndAlso Not compareMode Then
            title = title & vbNewLine & String.Format(My.Resources.Resources.TxtFormatDu0Au1, ucDRPeriode.StartDateStr(), ucDRPeriode.EndDateStr())
        End If

        If elemSel.Visible Then
            title = title & vbNewLine & slCommun.defs.gMagSelector.Title
        End If

        If Not allCrit Then
            title = title & vbNewLine & lblCrit.Text
        End If

        ' A subcategory line is added only inside this branch, so it never appears without its
        ' category line. And evaluates both sides, so the CInt runs even when the combo is hidden.
        If cbCategorie.Visible And CInt(cbCategorie.SelectedValue) <> 0 Then
            title = title & vbNewLine & String.Format(My.Resources.Resources.TxtCategorie0, cbCategorie.Text)
            If CInt(cbScat.SelectedValue) <> 0 Then
                title = title & vbNewLine & String.Format(My.Resources.Resources.TxtSousCategorie0, cbScat.Text)
            End If
        End If

        If cbFourn.Visible And CInt(cbFourn.SelectedValue) <> 0 Then
            title = title & vbNewLine & String.Format(My.Resources.Resources.TxtFournisseur0, cbFourn.Text)
        End If

        title += GetEndTitle()

        Return title
    End Function

    Protected Overridable Function GetStartTitle() As String
        Return ""
    End Function

    Protected Overridable Function GetEndTitle() As String
        Return ""
    End Function
#End Region

#Region "Criteres Multi-critere"
    ''' <summary>
    ''' Opens the criteria list dialog. On Cancel it returns False and leaves every ByRef argument
    ''' untouched. Count -1 means all criteria, 1 means a single one, and any other count is treated
    ''' as a partial multi-selection.
    ''' </summary>
    Public Function SelectMultiCrit(ByRef multiCrit As Boolean, ByRef allCrit As Boolean, Optional ByRef title As String = Nothing) As Boolean
        Dim res As Boolean = False

        ' A Static local in an instance method keeps its value for the life of this form, so
        ' reopening the dialog restores the previous selection.
        Static critList As New List(Of Integer)()
        Using dlg As New frmMultiCritList()
            dlg.ResultList = critList

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                res = False
                Return res
            End If

            Select Case dlg.Count
                Case -1 ' Tous les critères sélectionnés
                    multiCrit = True
                    allCrit = True
                Case 1 ' un seul critère sélectionné
                    multiCrit = False
                    allCrit = False
                Case Else
                    multiCrit = True
                    allCrit = False
            End Select
            title = dlg.GetCritTitle
            critList = dlg.ResultList
        End Using
        res = True

        Return res
    End Function
#End Region

#Region "Events"
    Private Sub cbEtat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEtat.SelectedIndexChanged
        SelectedStateChange()
    End Sub

    ''' <summary>
    ''' The allCrit field is passed ByRef, so the dialog's answer updates header state directly;
    ''' multiCrit is not used afterwards.
    ''' </summary>
    Private Sub btChangeCrit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeCrit.Click
        Dim title As String = Nothing
        Dim multiCrit As Boolean
        If SelectMultiCrit(multiCrit, allCrit, title) Then
            ' Refresh title
            Me.lblCrit.Text = title
            Me.tTip.SetToolTip(Me.lblCrit, title)
            EnableActionButtons(False)
        End If
    End Sub

    Private Sub cbFourn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFourn.SelectedIndexChanged
        EnableActionButtons(False)
    End Sub

    Private Sub cbCategorie_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCategorie.SelectedIndexChanged
        ' During ShowDialog, binding cbCategorie fires this event while the form is still hidden;
        ' the guard skips the subcategory query until the form is shown.
        If Me.Visible Then
            EnableActionButtons(False)
            RefreshSCat()
        End If
    End Sub

    Private Sub ucDRPeriode_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucDRPeriode.ValueChanged
        EnableActionButtons(False)
    End Sub

    Private Sub btGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGraph.Click
        DisplayGraph()
    End Sub

    Private Sub frmCAEvolution_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F6 is a shortcut for the graph button and follows the same enabled and visible state.
        If e.KeyCode = Keys.F6 AndAlso btGraph.Enabled AndAlso btGraph.Visible Then
            DisplayGraph()
        End If
    End Sub

    ''' <summary>
    ''' heure opens frmRepartBornesHoraires and remise opens frmRepartBornesRemises. The other
    ''' states that show btBornes (prixAchat, prixVente, panier) share frmRepartBornes.
    ''' </summary>
    Private Sub btBornes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btBornes.Click
        Dim state As typeEtat = CType(cbEtat.SelectedValue, typeEtat)
        If state = typeEtat.heure Then
            Using bornesForm As New frmRepartBornesHoraires
                bornesForm.ShowDialog()
            End Using
        ElseIf state = typeEtat.remise Then
            Using bornesForm As New frmRepartBornesRemises
                bornesForm.ShowDialog()
            End Using
        Else
            Using bornesForm As New frmRepartBornes
                bornesForm.ShowDialog()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Keeps only suppliers with type 1 and drops id 0 rows from both lists, leaving room for the
    ''' blank rows ShowDialog adds. The blank supplier row also uses type 1, so it fits the same
    ''' filter.
    ''' </summary>
    Private Sub DSRepart_BeforeFill(ByVal sender As System.Object, ByVal e As C1.Data.FillEventArgs) Handles DSRepart.BeforeFill
        e.Filter.Add(New C1.Data.FilterCondition(DSRepart, Me.dvFourn.TableViewName, "type=" & CStr(1)))
        e.Filter.Add(New C1.Data.FilterCondition(DSRepart, Me.dvFourn.TableViewName, "id<>0"))
        e.Filter.Add(New C1.Data.FilterCondition(DSRepart, Me.dvCat.TableViewName, "id<>0"))
    End Sub
#End Region

End Class
