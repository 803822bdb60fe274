' Builds an invoice's totals as a chain of displayed values: the amount in lblHT is reduced by the
' tbPRemise rate, then by the tbPEscompte rate, raised by the tbPTP rate, then VAT from the shared
' gTVAMgr and transport are added to reach lblTTC. Validating any rate or transport field reruns
' ComputeValues. F2 or btEditTVA opens frmSaisieTVA, and after OK the VAT total is taken from
' gTVAMgr as it stands. Saving goes through SaveFact, which derived forms must override.
Imports Syvoza.slBase
Imports Syvoza.slTools.cTools
Imports Syvoza.slCommun

Partial Public Class frmTotFact
    Inherits frmBaseDlg

    Protected myIdFact As Integer = -1  'Unique par dossier de facture
    Protected typeFact As TypeFact
    Protected numFact As String
    Protected montant As Double
    Protected skipTVACalc As Boolean = False

#Region " Codes générés par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

#End Region

    Public Shadows Function ShowDialog() As DialogResult
        SetIcon(My.Resources.Fact_Base_16)
        lblTP.Text = slBase.defs.MyPoste.MentionTaxeFacture
        Return MyBase.ShowDialog()
    End Function

    Protected Sub ComputeValues()
        ' This local montant shadows the montant field for the whole method.
        Dim montant As Double
        Dim tva As Double = 0

        'Calcule du HT
        lblMRemise.Value = CMoney(CDbl(lblHT.Value) * CDbl(tbPRemise.Value))
        ' Each stage feeds the next: HT 100 with remise 0.1 gives 10 off and 90, then escompte
        ' 0.02 gives 1.8 off and 88.2, then TP 0.01 adds 0.882 (before CMoney).
        lblTRemise.Value = CMoney(CDbl(lblHT.Value) - CDbl(lblMRemise.Value))

        lblMEscompte.Value = CMoney(CDbl(lblTRemise.Value) * CDbl(tbPEscompte.Value))
        lblTEscompte.Value = CMoney(CDbl(lblTRemise.Value) - CDbl(lblMEscompte.Value))

        lblMTP.Value = CMoney(CDbl(lblTEscompte.Value) * CDbl(tbPTP.Value))
        lblTTP.Value = CMoney(CDbl(lblTEscompte.Value) + CDbl(lblMTP.Value))


        If skipTVACalc Then
            'On garde la valeur
            tva = slCommun.defs.gTVAMgr.GetTotal
        Else
            'Le total est calculé ligne par ligne...
            For Each montant In slCommun.defs.gTVAMgr.GetAmounts
                ' Each VAT amount gets the same rate factors as the base, so 20 at 0.1, 0.02 and
                ' 0.01 becomes 20*0.9*0.98*1.01 = 17.8164.
                tva = tva + montant * (1 - CDbl(tbPRemise.Value)) * (1 - CDbl(tbPEscompte.Value)) * (1 + CDbl(tbPTP.Value))
            Next
        End If

        ' Rounding applies once to the summed VAT, not to each amount.
        tva = System.Math.Round(tva, 2)
        lblMTVA.Value = tva
        lblTTVA.Value = CDbl(lblTTP.Value) + CDbl(lblMTVA.Value)

        lblTTransport.Value = CMoney(CDbl(tbMTransport.Value) * (1 + CDbl(tbPTransport.Value)))

        lblTTC.Value = CMoney(CDbl(lblTTVA.Value) + CDbl(lblTTransport.Value))
    End Sub

    Private Sub EditTVA()
        Dim result As DialogResult
        Using dlg As New frmSaisieTVA
            ' Once the VAT has been entered by hand, the dialog opens without the current rates.
            If skipTVACalc Then
                result = dlg.ShowDialog
            Else
                result = dlg.ShowDialog(tbPRemise.Value, tbPEscompte.Value, tbPTP.Value)
            End If
        End Using
        If result = DialogResult.OK Then
            ' Nothing in this class clears the flag, so later recalculations keep the entered VAT
            ' total.
            skipTVACalc = True
            ComputeValues()
        End If
    End Sub

    Protected Overridable Sub SaveFact()
        ' Derived forms must override this, or OK and F8 raise an error.
        Throw New SyvozaException("SaveFact doit être surchargé")
    End Sub

    Private Sub frmTotFact_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F2
                If btEditTVA.Visible Then EditTVA()
                e.Handled = True
            Case Keys.F8
                ' Moving focus off the edited field raises its Validated event, so totals are
                ' recomputed before saving.
                Me.ActiveControl = btOK
                SaveFact()
                e.Handled = True
        End Select
    End Sub

    Private Sub frmTotFact_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = vbCr Then
            ' Enter behaves like Tab for controls whose TabIndex lies from tbPRemise up to just
            ' before tbMTransport.
            If Me.ActiveControl.TabIndex >= tbPRemise.TabIndex AndAlso Me.ActiveControl.TabIndex < tbMTransport.TabIndex Then
                System.Windows.Forms.SendKeys.Send(vbTab)
                e.Handled = True
            ElseIf Me.ActiveControl Is tbMTransport Then
                Me.ActiveControl = btOK
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        SaveFact()
    End Sub

    Private Sub tbPRemise_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles tbPRemise.Validated
        ComputeValues()
    End Sub

    Private Sub tbPEscompte_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles tbPEscompte.Validated
        ComputeValues()
    End Sub

    Private Sub tbPTP_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles tbPTP.Validated
        ComputeValues()
    End Sub

    Private Sub btEditTVA_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btEditTVA.Click
        EditTVA()
    End Sub

    Private Sub tbPTransport_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles tbPTransport.Validated
        ComputeValues()
    End Sub

    Private Sub tbMTransport_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles tbMTransport.Validated
        ComputeValues()
    End Sub
End Class
