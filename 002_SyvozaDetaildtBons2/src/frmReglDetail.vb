' Records a new customer payment, or edits an existing one, and splits its amount across that
' customer's invoices shown in the fgFactures grid. InitData fills the mode and client lists and
' clears the grid. The parameterless ShowDialog opens an empty payment; the overload taking an id
' loads that payment and its invoice links first. Invoices are added through a search dialog that
' receives the amount still unallocated, and removing a row marks that invoice unpaid in the
' database at once. On validation SaveRegl rebuilds every invoice link from the grid and marks
' each invoice paid once all its links add up to its total.
Imports Syvoza.Detail.dtBons2.ERegl
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slCommun

Public Class frmReglDetail
    Inherits Syvoza.slBase.frmBaseDlg

    Public Property IdClient() As Integer
    ''' <summary>
    ''' -1 means a new payment, so SaveRegl inserts; the ShowDialog overload that takes an id sets
    ''' it, so SaveRegl updates that row instead.
    ''' </summary>
    Dim idRegl As Integer = -1

    ''' <summary>
    ''' Column indexes in fgFactures. Row 0 is the header, so every loop over invoices starts at 1.
    ''' The hidden idFact column is the key that deletion and saving read back.
    ''' </summary>
    Private Enum colDef
        idFact = 0
        num = 1
        dateFact = 2
        montant = 3
        reglement = 4
    End Enum

    Private Sub InitData()
        tbMontant.Value = 0

        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
            'chargement des modes de règlements
            cbModeRegl.DisplayMember = "nom"
            cbModeRegl.ValueMember = "id"
            ' The "Aucun" mode is left out, so it can never be chosen for a payment.
            cbModeRegl.DataSource = (From m In dc.ModeReglClients
                                     Where m.nom <> "Aucun"
                                                      Select New With {.id = m.id, .nom = m.nom}).ToList()
            cbClient.DisplayMember = "raison_sociale"
            cbClient.ValueMember = "id"
            cbClient.DataSource = (From c In dc.FournMags
                                   Where c.type = 3
                                                      Select New With {.id = c.id, .raison_sociale = c.raison_sociale}).ToList()
            ' The client is preselected only when IdClient was set to a nonzero value before the
            ' dialog opened.
            If IdClient <> 0 Then
                cbClient.SelectedValue = IdClient
            End If
        End Using
        Utils.SetGridVisualStyle(fgFactures)
        ' Leaves only the header row, so no invoice rows remain from an earlier load.
        fgFactures.Rows.Count = 1
        fgFactures.Cols(colDef.idFact).Visible = False
    End Sub

    Public Overloads Function ShowDialog(ByVal idRegl As Integer) As DialogResult
        Dim curRegl As Reglement
        InitData()

        SetIcon(My.Resources.fact_Regl_16)

        cbClient.Enabled = False
        Me.idRegl = idRegl

        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
            ' First throws if no payment has this id. The client combo stays disabled because the
            ' linked invoices belong to that client.
            curRegl = (From r In dc.Reglement
               Where r.id = idRegl).First()
            cbClient.SelectedValue = curRegl.idClient
            cbModeRegl.SelectedValue = curRegl.idModeRegl
            dtRegl.Value = curRegl.dateEncaissement
            For Each factRegl In From rf In dc.Regl_Facts
                                 Where rf.idRegl = idRegl
                AddFactRegl(factRegl.idFact, factRegl.montant)
            Next

            ' The total is set after the rows are added, so the refresh triggered by ValueChanged
            ' computes the remainder against the filled grid.
            tbMontant.Value = curRegl.montant
            tbNumRemise.Value = curRegl.numRemise
        End Using
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Function ShowDialog() As DialogResult
        InitData()
        lblReste.Text = ""
        Return MyBase.ShowDialog()
    End Function

    Private Sub AddFactRegl(idFact As Integer, montant As Double)
        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
            Dim fact = (From f In dc.FactureAvoirs
                        Where f.id = idFact).First()
            ' The montant column holds the invoice total; the reglement column holds the part of
            ' this payment applied to it.
            With fgFactures.Rows.Add()
                .Item(colDef.idFact) = fact.id
                .Item(colDef.num) = fact.numero
                .Item(colDef.dateFact) = fact.dateFact
                .Item(colDef.montant) = fact.montant
                .Item(colDef.reglement) = montant
            End With
        End Using
        fgFactures.AutoSizeCols()
    End Sub

    Private Sub AddFact()
        ' A zero total is refused, because the remaining amount passed to the search dialog would
        ' have nothing to allocate.
        If CDbl(tbMontant.Value) = 0 Then
            SyvozaMessage.Show("Vous devez entrer un montant avant de lier des factures.", "Règlement factures")
            Exit Sub
        End If

        Using frm As New frmReglRechFact
            ' Invoices already in the grid are passed in so the search dialog can skip them.
            For i As Integer = 1 To fgFactures.Rows.Count - 1
                frm.ListFactSkip.Add(fgFactures.Item(i, colDef.idFact))
            Next

            ' ListNewFactRegl pairs an invoice id with the amount applied to it. The client is
            ' locked once invoices are linked.
            If frm.ShowDialog(cbClient.SelectedValue, RestantDansReglement) = Windows.Forms.DialogResult.OK Then
                cbClient.Enabled = False

                For Each nf In frm.ListNewFactRegl
                    AddFactRegl(nf.Key, nf.Value)
                Next

                RefreshReste()
            End If
        End Using
    End Sub

    Private Sub DeleteFact()
        If fgFactures.Rows.Count > 1 Then
            Dim row = fgFactures.RowSel
            Dim id As Integer = fgFactures.Item(row, colDef.idFact)
            Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
                Dim f = (From fAv In dc.FactureAvoirs
                         Where fAv.id = id).First()
                ' This state change is committed immediately, whether or not the payment is later
                ' validated.
                f.etat = fact_etat.notRegl
                dc.SubmitChanges()
            End Using
            fgFactures.Rows.Remove(row)
            RefreshReste()

        End If
    End Sub

    Private Sub RefreshReste()
        lblReste.Text = RestantDansReglement.ToString("c")
    End Sub

    Private Sub SaveRegl()
        ' A negative remainder means the invoice allocations exceed the payment total. Setting
        ' DialogResult back to None keeps the form open for correction.
        If RestantDansReglement < 0 Then
            SyvozaMessage.Show("Le montant des règlements de factures ne peut être supérieur au montant total du règlement !", "Règlement")
            DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If


        ' A cheque needs a nonzero remittance number.
        If cbModeRegl.Text = "Chèque" AndAlso CInt(tbNumRemise.Value) = 0 Then
            SyvozaMessage.Show("Le numéro de remise de chèque est obligatoire", "Règlement")
            DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        Dim curRegl As Reglement

        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
            If idRegl = -1 Then
                curRegl = New Reglement
                With curRegl
                    ' The entry date and the client are written only on insert and are left
                    ' unchanged when editing.
                    .dateSaisie = Now.Date
                    .idClient = cbClient.SelectedValue
                End With
                dc.Reglement.InsertOnSubmit(curRegl)
            Else
                curRegl = (From r In dc.Reglement
                           Where r.id = idRegl
                           Select r).First()
            End If
            curRegl.montant = tbMontant.Value
            curRegl.idModeRegl = cbModeRegl.SelectedValue
            curRegl.dateEncaissement = dtRegl.Value.Date
            ' The remittance number is stored only for cheques, and it is remembered as the
            ' default for the next cheque (see cbModeRegl_SelectedIndexChanged).
            If cbModeRegl.Text = "Chèque" Then
                curRegl.numRemise = tbNumRemise.Value
                slCommun.defs.gLastNumRemiseCheque = tbNumRemise.Value
            End If

            ' The existing links are dropped and rebuilt from the grid, so deleted rows vanish.
            ' The first SubmitChanges makes the new links visible to the query below.
            dc.Regl_Facts.DeleteAllOnSubmit(curRegl.Regl_Fact)
            curRegl.Regl_Fact.Clear()
            For i As Integer = 1 To fgFactures.Rows.Count - 1
                curRegl.Regl_Fact.Add(New Regl_Fact With {.idFact = fgFactures.Item(i, colDef.idFact),
                                                                        .montant = fgFactures.Item(i, colDef.reglement)})
            Next
            dc.SubmitChanges()

            For i As Integer = 1 To fgFactures.Rows.Count - 1
                Dim id As Integer = fgFactures.Item(i, colDef.idFact)
                ' Adds up the links to this invoice across all payments. For example, an invoice
                ' of 150 with links of 100 and 50 gives 150, so it becomes Reglee. A partial sum
                ' leaves the state unchanged.
                Dim fr = (From f In dc.FactureAvoirs
                        Join rf In dc.Regl_Facts
                        On f.id Equals rf.idFact
                        Where f.id = id
                        Group By f Into regle = Sum(rf.montant)
                        ).First()
                If fr.f.montant = Math.Abs(fr.regle) Then
                    fr.f.etat = fact_etat.Reglee
                End If
            Next
            dc.SubmitChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Subtracts the grid's reglement column from the total, rounding at each step. For example, a
    ''' total of 500 with rows of 200 and 150.25 leaves 149.75.
    ''' </summary>
    Private Function RestantDansReglement() As Double
        Dim montantFact As Double
        For i As Integer = 1 To fgFactures.Rows.Count - 1
            montantFact = CV.CMoney(montantFact + CDbl(fgFactures.Item(i, colDef.reglement)))
        Next
        Return CV.CMoney(CDbl(tbMontant.Value) - montantFact)
    End Function

    Private Sub btValidate_Click(sender As System.Object, e As System.EventArgs) Handles btValidate.Click
        SaveRegl()
    End Sub

    Private Sub btAddFact_Click(sender As System.Object, e As System.EventArgs) Handles btAddFact.Click
        AddFact()
    End Sub

    Private Sub tbMontant_ValueChanged(sender As System.Object, e As System.EventArgs) Handles tbMontant.ValueChanged
        RefreshReste()
    End Sub

    Private Sub btDeleteFact_Click(sender As System.Object, e As System.EventArgs) Handles btDeleteFact.Click
        DeleteFact()
    End Sub

    Private Sub cbModeRegl_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbModeRegl.SelectedIndexChanged
        ' The remittance panel shows only when a mode is selected and it is "Chèque". The number
        ' is then prefilled with the last saved remittance number.
        pnlRemiseCheque.Visible = cbModeRegl.SelectedIndex >= 0 AndAlso cbModeRegl.Text = "Chèque"
        If pnlRemiseCheque.Visible Then
            tbNumRemise.Value = slCommun.defs.gLastNumRemiseCheque
        End If
    End Sub
End Class
