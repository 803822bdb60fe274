' Searches supplier invoices and credit notes and lists them in a result grid, on top of the
' shared bill-search base form. The constructor maps column indexes, the summed columns and the
' state combo. The three-argument ShowDialog switches to a locked, auto-searching due-date mode
' that is recorded in _idMagEch, and PostInitializeDialog, FillGrid and GetTextReportHeader all
' check it. PreProcessSearch stores the shop selection, the BeforeFill handler narrows the query,
' and FillGrid copies the view rows into the grid.
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid.defs
Imports C1.Win.C1FlexGrid

Partial Public Class frmRechFA
    Inherits slBons.frmRechBon


    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid


        Me.typeBon = TypeBon.Facture
        Me.modeBon = ModeBon.Detail
        ' These indexes must agree with colDef and myColList: 2 is id, 1 is numero and 9 is isAty,
        ' so reordering the column list means updating them.
        Me.colId = 2
        Me.colNumBon = 1
        Me.colAtypique = 9
        fgAllowEdit = True

        ' colonnes à sommer
        Me.soldeColPlus = 6                                                 ' somme de la colonne montant 
        Me.soldeColMoins = 7                                                ' somme de la colonne montant 
        ' Column 6 is the invoice amount, column 7 the credit amount, and column 4, the date
        ' column, holds the totals label.
        Me.totalLabelCol = 4

        ' myColList is already filled here because VB runs field initializers before the rest of
        ' the constructor body.
        colList = myColList

        tbObs.Visible = False
        lblObs.Visible = False
        RequiredAccess = UserAccess.Read

        cbEtat.DisplayMember = "Value"
        cbEtat.ValueMember = "ID"
        ' The DataSource is bound after the member names are set, so the combo shows Value and
        ' returns ID; ID -1 ("<Tous>") disables the state filter.
        cbEtat.DataSource = listEtatFactureClient
    End Sub

    Public Overloads Function ShowDialog() As DialogResult
        SetIcon(My.Resources.Fact_Rech_16)
        dvFact.TableViewName = "RechFacture"
        Return MyBase.ShowDialog()
    End Function

    Private _idMagEch As Integer = -1
    ''' <summary>
    ''' Due-date mode for one shop: every selection and search control is locked and the search runs
    ''' automatically over a third of the month of dateEch.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idMagasin As Integer, ByVal dateEch As Date, ByVal periode As Integer) As DialogResult
        SetIcon(My.Resources.Fact_Rech_16)
        dvFact.TableViewName = "RechFactureEch"
        _idMagEch = idMagasin
        Me.AutoSearch = True
        elemSel.Enabled = False
        rbFournMag.Enabled = False
        btDelete.Visible = False
        ucDateSel.Enabled = False
        btSearch.Visible = False
        btSearch.Enabled = False
        chkAllMag.Visible = False

        ' periode 1 gives days 1 to 10, 2 gives days 11 to 20, and 3 gives day 21 to the month's
        ' last day. Any other value leaves the date selector as it is.
        Select Case periode
            Case 1
                ucDateSel.StartDate(FirstDayOfMonth(dateEch))
                ucDateSel.EndDate(FirstDayOfMonth(dateEch).AddDays(9))
            Case 2
                ucDateSel.StartDate(FirstDayOfMonth(dateEch).AddDays(10))
                ucDateSel.EndDate(FirstDayOfMonth(dateEch).AddDays(19))
            Case 3
                ucDateSel.StartDate(FirstDayOfMonth(dateEch).AddDays(20))
                ucDateSel.EndDate(LastDayOfMonth(dateEch))
        End Select
        ' The title is built after the Select so it shows the range that was just set, and
        ' GetTextReportHeader reuses it.
        Me.Text = String.Format("Liste des factures/avoirs qui ont une échéance entre le {0} et le {1}", ucDateSel.StartDateStr, ucDateSel.EndDateStr)

        Return MyBase.ShowDialog()
    End Function

    Public Enum colDef As Integer
        selection = 0
        numero
        id
        nomMagasin
        dateFact
        nomFourn
        totalFact
        totalAvoir
        withEch
        isAty
        isReglee
        isInt
        idFourn
        idMag
        type
        lastCol
    End Enum

    Protected Overrides Sub PostInitializeDialog()
        ' The shop from due-date mode is preselected before the base initialisation runs, so the
        ' first search uses it.
        If _idMagEch <> -1 Then
            elemSel.MonoSelectionId = _idMagEch
        End If
        MyBase.PostInitializeDialog()
    End Sub


    Private myColList As New List(Of cGridColDesc) From _
        {
        New cGridColDesc("Sel", cGridColDesc.gridColType.ColCheck, 4), _
        New cGridColDesc("Numéro", cGridColDesc.gridColType.ColText), _
        New cGridColDesc("idFA", cGridColDesc.gridColType.ColHidden, 1), _
        New cGridColDesc("Magasin", cGridColDesc.gridColType.ColText, 1), _
        New cGridColDesc("Date", cGridColDesc.gridColType.ColDate), _
        New cGridColDesc("Fournisseur", cGridColDesc.gridColType.ColText), _
        New cGridColDesc("Montant Fact.", cGridColDesc.gridColType.ColNumber2Dec, 2), _
        New cGridColDesc("Montant Avoir", cGridColDesc.gridColType.ColNumber2Dec, 2), _
        New cGridColDesc("Ech.", cGridColDesc.gridColType.ColBoolean), _
        New cGridColDesc("Atyp.", cGridColDesc.gridColType.ColBoolean), _
        New cGridColDesc("Réglée", cGridColDesc.gridColType.ColBoolean), _
        New cGridColDesc("Interne", cGridColDesc.gridColType.ColBoolean), _
            New cGridColDesc("idFourn", slCommun.cGridColDesc.gridColType.ColHidden, 1), _
            New cGridColDesc("idMag", slCommun.cGridColDesc.gridColType.ColHidden, 1), _
            New cGridColDesc("type", slCommun.cGridColDesc.gridColType.ColHidden, 1)
        }
    ''' <summary>
    ''' State values -1, 0 and 2; FillGrid treats any non-zero etat as settled.
    ''' </summary>
    Private listEtatFactureClient As ListItem() = {New ListItem("<Tous>", -1),
                                                   New ListItem("Non réglée", 0),
                                                   New ListItem("Réglée", 2)}
    ''' <summary>
    ''' Rempli la grille avec les résultats de la recherche
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim myQuery As String() = {dvFact.TableViewName}
        Dim a As Integer
        Dim gridRow As Row

        ' FillGrid reloads the dataset from the view named in TableViewName, which ShowDialog set,
        ' and returns the number of rows found, or 0 when there are none.
        BeginDatabaseSearch()
        DSRechFA.Clear()
        DSRechFA.Fill(myQuery)

        If dvFact.Count = 0 Then
            EndDatabaseSearch()
            Return 0
        Else

            EndDatabaseSearch()

            ' gestion des colonnes visibles
            If _idMagEch <> -1 Then
                ' In due-date mode the Ech column is hidden and the Interne column is shown;
                ' otherwise Interne is hidden.
                fgResult.Cols(colDef.withEch).Visible = False
                fgResult.Cols(colDef.isInt).Visible = True
            Else
                fgResult.Cols(colDef.isInt).Visible = False
            End If

            ' remplissage de la grille
            For a = 0 To dvFact.Count - 1
                ' With VB's "/" the integer division gives a fraction, so four rows step the bar
                ' through 0, 0.25, 0.5 and 0.75.
                StepProgressBar(a / dvFact.Count)
                Dim myFa As C1.Data.C1DataRow = dvFact.Item(a)
                gridRow = fgResult.Rows.Add()
                gridRow.Item(colDef.selection) = False
                gridRow(colDef.id) = myFa.Item("id")
                gridRow(colDef.numero) = myFa.Item("numero")
                gridRow(colDef.dateFact) = myFa.Item("dateFacture")
                gridRow(colDef.nomFourn) = myFa.Item("nomFourn")
                ' type est un champ masqué
                gridRow(colDef.type) = myFa.Item("type")
                gridRow(colDef.isReglee) = (CInt(myFa.Item("etat")) <> 0)
                gridRow(colDef.isAty) = (CDbl(myFa.Item("totAtypique")) <> 0)

                ' The type decides which amount column gets the value. The other column stays
                ' empty, which WriteDeleteLog relies on.
                Select Case CType(gridRow(colDef.type), TypeFact)
                    Case TypeFact.Facture
                        gridRow(colDef.totalFact) = myFa.Item("montant")
                        gridRow(colDef.isInt) = False

                    Case TypeFact.Avoir
                        gridRow(colDef.totalAvoir) = myFa.Item("montant")
                        gridRow(colDef.isInt) = False
                End Select
                gridRow(colDef.withEch) = myFa.Item("echeance")
                gridRow(colDef.idFourn) = myFa.Item("idFourn")
                gridRow(colDef.idMag) = myFa.Item("idMag")
                gridRow(colDef.nomMagasin) = myFa.Item("nomMag")
            Next

            Return dvFact.Count
        End If
    End Function

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Using frmD As New FrmDetailFa
            ' The detail form gets the hidden id of the row and opens without automatic printing.
            If frmD.ShowDialog(gridRow(colDef.id), slBaseGrid.defs.AutoPrintMode.ModeNothing) = Windows.Forms.DialogResult.OK Then
                ' la modif a entraîné un effacement -> on relance la recherche
                ProcessStartSearch()
            End If
        End Using
    End Sub

    Protected Overrides Sub WriteDeleteLog(ByVal row As Integer)
        Dim rowData = fgResult.Rows(row)
        Dim totalAmount As Double
        ' FillGrid fills only one amount column per row, so an empty credit amount means the row
        ' is an invoice and the invoice amount is logged.
        If rowData(colDef.totalAvoir) Is Nothing Then
            totalAmount = rowData(colDef.totalFact)
        Else
            totalAmount = rowData(colDef.totalAvoir)
        End If
        ' The log entry uses the current shop, a text built from type, number, date and supplier
        ' name, the amount, and the row's id.
        LogOperation(gMagSelector.SelectedElemId, _
                     String.Format("Effacement {0} N°{1} du {2:dd/MM/yy} ({3})", _
                                        TypeBonText(rowData(colDef.type)), _
                                        rowData(colDef.numero), _
                                        rowData(colDef.dateFact), _
                                        rowData(colDef.nomFourn)), _
                     totalAmount, _
                     0, _
                     TypeOperation.Effacement, _
                     rowData(colDef.id))
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        ' In due-date mode the report header is the window title with its date range.
        If _idMagEch <> -1 Then
            Return Me.Text
        Else
            Return "Liste des factures et avoirs"
        End If
    End Function

    Protected Overrides Function InitDetailForm() As slBons.frmDetailBon
        Return New FrmDetailFa
    End Function

    Private Sub DSRechFA_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSRechFA.BeforeFill
        ' idDest -1 means no supplier restriction.
        If idDest <> -1 Then
            ' filtre fournisseur unique (depuis frmFourn)
            e.Filter.Add(New C1.Data.FilterCondition(DSRechFA, dvFact.TableViewName, "[idFourn]=" & idDest))
        End If

        ' Once the idMag check passes, the filter value is the selector's current shop id.
        If idMag <> -1 Then e.Filter.Add(New C1.Data.FilterCondition(DSRechFA, dvFact.TableViewName, "idmag=" & gMagSelector.SelectedElemId))
        ' Only a concrete state (0 or 2) adds a filter; "<Tous>" returns -1 and adds none.
        If CInt(cbEtat.SelectedValue) <> -1 Then e.Filter.Add(New C1.Data.FilterCondition(DSRechFA, dvFact.TableViewName, "etat = " & CInt(cbEtat.SelectedValue)))

        ' on masque les autres avoirs (type 3 )
        e.Filter.Add(New C1.Data.FilterCondition(DSRechFA, dvFact.TableViewName, String.Format("type={0:d} or type={1:d}", TypeFact.Avoir, TypeFact.Facture)))

    End Sub

    ''' <summary>
    ''' The delete button follows the enabled state of the base action buttons.
    ''' </summary>
    Protected Overloads Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        btDelete.Enabled = enable
    End Sub

    Protected Overloads Overrides Function PreProcessSearch() As Boolean
        ' The shop selection is stored before the base search runs, and the shop name column is
        ' shown only when all shops are searched.
        elemSel.StoreMonoSelection()
        fgResult.Cols(colDef.nomMagasin).Visible = chkAllMag.Checked
        Return MyBase.PreProcessSearch()
    End Function

End Class
