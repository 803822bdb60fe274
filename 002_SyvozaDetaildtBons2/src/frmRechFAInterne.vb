' Lists internal invoices and internal credit notes in one searchable grid, with totals for
' quantity, pre-tax balance, gain and margin. A search fills the data set, whose BeforeFill
' handler adds a type-aware shop filter. FillGrid then copies each record into a row and
' accumulates the pre-tax and purchase-price totals. ComputeTotal reads those totals, so it only
' shows fresh figures after FillGrid has run. PostPrintGrid adds the same figures to printouts.
#Region "Imports"

Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slCommun.CV

#End Region

Public Class frmRechFAInterne

#Region "Constructeur"

    ''' <summary>
    ''' Grid layout handed to the base form. Its order must stay in step with colDef, because rows
    ''' are written by colDef index: position 4 ("Emetteur") is colDef.nomMag and position 12
    ''' ("qte") is colDef.qte.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
        New cGridColDesc("Sel", cGridColDesc.gridColType.gJrbBool, 4),
        New cGridColDesc("Numéro", cGridColDesc.gridColType.gStr),
        New cGridColDesc("idFact", cGridColDesc.gridColType.gInt, 1),
        New cGridColDesc("Date", cGridColDesc.gridColType.gDat),
        New cGridColDesc("Emetteur", cGridColDesc.gridColType.gStr),
        New cGridColDesc("Destinataire", cGridColDesc.gridColType.gStr),
        New cGridColDesc("Mt. Fact.", cGridColDesc.gridColType.gMon, 2),
        New cGridColDesc("Mt. Avoir", cGridColDesc.gridColType.gMon, 2),
        New cGridColDesc("Ech.", cGridColDesc.gridColType.gEch),
        New cGridColDesc("idMag", cGridColDesc.gridColType.gInt, 1),
        New cGridColDesc("idDest", cGridColDesc.gridColType.gInt, 1),
        New cGridColDesc("type", cGridColDesc.gridColType.gInt, 1),
        New cGridColDesc("qte", cGridColDesc.gridColType.gDec0, 3)
        }

    Public Sub New()
        InitializeComponent()
        ' The remaining assignments give the base search form the document type, the head-level
        ' mode, and the colDef indexes it uses for the id, the number, the total label and the two
        ' balance sides.
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        MyBase.typeBon = TypeBon.Facture_Interne
        MyBase.modeBon = ModeBon.modeHead

        MyBase.colId = colDef.id
        MyBase.colNumBon = colDef.numero
        MyBase.fgAllowEdit = True
        MyBase.totalLabelCol = colDef.dateFact
        MyBase.soldeColPlus = colDef.MntEntree
        MyBase.soldeColMoins = colDef.MntSortie

        MyBase.ColList = myColList
        tbObs.Visible = False
        lblObs.Visible = False

        MyBase.RequiredAccess = UserAccess.Connected

    End Sub

#End Region

#Region "Interface"

    Protected Overrides Sub InitializeDialog()
        ' Users for whom CanViewPA returns false never see the margin figures. The checkbox is
        ' also unchecked, so PostPrintGrid skips the figure table.
        If Not Syvoza.slCommun.Utils.CanViewPA() Then
            chkDisplayCA.Visible = False
            chkDisplayCA.Checked = False
        End If

        ' The figure panel starts hidden and follows chkDisplayCA through its CheckedChanged
        ' handler.
        pnlCA.Visible = False

        elemSel.Title = "Emetteur"
        SetIcon(My.Resources.FactAvoirIntRech_16)
        MyBase.InitializeDialog()
    End Sub

    Protected Overrides Sub PostInitializeDialog()
        MyBase.PostInitializeDialog()
    End Sub


    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        MyBase.EnableActionButtons(enable)
        btDelete.Enabled = enable
    End Sub

#End Region

