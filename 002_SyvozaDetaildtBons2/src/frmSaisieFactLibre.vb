' Entry form for a free invoice or free credit note for one client, typed as free-text lines in a
' grid. Row 0 is the header, row 1 a read-only total row kept up to date after every edit, and
' detail rows run from 2 to the row before last. On validation, one transaction covers the
' end-of-entry dialog that creates the invoice, a free delivery note linked to it and one note
' line per grid row, plus statistics and an operation log, then commits. The caller must use the
' ShowDialog overload taking a TypeFact so that the document type, client selector and grid are
' set first.
Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slBase
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun

Public Class frmSaisieFactLibre

    ''' <summary>
    ''' Set from the end-of-entry dialog, then passed as the invoice id to the delivery note and the
    ''' statistics.
    ''' </summary>
    Public Property IdFact() As Integer
        Get
            Return m_IdFact
        End Get
        Set(ByVal Value As Integer)
            m_IdFact = Value
        End Set
    End Property

    Private Enum coldef
        label = 0
        qtt = 1
        PAU = 2
        PVU = 3
        PT = 4
    End Enum

    ''' <summary>
    ''' Removes the current selector control and adds a client selector built from it in its place.
    ''' Both document types get the same selector; only the label differs.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal type As TypeFact) As System.Windows.Forms.DialogResult
        typeBon = type

        fgSaisie.Cols(coldef.qtt).DataType = gGlobalOptions.QttType
        Controls.Remove(elemSel)

        Select Case typeBon
            Case TypeFact.FactLibre
                typeBonText = "facture libre"
                elemSel = New ucClientSel(elemSel)

            Case TypeFact.AvoirLibre
                typeBonText = "avoir libre"
                elemSel = New ucClientSel(elemSel)

        End Select
        Controls.Add(elemSel)
        elemSel.InitSelectionMode()

        Me.Text = "Saisie " + typeBonText

        dtpDate.Value = Now()

        ComputeTotal()
        ' Leaves only the header and the total row, so entry starts with no detail lines.
        fgSaisie.Rows.Count = 2
        fgSaisie(1, 0) = "Total"
        fgSaisie.Rows(1).AllowEditing = False

        slCommun.Utils.AdjustGridOnCol(fgSaisie, 0)
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub SetVisualStyle()
        MyBase.SetVisualStyle()
        slCommun.Utils.SetGridVisualStyle(fgSaisie)

        fgSaisie.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        fgSaisie.Styles.Focus.BackColor = Color.White
        fgSaisie.Styles.Focus.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Fills the total row (row 1) with summed quantity and summed line total, then sets its unit
    ''' price to their ratio. For example, a total of 150 over a quantity of 3 gives 50. A zero
    ''' quantity gives 0 instead of dividing.
    ''' </summary>
    Private Sub ComputeTotal()
        fgSaisie.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, -1, -1, coldef.qtt, "Total")
        fgSaisie.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, -1, -1, coldef.PT, "Total")
        If CDec(fgSaisie(1, coldef.qtt)) <> 0 Then
            fgSaisie(1, coldef.PVU) = CDbl(fgSaisie(1, coldef.PT)) / Convert.ToDouble(CDec(fgSaisie(1, coldef.qtt)))
        Else
            fgSaisie(1, coldef.PVU) = 0
        End If
    End Sub

    Private Function ValidateBon() As Boolean
        ' Rows 0 and 1 are the header and the total, and the loops stop before the last row, so 3
        ' rows means no detail line.
        If fgSaisie.Rows.Count = 3 Then
            SyvozaMessage.Show("La pièce doit avoir au moins une ligne de détails", "Erreur de saisie")
            Return False
        End If

        Dim i As Integer
        For i = 2 To fgSaisie.Rows.Count - 2
            If CType(fgSaisie(i, coldef.label), String) Is Nothing Then
                SyvozaMessage.Show("Les lignes de la grille doivent être saisies entièrement", "Erreur de saisie")
                Return False
            End If
        Next

        Try
            Dim totalQtt As Decimal
            totalQtt = CType(fgSaisie(1, coldef.qtt), Decimal)
            Dim _ClientInfo As New cFournMagInfo(elemSel.MonoSelectionId)
            Dim numFact As String
            Dim idNewBL As Integer
            Dim montantTTC As Double

            ' The transaction opens before the dialog, so cancelling it has to roll back before
            ' returning.
            gTxMgr.StartTransaction()
            Using dlgInfos As New frmFinSaisieFact
                dlgInfos.AllowChangeRemise()
                gTVAMgr.InitTVATable()
                ' Only clients of the Normal VAT type get the total added to the VAT table, scaled
                ' by the VAT base.
                If _ClientInfo.typeTVA = TypeTVA.Normal Then

                    gTVAMgr.AddAmountFromPos(1, CType(fgSaisie(1, coldef.PT), Double) * gTVAMgr.GetBaseTVA)
                End If
                numFact = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.nFact, gIdDepot)
                ' Passes the total after the client discount, plus the discount as a rate. For
                ' example, a total of 200 with a 10 % discount gives 180 and 0.1.
                If dlgInfos.ShowDialog(numFact, typeBon, CType(fgSaisie(1, coldef.PT), Double) * (1.0 - _ClientInfo.remise / 100.0), _ClientInfo.remise / 100.0, CDate(dtpDate.Value).ToShortDateString, totalQtt) = Windows.Forms.DialogResult.OK Then
                    Me.IdFact = dlgInfos.idFact
                    montantTTC = dlgInfos.MontantTTC
                Else
                    gTxMgr.RollbackTransaction()
                    Return False
                End If
            End Using

            ' Creates a free delivery note numbered "F_" plus the invoice number, already marked
            ' as checked and linked to IdFact. The new id comes back through the output parameter
            ' and is used to attach the lines.
            Using cmd As New cProcExec("AddBL")
                cmd.AddParam("type", TypeBonLivraison.BLLibre)
                cmd.AddParam("idMag", gIdDepot)
                cmd.AddParam("idFourn", elemSel.MonoSelectionId)
                cmd.AddParam("numero", "F_" + numFact)
                cmd.AddParam("dateLivr", CDate(dtpDate.Value).ToShortDateString)
                cmd.AddParam("pointe", True)
                cmd.AddParam("idFact", IdFact)
                cmd.AddParam("totAtypique", 0)
                cmd.AddParam("remise", Decimal.Zero)
                cmd.AddParam("comRetro", Decimal.One)
                cmd.AddParam("obs", "")
                cmd.AddParam("id", 0, ParameterDirection.Output)
                cmd.Exec()
                idNewBL = cmd.IntParamValue("id")
            End Using

            ' Parameters are declared once with placeholder values, then only their values change
            ' for each grid row before each execution.
            Using cmdLigneBL As New cProcExec("AddLigneBLLibre")
                cmdLigneBL.AddParam("idLivr", idNewBL)
                cmdLigneBL.AddParam("libelle", "", 50, ParameterDirection.Input)
                cmdLigneBL.AddParam("qte", Decimal.Zero)
                cmdLigneBL.AddParam("prix", Decimal.Zero)
                cmdLigneBL.AddParam("PA", Decimal.Zero)

                For i = 2 To fgSaisie.Rows.Count - 2
                    cmdLigneBL.ChangeParamValue("libelle", CType(fgSaisie(i, coldef.label), String))
                    cmdLigneBL.ChangeParamValue("qte", CType(fgSaisie(i, coldef.qtt), Decimal))
                    cmdLigneBL.ChangeParamValue("prix", CType(fgSaisie(i, coldef.PVU), Double))
                    cmdLigneBL.ChangeParamValue("PA", CType(fgSaisie(i, coldef.PAU), Double))
                    cmdLigneBL.Exec()
                Next
            End Using

            If typeBon = TypeFact.FactLibre OrElse typeBon = (TypeFact.AvoirLibre) Then
                cStatClient.AddStatFact(IdFact)
                slCommun.Utils.LogOperation(gIdDepot, String.Format("Création {0} libre N°{1} ({2})", typeBonText, numFact, elemSel.MonoSelectionName), montantTTC, totalQtt, TypeOperation.BonSortie, IdFact, False, True)
            End If
            ' Commits only after every insert, the statistics and the log have succeeded. Any
            ' exception rolls back and is rethrown wrapped.
            gTxMgr.CommitTransaction()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Return True

        Catch ex As Exception
            gTxMgr.RollbackTransaction()
            Throw New cTools.SyvozaException("Erreur de sauvegarde du bon", ex)

        End Try
    End Function

    Private Sub btOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOk.Click
        ' Clears the result so the form stays open unless ValidateBon sets OK after a successful
        ' save.
        Me.DialogResult = Windows.Forms.DialogResult.None
        If Not ValidateBon() Then
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub frmSaisieTVA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F8 runs the same validation as the OK button.
        If e.KeyCode = Keys.F8 Then
            If Not ValidateBon() Then
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If

            e.Handled = True
        End If
    End Sub

    Private Sub fgSaisie_AfterAddRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgSaisie.AfterAddRow
        ' New rows start with a purchase price of 0.
        fgSaisie(e.Row, coldef.PAU) = 0
    End Sub

    Private Sub fgSaisie_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgSaisie.AfterEdit
        If e.Col = coldef.PVU OrElse e.Col = coldef.qtt Then
            ' The line total is quantity times unit price, for example 2 × 12.5 = 25. Editing
            ' other columns only refreshes the totals.
            fgSaisie(e.Row, coldef.PT) = CDec(fgSaisie(e.Row, coldef.qtt)) * CDbl(fgSaisie(e.Row, coldef.PVU))
        End If

        ComputeTotal()
        fgSaisie.AutoSizeCols()
        slCommun.Utils.AdjustGridOnCol(fgSaisie, 0)
    End Sub

    Private Sub fgSaisie_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgSaisie.RowColChange
        ' Keeps the cursor off the total row once detail rows exist.
        If fgSaisie.Row = 1 AndAlso fgSaisie.Rows.Count > 2 Then
            fgSaisie.Row = 2
        End If
    End Sub

    ''' <summary>
    ''' Set by ShowDialog. typeBonText feeds the window title and the log message.
    ''' </summary>
    Private typeBon As TypeFact
    Private typeBonText As String
    Private m_IdFact As Integer
End Class
