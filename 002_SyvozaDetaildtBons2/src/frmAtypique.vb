' Lets the user enter an atypical invoice, credit note, delivery slip or return slip as a single
' amount. ShowDialog stores the document type, sets the title, required access and icon, and loads
' the supplier list before showing the form. The Enter key on the amount field or the OK button
' runs SaveData. For an invoice or credit note, SaveData first goes through SaveFact, then records
' a slip linked to the resulting invoice id through SaveLivr. A delivery or return slip is
' recorded directly.
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Public Class frmAtypique
    Inherits slBase.frmBaseDlg
    Dim typeBon As slBase.TypeBon
    Overloads Function ShowDialog(ByVal typeDeBon As slBase.TypeBon) As DialogResult
        ' typeBon must be set here first, because SaveData and SaveLivr both branch on it later.
        typeBon = typeDeBon
        ' The existing elemSel is removed, wrapped in a new ucMagSel and added back, then put in
        ' single-selection mode, since the save code reads MonoSelectionId.
        Controls.Remove(elemSel)
        elemSel = New ucMagSel(elemSel)
        Controls.Add(elemSel)
        elemSel.InitSelectionMode()

        dtpDateBon.Value = Now

        ' There is no Case Else, so any other type keeps the form's default title, access and
        ' icon.
        Select Case typeBon
            Case slBase.TypeBon.facture_atypique
                Me.Text = "Saisie de facture atypique"
                RequiredAccess = slBase.UserAccess.uaTraitant
                SetIcon(My.Resources.Fact_Atyp_16)
            Case slBase.TypeBon.avoir_atypique
                Me.Text = "Saisie d'avoir atypique"
                RequiredAccess = slBase.UserAccess.uaCommercial
                SetIcon(My.Resources.Avoir_Atyp_16)
            Case slBase.TypeBon.BL_atypique
                Me.Text = "Saisie de B.L. atypique"
                RequiredAccess = slBase.UserAccess.uaTraitant
                SetIcon(My.Resources.BL_Atyp_16)
            Case slBase.TypeBon.BR_atypique
                Me.Text = "Saisie de B.R. atypique"
                RequiredAccess = slBase.UserAccess.uaCommercial
                SetIcon(My.Resources.BR_Atyp_16)
        End Select

        ' Fill raises BeforeFill, which restricts the rows before the combo is bound to dvFourn.
        DSFourn.Fill()

        cbFourn.DisplayMember = "raison_sociale"
        cbFourn.ValueMember = "id"
        cbFourn.DataSource = dvFourn

        Return MyBase.ShowDialog()
    End Function

    Private Function SaveData() As Boolean
        ' An empty (DBNull) or zero amount is rejected and focus returns to the amount field.
        If tbMontant.Value Is DBNull.Value OrElse CDbl(tbMontant.Value) = 0 Then
            slTools.SyvozaMessage.Show("Vous devez entrer un montant", "Erreur", slTools.SyvozaMessageBoxButtons.smMB_ok, MessageBoxIcon.Error)
            ActiveControl = tbMontant
            Return False
        End If
        Dim idFact As Integer
        ' A type not listed here reaches End Function without a Return, so the result is False.
        Select Case typeBon
            Case slBase.TypeBon.facture_atypique
                ' SaveFact returns 0 when its dialog is not confirmed; nothing is then recorded
                ' and the form stays open.
                idFact = SaveFact(slBase.TypeFact.Facture)
                If idFact <> 0 Then
                    SaveLivr(idFact)
                    Return True
                Else
                    Return False
                End If
            Case slBase.TypeBon.BL_atypique
                SaveLivr()
                Return True
            Case slBase.TypeBon.BR_atypique
                SaveLivr()
                Return True
            Case slBase.TypeBon.avoir_atypique
                idFact = SaveFact(slBase.TypeFact.Av)
                If idFact <> 0 Then
                    SaveLivr(idFact)
                    Return True
                Else
                    Return False
                End If
        End Select


    End Function

    Private Function SaveFact(ByVal type As slBase.TypeFact) As Integer

        Using dlg As New frmFinSaisieFact
            gTVAMgr.InitTVATable()
            ' The TVA table is reset and the entered amount, multiplied by GetBaseTVA, is added at
            ' position 1 before the completion dialog opens.
            gTVAMgr.AddAmountFromPos(1, CDbl(tbMontant.Value) * gTVAMgr.GetBaseTVA)
            If dlg.ShowDialog(tbNumero.Text, type, tbMontant.Value, 0, CDate(dtpDateBon.Value).ToShortDateString, -1D) = Windows.Forms.DialogResult.OK Then
                ' The log uses the dialog's MontantTTC, not the entered amount.
                slCommun.Utils.LogOperation(elemSel.MonoSelectionId, String.Format("Création facture atypique N°{0} ({1})", tbNumero.Text, cbFourn.Text), dlg.MontantTTC, 1, slBase.TypeOperation.CréFact, dlg.idFact, False, False)
                Return dlg.idFact
            End If
        End Using
        Return 0
    End Function

    Private Sub SaveLivr(Optional ByVal idFact As Integer = 0)
        Using proc As New cProcExec("AddBL")
            ' A credit note or return slip is stored as a BR, and an invoice or delivery slip as a
            ' BL.
            proc.AddParam("type", If(typeBon = slBase.TypeBon.avoir_atypique Or typeBon = slBase.TypeBon.BR_atypique, slBase.TypeBonLivraison.BR, slBase.TypeBonLivraison.BL))
            proc.AddParam("idMag", elemSel.MonoSelectionId)
            proc.AddParam("idFourn", cbFourn.SelectedValue)
            proc.AddParam("numero", tbNumero.Text)
            proc.AddParam("dateLivr", CDate(dtpDateBon.Value).ToShortDateString)
            ' A slip with no invoice id is marked pointe and stores a null idFact. A linked slip
            ' stores the id and is not marked.
            proc.AddParam("pointe", idFact = 0)
            proc.AddParam("idFact", IIf(idFact <> 0, idFact, DBNull.Value))
            proc.AddParam("totAtypique", tbMontant.Value)
            proc.AddParam("remise", 0D)
            proc.AddParam("comRetro", 1D)
            proc.AddParam("obs", tbMotif.Text)
            ' The output id is read after Exec, only to log standalone slips.
            proc.AddParam("id", 0, System.Data.ParameterDirection.Output)
            proc.Exec()

            ' Linked slips are not logged here because SaveFact already logged the invoice.
            If idFact = 0 Then
                Dim strBL As String = If(typeBon = slBase.TypeBon.avoir_atypique Or typeBon = slBase.TypeBon.BR_atypique, "bon de retour atypique", "bon de livraison atypique")
                slCommun.Utils.LogOperation(elemSel.MonoSelectionId, String.Format("Création du {0} N°{1} ({2})", strBL, tbNumero.Text, cbFourn.Text), tbMontant.Value, 1, slBase.TypeOperation.Cré, proc.IntParamValue("id"), False, False)
            End If
        End Using

    End Sub

    Private Sub frmAtypique_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = vbCr Then 'return
            ' Enter in any field between elemSel and tbMontant in tab order moves to the next
            ' field, like Tab.
            If ActiveControl.TabIndex >= elemSel.TabIndex And ActiveControl.TabIndex < tbMontant.TabIndex Then
                SendKeys.Send(vbTab)
                e.Handled = True
            ElseIf ActiveControl Is tbMontant Then
                ' The typed text is committed to Value before SaveData checks it, and the dialog
                ' closes with OK only if saving succeeds.
                tbMontant.ValidateText()
                e.Handled = True
                If SaveData() Then
                    DialogResult = Windows.Forms.DialogResult.OK
                End If
            End If
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        If Not SaveData() Then
            ' Resetting DialogResult to None keeps the dialog open after a failed save.
            DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub DSFourn_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSFourn.BeforeFill
        ' Excludes the row with id 0 and keeps only rows whose type is TypeCli.Fourn.
        e.Filter.Add(New C1.Data.FilterCondition(DSFourn, dvFourn.TableViewName, "id <> 0"))
        e.Filter.Add(New C1.Data.FilterCondition(DSFourn, dvFourn.TableViewName, "type=" & slBase.TypeCli.Fourn))

    End Sub

End Class