#Region "Routines"

    Protected Overrides Function PreProcessSearch() As Boolean
        ' Loads the shop selection that BuildElemFilter reads later in BeforeFill: every shop when
        ' chkAllMag is checked, otherwise the single choice stored from elemSel.
        If chkAllMag.Checked Then
            Syvoza.slCommun.defs.gMagSelector.SelectAllElem()
        Else
            elemSel.StoreMonoSelection()
        End If
        Return MyBase.PreProcessSearch()
    End Function

    Private totalPAExp As Double
    Private totalMontantHT As Double

    Protected Overrides Function FillGrid() As Integer
        Dim Res As Integer
        Dim a As Integer
        Dim cur As C1.Data.C1DataRow
        Dim r As C1.Win.C1FlexGrid.Row

        ' The totals are reset on each search so that a repeated search doesn't add to the
        ' previous results.
        totalPAExp = 0
        totalMontantHT = 0

        BeginDatabaseSearch()

        DSRechFactureInterne.Clear()
        DSRechFactureInterne.Fill()

        If dvFactureInterne.Count = 0 Then
            Res = 0
        Else
            EndDatabaseSearch()

            For a = 0 To dvFactureInterne.Count - 1
                ' VB's "/" is a floating-point division, so the progress fraction runs from 0 up
                ' to just under 1.
                StepProgressBar(a / dvFactureInterne.Count)
                cur = dvFactureInterne(a)
                r = fgResult.Rows.Add()
                r.Item(colDef.selection) = False ' Check la selection
                r.Item(colDef.id) = cur("id") ' Read the ID
                r.Item(colDef.numero) = cur("numero") ' Read the reference

                r.Item(colDef.dateFact) = cur("dateFact") ' Read the date

                r.Item(colDef.type) = cur("type")

                ' Credit notes swap the shop and destination fields so both kinds show in the same
                ' orientation. Their amount goes in the credit column and is subtracted from the
                ' totals. When totalPAExpediteur is null, totalDernierPA is used. Example: an
                ' invoice with HT 100 and PA 80, plus a credit note with HT 30 and PA 20, gives HT
                ' 70 and PA 60.
                If CInt(cur("type")) = TypeFact.FactureInterne Then
                    r.Item(colDef.nomDest) = cur("nomDest")
                    r.Item(colDef.nomMag) = cur("nomMag")
                    r.Item(colDef.idMag) = cur("idMag")
                    r.Item(colDef.idDest) = cur("idDest")


                    r.Item(colDef.MntEntree) = cur("montant")

                    If cur("totalPAExpediteur") Is DBNull.Value Then
                        totalPAExp += CDbl(cur("totalDernierPA"))
                    Else
                        totalPAExp += CDbl(cur("totalPAExpediteur"))
                    End If
                    totalMontantHT += CDbl(cur("montantHT"))

                Else
                    r.Item(colDef.nomDest) = cur("nomMag")
                    r.Item(colDef.nomMag) = cur("nomDest")
                    r.Item(colDef.idMag) = cur("idDest")
                    r.Item(colDef.idDest) = cur("idMag")


                    r.Item(colDef.MntSortie) = cur("montant")

                    If cur("totalPAExpediteur") Is DBNull.Value Then
                        totalPAExp -= CDbl(cur("totalDernierPA"))
                    Else
                        totalPAExp -= CDbl(cur("totalPAExpediteur"))
                    End If
                    totalMontantHT -= CDbl(cur("montantHT"))

                End If

                r.Item(colDef.qte) = cur("quantite")

                r.Item(colDef.withEch) = cur("ech")   ' Display due date

            Next

            Res = dvFactureInterne.Count
        End If
        Return Res
    End Function

    ''' <summary>
    ''' Uses the totals from FillGrid. With HT 70 and PA 60 the gain is 10 and the margin is
    ''' CMoney(70/60). A zero PA total shows a margin of 0 instead of dividing by zero.
    ''' </summary>
    Protected Overrides Sub ComputeTotal()
        MyBase.ComputeTotal()
        lblSoldeHT.Text = String.Format("Solde H.T.: {0:C} ", totalMontantHT)
        lblGain.Text = String.Format("Gain: {0:C} ", totalMontantHT - totalPAExp)
        lblMarge.Text = "Marge: " & If(totalPAExp = 0, 0, CMoney(totalMontantHT / totalPAExp))
    End Sub

    Protected Overrides Sub ZoomGrid(gridRow As C1.Win.C1FlexGrid.Row)
        Using zoomFa As New FrmDetailFa
            ' Opens the detail form for the row's id with no automatic print. An OK result re-runs
            ' the search so the grid shows any changes.
            If zoomFa.ShowDialog(CInt(gridRow.Item(colDef.id)), Syvoza.slBaseGrid.defs.AutoPrintMode.None) = DialogResult.OK Then
                ProcessStartSearch()
            End If
        End Using
    End Sub

    Protected Overrides Sub WriteDeleteLog(row As Integer)

        Dim r As C1.Win.C1FlexGrid.Row = Me.fgResult.Rows(row)
        Dim MtHT As Double
        ' A credit-note row leaves MntEntree empty, so the logged amount comes from whichever
        ' amount column FillGrid filled. The logged shop is the grid's idMag, which is already
        ' swapped for credit notes.
        If r.Item(colDef.MntEntree) Is Nothing Then
            MtHT = r.Item(colDef.MntSortie)
        Else
            MtHT = r.Item(colDef.MntEntree)
        End If

        Syvoza.slCommun.Utils.LogOperation(CInt(r.Item(colDef.idMag)),
                    String.Format("Effacement {0} N°{1} du {2:dd/MM/yy} ({3})", TypeBonText(r.Item(colDef.type)), r.Item(colDef.numero), r.Item(colDef.dateFact), r.Item(colDef.nomDest)),
                    MtHT,
                    0,
                    TypeOperation.Suppression_Bon,
                    CInt(r.Item(colDef.id)),
                    False,
                    False)
    End Sub
