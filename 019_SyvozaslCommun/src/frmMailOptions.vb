' Loads the workstation's mail-sending settings (sender address and display name, SMTP server and
' port, authentication and SSL) from MyPoste into the form's controls when the dialog opens, and
' writes them back through SaveOptions. SaveOptions runs both for OK and for the test button, so a
' test send commits the edited values to MyPoste even if the dialog is later cancelled. The test
' asks for a recipient, shows a status window during the send, and reports success or the returned
' exception.
Imports System.Data.OleDb
Imports Syvoza.slTools
Imports Syvoza.slTools.SyvozaMessage
Imports Syvoza.slBase.defs

Public Class frmMailOptions

    Public Overloads Function ShowDialog() As DialogResult
        ' The panel starts disabled, and setting the checkbox below raises CheckedChanged only
        ' when its value changes, so the panel stays disabled unless authentication is on.
        pnlAuth.Enabled = False
        tbEmail.Text = MyPoste.MailSender
        tbNom.Text = MyPoste.MailSenderClearName
        tbSMTP.Text = MyPoste.SMTPServer
        tbSMTPPort.Text = MyPoste.SMTPPort
        chkUseAuthentification.Checked = MyPoste.SMTPUseAuth
        tbUser.Text = MyPoste.SMTPUser
        tbPass.Text = MyPoste.SMTPPass
        chkUseSSL.Checked = MyPoste.SMTPUseSSL
        Return MyBase.ShowDialog()
    End Function

    Private Function SaveOptions() As Boolean

        ' The port is checked before any field is written, so a bad port leaves MyPoste untouched
        ' and reports failure to both callers.
        If Not cTools.IsInteger(tbSMTPPort.Text) Then
            SyvozaMessage.Show(My.Resources.LePortSMTPDoitÊtreUnNombreEntier, My.Resources.TxtErreurDeSaisie)
            Return False
        End If

        MyPoste.MailSender = tbEmail.Text
        MyPoste.MailSenderClearName = tbNom.Text
        MyPoste.SMTPServer = tbSMTP.Text
        MyPoste.SMTPPort = tbSMTPPort.Text
        MyPoste.SMTPUseAuth = chkUseAuthentification.Checked
        MyPoste.SMTPUser = tbUser.Text
        MyPoste.SMTPPass = tbPass.Text
        MyPoste.SMTPUseSSL = chkUseSSL.Checked
        Return True
    End Function


    Private Sub TestMailSend()
        If SaveOptions() Then
            Dim sTo As String = cTools.GetInput(My.Resources.EmailDuDestinataire, 256)
            ' A Nothing result from the input prompt ends the test without sending.
            If sTo Is Nothing Then Return
            Dim stat As New frmStatus()
            stat.Show(My.Resources.TestDEnvoiEnCours)
            ' SendMail returns its failure as an exception value instead of throwing; Nothing
            ' means the send went through.
            Dim ex As Exception = cMailSend.SendMail(sTo, My.Resources.TestDEnvoiSyvoza, My.Resources.MessageDeTestDesParamètresDEnvoiDeMails, Nothing, "", False)
            stat.Hide()
            stat.Dispose()
            If ex Is Nothing Then
                SyvozaMessage.Show(My.Resources.LEnvoiDuMailÀRéussiVeuillezVérifierQueVousLAvezBienReçu, My.Resources.Succès)
            Else
                SyvozaMessage.Show(My.Resources.EchecDeLEnvoiDuMail, ex.ToString, My.Resources.EchecDeLEnvoiDuMail)
            End If
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' Setting DialogResult back to None keeps the dialog open when validation fails.
        If Not SaveOptions() Then DialogResult = Windows.Forms.DialogResult.None
    End Sub

    Private Sub chkUseAuthentification_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseAuthentification.CheckedChanged
        pnlAuth.Enabled = chkUseAuthentification.Checked
    End Sub

#Region "SEND"

    Private Sub btTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTest.Click
        TestMailSend()
    End Sub

#End Region

End Class
