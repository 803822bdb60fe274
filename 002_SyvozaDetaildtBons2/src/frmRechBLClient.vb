' Searches and lists client delivery and return notes for the current depot, building on the
' shared client-note search form by setting its column list and balance columns in the
' constructor. DSRechBLClient_BeforeFill turns the screen criteria into filters. FillGrid loads
' the data, can narrow it by lot number, writes one grid row per note and adds each note's sender
' purchase total into totalPAExp. ComputeTotal and ChangeGrouping turn those totals into margin
' ratios, so they use the totalPAExp left by the last FillGrid. From the grid, a row opens in a
' detail form, and MergeBL checks the ticked notes and then merges them into one that the user
' chooses.
Imports Syvoza.slBase.defs
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports Syvoza.slBons
Imports Syvoza.slBase
Imports Syvoza.slBons.EBons

Public Class frmRechBLClient
    Inherits frmRechBonClient

    ''' <summary>
    ''' The members' order gives the grid column indexes, so it must match myColList entry for
    ''' entry: 15 columns, with lastCol equal to that count.
    ''' </summary>
    Enum colDef
        sel
        nomClient
        numero
        id
        PAExp
        dateLivr
        qte
        MntLivr
        MntRetour
        marge
        isFact
        type
        idClient
        remise
        idCom
        lastCol
    End Enum

    ''' <summary>
    ''' Field initializers run right after MyBase.New, so myColList is already built when it is
    ''' passed to the base. The balance adds the delivery amount column and subtracts the return
    ''' amount column, and the total label sits in the date column.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.typeBon = TypeBon.BL_Client
        fgAllowEdit = True
        totalLabelCol = colDef.dateLivr
        soldeColPlus = colDef.MntLivr
        soldeColMoins = colDef.MntRetour
        colIsFact = colDef.isFact
        ColList = myColList
    End Sub

    ''' <summary>
    ''' Hides the margin panel from users who may not see purchase prices, and shows the lot search
    ''' only under the Dorsatec setting.
    ''' </summary>
    Shadows Function ShowDialog() As DialogResult
        SetIcon(My.Resources.BL_Rech_16)
        If CanViewPA() = False Then
            pnlCA.Visible = False
        End If
        If Not gDBConfigMgr.IsDorsatec Then
            lblLot.Visible = False
            tbLot.Visible = False
        End If
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Column descriptors in colDef order; the first one is the checkbox column that MergeBL reads
    ''' as column 0.
    ''' </summary>
    Dim myColList As New List(Of cGridColDesc) From {New cGridColDesc("Sel", cGridColDesc.gridColType.CheckBox, 4), _
                                                      New cGridColDesc("Client"), _
                                                      New cGridColDesc("Numéro"), _
                                                      New cGridColDesc("idBL", cGridColDesc.gridColType.Integer, 1), _
                                                      New cGridColDesc("PAExp", cGridColDesc.gridColType.Decimal, 3), _
                                                      New cGridColDesc("Date", cGridColDesc.gridColType.DateTime), _
                                                      New cGridColDesc("Qte", cGridColDesc.gridColType.Quantity, 2), _
                                                      New cGridColDesc("Mt. B.L.", cGridColDesc.gridColType.Decimal, 2), _
                                                      New cGridColDesc("Mt. B.R.", cGridColDesc.gridColType.Decimal, 2), _
                                                      New cGridColDesc("Marge", cGridColDesc.gridColType.Percent), _
                                                      New cGridColDesc("Fact.", cGridColDesc.gridColType.Bool), _
                                                      New cGridColDesc("type", cGridColDesc.gridColType.Integer, 1), _
                                                      New cGridColDesc("idClient", cGridColDesc.gridColType.Integer, 1), _
                                                      New cGridColDesc("remise", cGridColDesc.gridColType.Percent, 1), _
                                                      New cGridColDesc("idCom", cGridColDesc.gridColType.Integer, 1)}

    ''' <summary>
    ''' Signed sum of sender purchase totals: deliveries add and returns subtract. FillGrid resets
    ''' it, and ComputeTotal uses it as the margin divisor.
    ''' </summary>
    Protected totalPAExp As Double

    ''' <summary>
    ''' When set to one note type, the other type's amount column is hidden and BeforeFill filters
    ''' on that type.
    ''' </summary>
    Protected typeBL As TypeBonLivraison = TypeBonLivraison.Inconnu

    ''' <summary>
    ''' The margin column follows the purchase-price right, and a single-type search hides the
    ''' amount column that stays empty.
    ''' </summary>
    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        fgResult.Cols(colDef.marge).Visible = CanViewPA
        Select Case typeBL
            Case TypeBonLivraison.LivraisonClient
                fgResult.Cols(colDef.MntRetour).Visible = False
            Case TypeBonLivraison.RetourClient
                fgResult.Cols(colDef.MntLivr).Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Returns the number of matching notes when a lot search is active, otherwise the number of
    ''' loaded rows, which may differ from the rows shown.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        totalPAExp = 0
        BeginDatabaseSearch()
        DSRechBLClient.Clear()
        DSRechBLClient.Fill()
        EndDatabaseSearch()

        Dim i As Integer
        Dim row As C1.Data.C1DataRow
        Dim gridRow As C1.Win.C1FlexGrid.Row
        Dim tBL As TypeBonLivraison

        Dim pa As Double

        Dim rowCount = dvLivrClient.Count

        Dim userInputResult As List(Of Integer) = New List(Of Integer)
        ' The lot search needs the Dorsatec setting, at least one loaded row and some lot text;
        ' otherwise every loaded row is shown.
        If gDBConfigMgr.IsDorsatec AndAlso rowCount <> 0 AndAlso Not String.IsNullOrEmpty(tbLot.Text) Then
            ' Recherche supplémentaire sur les numeros de lot
            Using dc = New Syvoza.slBons.dcBonsDataContext(gDBConfigMgr.cxString)
                ' The ids of the loaded notes limit the lot query to notes that already passed the
                ' other filters.
                Dim listLivr = New List(Of Integer)
                For i = 0 To rowCount - 1
                    listLivr.Add(dvLivrClient(i)("id"))
                Next

                ' Finds lines whose lot starts with the typed text and keeps each note id once.
                ' Example: notes 10 and 11 are loaded, a line of note 10 has lot "AB12", the text
                ' is "AB", and the result is {10}.
                userInputResult = dc.LigneLivrs _
                    .Where(Function(ll) ll.lot.StartsWith(tbLot.Text) And listLivr.Contains(ll.idLivr)) _
                    .Select(Function(ll) ll.idLivr).Distinct().ToList()
            End Using
        End If
        ' The invoiced column only makes sense when invoiced notes were included by the filter.
        fgResult.Cols(colDef.isFact).Visible = chkAvecFact.Checked

        For i = 0 To rowCount - 1

            ' rowCount is at least 1 inside the loop, so the fraction never divides by zero.
            StepProgressBar(i / rowCount)
            row = dvLivrClient.Item(i)
            ' Uses the same test as the lot query: without the setting or lot text, every row is
            ' kept.
            If Not gDBConfigMgr.IsDorsatec OrElse
                    String.IsNullOrEmpty(tbLot.Text) OrElse
                    userInputResult.Contains(row("id")) Then
                gridRow = fgResult.Rows.Add()
                gridRow(colDef.sel) = False
                gridRow(colDef.id) = row("id")
                gridRow(colDef.numero) = row("numero")
                gridRow(colDef.dateLivr) = row("dateLivr")
                gridRow(colDef.nomClient) = row("nomClient")
                gridRow(colDef.type) = row("type")

                pa = CDbl(row("totalPAExpediteur"))
                ' Margin is the sale total divided by the sender purchase total, and 0 when the
                ' purchase total is 0. Example: totalPA 150 and pa 100 give 1.5.
                gridRow(colDef.marge) = CMoney(If(pa = 0, 0, CMoney(CDbl(row("totalPA")) / pa)))
                ' The note type chooses the amount column and the sign: returns put negative
                ' quantity and purchase values in the grid and subtract from totalPAExp.
                tBL = CInt(row("type"))
                Select Case tBL
                    Case TypeBonLivraison.LivraisonClient
                        gridRow(colDef.MntLivr) = row("totalPA")
                        gridRow(colDef.qte) = row("qte")
                        gridRow(colDef.PAExp) = pa
                        totalPAExp += pa
                    Case TypeBonLivraison.RetourClient
                        gridRow(colDef.MntRetour) = row("totalPA")
                        gridRow(colDef.qte) = -CDec(row("qte"))
                        gridRow(colDef.PAExp) = -pa
                        totalPAExp -= pa
                    Case Else
                        ' Any other type stops the whole fill with an exception.
                        Throw New cTools.SyvozaException(String.Format("Type de bon {0} ({1}) invalide", tBL, CInt(tBL)))
                End Select

                ' A note counts as invoiced when it has an invoice id.
                gridRow(colDef.isFact) = If(row("idFact") IsNot DBNull.Value, True, False)
                gridRow(colDef.remise) = row("remise")
                gridRow(colDef.idCom) = row("idCom")
                gridRow(colDef.idClient) = row("idClient")
            End If
        Next

        If gDBConfigMgr.IsDorsatec AndAlso Not String.IsNullOrEmpty(tbLot.Text) Then
            Return userInputResult.Count
        End If

        Return rowCount
    End Function

    ''' <summary>
    ''' The total-row margin is the balance divided by totalPAExp, and the gain is their difference.
    ''' Example: a balance of 300 and a totalPAExp of 200 give a margin of 1.5 and a gain of 300 −
    ''' 200 = 100.
    ''' </summary>
    Protected Overrides Sub ComputeTotal()
        MyBase.ComputeTotal()
        fgResult(totalRow, colDef.marge) = If(totalPAExp = 0, 0, CMoney(CDbl(lblSolde.Value) / totalPAExp))
        If CanViewPA() Then
            lblGain.Text = String.Format("Gain: {0:C} ", CDbl(lblSolde.Value) - totalPAExp)
        End If
    End Sub

    ''' <summary>
    ''' Group header rows in tree mode open nothing, and invoiced notes open read-only. An OK result
    ''' reruns the search so that the grid shows the changes.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        If isTreeMode AndAlso gridRow.IsNode Then
            Exit Sub
        End If
        Using f = New frmDetailBLClient()
            If gridRow(colDef.isFact) Then
                f.SetReadOnlyMode()
            End If
            If f.ShowDialog(gridRow(colDef.id), slBaseGrid.defs.AutoPrintMode.[Nothing]) = DialogResult.OK Then
                ProcessStartSearch()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' FillGrid fills only one of the two amount columns, so the logged amount comes from the
    ''' return column when the delivery cell is empty. The logged quantity keeps its grid sign,
    ''' which is negative for returns.
    ''' </summary>
    Protected Overrides Sub WriteDeleteLog(row As Integer)
        Dim gridRow = fgResult.Rows(row)
        Dim total As Double
        If gridRow(colDef.MntLivr) Is Nothing Then
            total = CDbl(gridRow(colDef.MntRetour))
        Else
            total = CDbl(gridRow(colDef.MntLivr))
        End If
        slCommun.Utils.LogOperation(gIdDepot, _
                      String.Format("Effacement {0} N°{1} du {2:dd/MM/yy} ({3})", _
                      CV.TypeBonText(CType(CInt(gridRow(colDef.type)), TypeBonLivraison)), _
                      gridRow(colDef.numero), _
                      gridRow(colDef.dateLivr), _
                      gridRow(colDef.nomClient)), _
                      total, _
                      CDec(gridRow(colDef.qte)), _
                      TypeOperation.DeleteBonLivr, _
                      CInt(gridRow(colDef.id)), _
                      deleteStock, deleteStock)
    End Sub

    ''' <summary>
    ''' After the base regroups, each group node's margin is recomputed from the node's own amounts
    ''' as (delivery − return) / PAExp, and 0 when PAExp is 0.
    ''' </summary>
    Protected Overrides Sub ChangeGrouping()
        MyBase.ChangeGrouping()
        If chkGroup.Checked Then
            For i = firstDataRow To lastDataRow
                If fgResult.Rows(i).IsNode Then
                    fgResult(i, colDef.marge) = CMoney(If(CDbl(fgResult(i, colDef.PAExp)) = 0, _
                                                          0, _
                                                          (CDbl(fgResult(i, colDef.MntLivr)) - CDbl(fgResult(i, colDef.MntRetour))) / _
                                                              CDbl(fgResult(i, colDef.PAExp))))
                End If
            Next
        End If
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return "Liste des bons clients"
    End Function

    ''' <summary>
    ''' The gain line is put into the print header table before the base prints the grid.
    ''' </summary>
    Protected Overrides Sub PostPrintGrid()
        If CanViewPA() Then
            infoTable = cp.PrepareHeaderTable()
            infoTable.Cells(0, 0).Text = lblGain.Text
        End If
        MyBase.PostPrintGrid()
    End Sub

    Protected Overrides Function InitDetailForm() As frmDetailBon
        Return New frmDetailBLClient()
    End Function

    ''' <summary>
    ''' Invoiced notes are excluded unless the checkbox is ticked. The type, client selection and
    ''' observation text add filters when given, and the current depot filter is always added.
    ''' </summary>
    Private Sub DSRechBLClient_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSRechBLClient.BeforeFill
        If chkAvecFact.Checked = False Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechBLClient, dvLivrClient.TableViewName, "idFact IS NULL"))
        End If
        If Me.typeBL Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechBLClient, dvLivrClient.TableViewName, "type=" & CInt(typeBL)))
        End If
        Dim whereElemStr As String
        whereElemStr = gClientSelector.BuildElemFilter("idClient")
        If whereElemStr.Length Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechBLClient, dvLivrClient.TableViewName, whereElemStr))
        End If
        If tbObs.Text.Length Then
            e.Filter.Add(New C1.Data.FilterCondition(DSRechBLClient, dvLivrClient.TableViewName, PrepareSQLLikeSearch("obs", SearchMode.Contains, tbObs.Text)))
        End If
        e.Filter.Add(New C1.Data.FilterCondition(DSRechBLClient, dvLivrClient.TableViewName, "idMag = " & CStr(gIdDepot)))
    End Sub

    ''' <summary>
    ''' Merging needs at least two ticked notes, all of them deliveries for the same client, with no
    ''' order link, not invoiced, and with equal discount. The first failed check shows a message
    ''' and stops. The user then picks the note to keep, and the others are merged into it.
    ''' </summary>
    Private Sub MergeBL()

        Dim list As New List(Of ListItem)()

        If CountCheckedRows() <= 1 Then
            SyvozaMessage.Show("Vous devez au moins sélectionner deux bons.", "Fusion de bons")
            Exit Sub
        End If

        ' On vérifie que tous les bons ont même client/commande/remise
        Dim firstClientId As Integer
        firstClientId = 0
        For i = firstDataRow To lastDataRow
            If CBool(fgResult(i, 0)) Then ' Cell is checked
                ' A client id of 0 marks that no ticked row has been seen yet.
                If firstClientId = 0 Then ' On initialise le Id du premier client
                    firstClientId = fgResult(i, colDef.idClient)
                Else
                    If firstClientId <> CInt(fgResult(i, colDef.idClient)) Then
                        SyvozaMessage.Show("On ne peut fusionner que des bons à destination du même client.", "Fusion de bons")
                        Exit Sub
                    End If
                End If
            End If
        Next i

        ' Les retours ne peuvent pas être fusionnés
        For i = firstDataRow To lastDataRow
            If CBool(fgResult(i, 0)) AndAlso CInt(fgResult(i, colDef.type)) <> TypeBonLivraison.LivraisonClient Then
                SyvozaMessage.Show("Les bons de retour ne peuvent pas être fusionnés.", "Fusion de bons")
                Exit Sub
            End If
        Next i

        ' Les Livraisons de commande cliente ne peuvent pas être fusionnés
        For i = firstDataRow To lastDataRow
            If CBool(fgResult(i, 0)) AndAlso CInt(fgResult(i, colDef.idCom)) <> 0 Then
                SyvozaMessage.Show("Les bons de livraison de commande ne peuvent pas être fusionnés.", "Fusion de bons")
                Exit Sub
            End If
        Next


        ' Les bons facturés ne peuvent pas être fusionnés
        For i = firstDataRow To lastDataRow
            If CBool(fgResult(i, 0)) And CBool(fgResult(i, colIsFact)) Then
                SyvozaMessage.Show("Des bons facturés ne peuvent pas être fusionnés.", "Fusion de bons")
                Exit Sub
            End If
        Next

        ' Remise égale
        Dim firstRemise As Decimal
        ' A separate flag is used because a discount of 0 is a real value and cannot mark "not yet
        ' read".
        Dim remiseInit As Boolean = False
        firstRemise = 0
        For i = firstDataRow To lastDataRow
            If CBool(fgResult(i, 0)) Then
                If Not remiseInit Then
                    firstRemise = CDec(fgResult(i, colDef.remise))
                    remiseInit = True
                Else
                    If firstRemise <> CDec(fgResult(i, colDef.remise)) Then
                        SyvozaMessage.Show("On ne peut fusionner que des bons ayant la même remise.", "Fusion de bons")
                        Exit Sub
                    End If
                End If
            End If
        Next
        ' On prépare la liste de sélection
        For i = firstDataRow To lastDataRow
            If CBool(fgResult(i, 0)) Then
                ' Each entry shows the number and the delivery amount and carries the note id as
                ' its value.
                list.Add(New ListItem(String.Format("Bon N° {0}, Montant {1:c}", fgResult(i, colDef.numero), fgResult(i, colDef.MntLivr)), fgResult(i, colDef.id)))
            End If
        Next i

        Dim SelectedID As Integer
        Using f = New frmList()
            f.Description = "Sélectionnez le bon qui doit être conservé et dans lequel les autres bons seront insérés"
            If f.ShowDialog("Fusion de bons", list) <> DialogResult.OK Then Exit Sub
            SelectedID = CInt(f.ResultValue)
        End Using
        ' Each ticked note other than the kept one is merged into it one at a time, and the search
        ' then reruns to show the result.
        For Each i In list
            If i.ID <> SelectedID Then
                slBons.cToolsBon.MergeBL(SelectedID, i.ID, True)
            End If
        Next
        ProcessStartSearch()
    End Sub

    Private Sub btMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMerge.Click
        MergeBL()
    End Sub
End Class