#End Region

#Region "Impression"


    Protected Overrides Function GetTextReportHeader() As String
        ' The header wording depends on chkAllMag: "reçus" when it is checked, "créés" otherwise.
        If chkAllMag.Checked Then
            Return "Liste des factures et avoirs internes reçus"
        Else
            Return "Liste des factures et avoirs internes créés"
        End If
    End Function

    Protected Overrides Sub PostPrintGrid()
        ' Only when the figures are shown, a 2x2 header table gets the quantity from the total row
        ' and the three figure labels, before the base printing runs.
        If chkDisplayCA.Checked Then
            infoTable = cp.PrepareHeaderTable
            infoTable.Cells(0, 0).Text = "Quantité: " & CDec(fgResult.Item(totalRow, colDef.qte))
            infoTable.Cells(1, 0).Text = lblSoldeHT.Text
            infoTable.Cells(0, 1).Text = lblMarge.Text
            infoTable.Cells(1, 1).Text = lblGain.Text
        End If
        MyBase.PostPrintGrid()
    End Sub


#End Region

    ''' <summary>
    ''' Gives the base form the detail form type it should use for this document type.
    ''' </summary>
    Protected Overrides Function InitDetailForm() As Syvoza.slBons.frmDetailBon
        Return New FrmDetailFa
    End Function

    Private Sub chkDisplayCA_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDisplayCA.CheckedChanged
        pnlCA.Visible = chkDisplayCA.Checked
    End Sub

    Private Sub DSRechFactureInterne_BeforeFill(sender As System.Object, e As C1.Data.FillEventArgs) Handles DSRechFactureInterne.BeforeFill
        ' Builds "(invoice AND shop filter on idMag AND idDest match) OR (credit note AND shop
        ' filter on idDest AND idMag match)". The selector therefore applies to the issuing side
        ' of invoices and the receiving side of credit notes. An empty filter string has length 0
        ' and adds nothing.
        Dim filter As String = Syvoza.slCommun.defs.gMagSelector.BuildElemFilter("idMag")
        Dim cond As String = "(" & "type=" & CInt(TypeFact.FactureInterne)
        If filter.Length Then
            cond &= " AND " & filter
        End If
        ' An idDest of -1 means no specific destination was chosen. The other side is then limited
        ' to the shops attached to the current poste through magView.
        If MyBase.idDest <> -1 Then
            cond &= " AND idDest=" & MyBase.idDest
        Else
            cond &= " AND idDest IN (SELECT idMag FROM magView WHERE idPoste =" & Syvoza.slBase.defs.MyPoste.PosteId & ")"
        End If
        cond &= ")"
        filter = Syvoza.slCommun.defs.gMagSelector.BuildElemFilter("idDest")
        cond &= " OR " & "(type=" & CInt(TypeFact.AvoirInterne)
        If filter.Length Then
            cond &= " AND " & filter
        End If
        If MyBase.idDest <> -1 Then
            cond &= " AND idMag=" & MyBase.idDest
        Else
            cond &= " AND idMag IN (SELECT idMag FROM magView WHERE idPoste =" & Syvoza.slBase.defs.MyPoste.PosteId & ")"
        End If
        cond &= ")"

        e.Filter.Add(New C1.Data.FilterCondition(DSRechFactureInterne, Me.dvFactureInterne.TableViewName, cond))
    End Sub

    ''' <summary>
    ''' Indexes into myColList. The values must keep the list's order, and idMag, idDest and type
    ''' are hidden columns used for logging and filtering.
    ''' </summary>
    Public Enum colDef
        selection = 0
        numero
        id
        dateFact
        nomMag
        nomDest
        MntEntree
        MntSortie
        withEch
        idMag ' Colonne cachée
        idDest ' Colonne cachée
        type ' Colonne cachée
        qte
        lastCol
    End Enum

End Class
