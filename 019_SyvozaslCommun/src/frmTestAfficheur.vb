''' <summary>
''' Manual test form for the display driven by cAfficheur over a COM port. Init creates a new
''' connection and enables pnlAction only if IsOpen reports success. Close COM disposes it and
''' disables the panel again. The other buttons send fixed sample sales, totals and messages. All
''' handlers share the single aff field.
''' </summary>
Public Class frmTestAfficheur

    Private aff As cAfficheur


    Private Sub btInit_Click(sender As Object, e As EventArgs) Handles btInit.Click
        ' Disposing the earlier instance first means repeated Init clicks never leave one
        ' undisposed.
        If Not aff Is Nothing Then
            aff.Dispose()
        End If
        aff = New cAfficheur()

        ' On failure aff is kept, not cleared, and the message names the port from
        ' defs.gAfficheurOptMgr.ComPort.
        If Not aff.IsOpen Then
            slTools.SyvozaMessage.Show(My.Resources.InitialisationDeLAfficheurErreurDeConnexion,
                                 String.Format(My.Resources.VérifiezQueLAfficheurEstBranchéeSurLePortCOM0EtQuIlEstAllumé, defs.gAfficheurOptMgr.ComPort),
                                 My.Resources.ErreurDAccès,
                                 slTools.SyvozaMessageBoxButtons.OK,
                                 MessageBoxIcon.Error)
        Else
            pnlAction.Enabled = True
        End If
    End Sub

    Private Sub btClear_Click(sender As Object, e As EventArgs) Handles btClear.Click
        ' This and the handlers below call aff without a null check, so they rely on Init having
        ' set it.
        aff.Clear()
    End Sub

    Private Sub btVente_Click(sender As Object, e As EventArgs) Handles btVente.Click
        aff.DisplayVente("Manteau", 112.5)
    End Sub

    Private Sub btVenteMsg_Click(sender As Object, e As EventArgs) Handles btVenteMsg.Click
        ' Uses the overload with a message line, with a negative amount as a return sample.
        aff.DisplayVente("Lièvre".ToUpperInvariant(), "Retour", -112.5)
    End Sub


    Private Sub btVenteQte_Click(sender As Object, e As EventArgs) Handles btVenteQte.Click
        aff.DisplayVente("Bottes", 3.0, 35.0)
    End Sub

    Private Sub btVenteQteMsg_Click(sender As Object, e As EventArgs) Handles btVenteQteMsg.Click
        aff.DisplayVente("Chaussures", defs.gGlobalOptions.MessageSolde, 2.0, 14.3)
    End Sub

    Private Sub btTotal_Click(sender As Object, e As EventArgs) Handles btTotal.Click
        aff.DisplayTotal(123.2)
    End Sub

    Private Sub btPrepMsg_Click(sender As Object, e As EventArgs) Handles btPrepMsg.Click
        ' Accented and symbol characters test how the display renders them; slots 1 to 3 match the
        ' three checkboxes used by DisplayMessage.
        aff.SetMessage(1, "Message 1: Démo", "é{[-|è`\çâêîôûä")
        aff.SetMessage(2, "Message 2: Démo", "ëïöü@°}£µù§~")
        aff.SetMessage(3, "Message 3: Démo", "Démo ligne 3_2")
    End Sub


    Private Sub btCloseCom_Click(sender As Object, e As EventArgs) Handles btCloseCom.Click
        aff.Dispose()
        aff = Nothing
        pnlAction.Enabled = False
    End Sub


    Private Sub btSelfTest_Click(sender As Object, e As EventArgs) Handles btSelfTest.Click
        aff.SelfTest()
    End Sub

    Private Sub btDisp_Click(sender As Object, e As EventArgs) Handles btDisp.Click
        Dim meth As cAfficheur.AffDisplayMethod

        ' AlterneTout is the fallback when neither Defile nor Tourne is checked.
        If rbDefile.Checked Then
            meth = cAfficheur.AffDisplayMethod.Defile
        ElseIf rbTourne.Checked Then
            meth = cAfficheur.AffDisplayMethod.Tourne
        Else
            meth = cAfficheur.AffDisplayMethod.AlterneTout
        End If

        aff.DisplayMessage(chkMsg1.Checked, chkMsg2.Checked, chkMsg3.Checked, meth)
    End Sub

    Private Sub frmTestAfficheur_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' aff is Nothing before Init or after Close COM, hence the check.
        If Not aff Is Nothing Then
            aff.Dispose()
        End If
    End Sub
End Class
