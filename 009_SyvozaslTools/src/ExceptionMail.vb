Imports System.Net.Mail

''' <summary>
''' Shown for an unexpected error: the message, its details on demand, and the choice to send
''' the report to support (through the SMTP server set in the program's configuration,
''' system.net/mailSettings), to continue (OK) or to quit the program (Abort).
''' </summary>
Public Class ExceptionMail
    Inherits Form

    ''' <summary>
    ''' Used as the recipient of every report. It is also the From address whenever the sender text
    ''' typed by the user is not a mail address.
    ''' </summary>
    Public Const SupportAddress As String = "support@helpdesk.example"

    Protected WithEvents pbIcon As PictureBox
    Protected WithEvents lblMessage As Label
    Protected WithEvents lblSender As Label
    Protected WithEvents tbSender As TextBox
    Protected WithEvents lblComment As Label
    Protected WithEvents tbComment As TextBox
    Protected WithEvents lblStatus As Label
    Protected WithEvents btDetails As Button
    Protected WithEvents tbDetails As TextBox
    Protected WithEvents btSend As Button
    Protected WithEvents btContinue As Button
    Protected WithEvents btQuit As Button

    ''' <summary>
    ''' Set by ShowDialog(ex) so that btSend_Click can put the exception's type name in the subject.
    ''' The send path reads it, so the form is meant to be shown through that overload.
    ''' </summary>
    Private theException As Exception

    Public Sub New()
        ' Every control is placed at a fixed pixel position. The collapsed client height of 251 is
        ' the button row's bottom (214 + 25) plus a 12-pixel margin, and btDetails_Click depends
        ' on these numbers.
        pbIcon = New PictureBox With {.Name = "pbIcon", .Image = SystemIcons.Error.ToBitmap, .Location = New Point(12, 12), .Size = New Size(32, 32), .TabIndex = 0}
        lblMessage = New Label With {.Name = "lblMessage", .Location = New Point(52, 12), .Size = New Size(456, 48), .TabIndex = 1}
        lblSender = New Label With {.Name = "lblSender", .Text = "Expéditeur (adresse mail ou nom de la société) :", .Location = New Point(12, 68), .Size = New Size(496, 18), .TabIndex = 2}
        tbSender = New TextBox With {.Name = "tbSender", .Location = New Point(12, 88), .Size = New Size(496, 20), .TabIndex = 3}
        lblComment = New Label With {.Name = "lblComment", .Text = "Ce que vous faisiez au moment de l'erreur :", .Location = New Point(12, 114), .Size = New Size(496, 18), .TabIndex = 4}
        tbComment = New TextBox With {.Name = "tbComment", .Multiline = True, .ScrollBars = ScrollBars.Vertical, .Location = New Point(12, 134), .Size = New Size(496, 50), .TabIndex = 5}
        lblStatus = New Label With {.Name = "lblStatus", .Location = New Point(12, 190), .Size = New Size(496, 18), .ForeColor = Color.Blue, .TabIndex = 6}
        btDetails = New Button With {.Name = "btDetails", .Text = My.Resources.AfficherLesDétailsDeLErreur, .Location = New Point(12, 214), .Size = New Size(180, 25), .TabIndex = 7, .UseVisualStyleBackColor = True}
        btSend = New Button With {.Name = "btSend", .Text = "Envoyer", .Location = New Point(266, 214), .Size = New Size(75, 25), .TabIndex = 8, .UseVisualStyleBackColor = True}
        ' Continue returns OK and is also the CancelButton, so Esc closes the dialog as if
        ' Continue were pressed. Quit returns Abort, and the caller decides what quitting means.
        btContinue = New Button With {.Name = "btContinue", .Text = "Continuer", .DialogResult = DialogResult.OK, .Location = New Point(347, 214), .Size = New Size(75, 25), .TabIndex = 9, .UseVisualStyleBackColor = True}
        btQuit = New Button With {.Name = "btQuit", .Text = "Quitter", .DialogResult = DialogResult.Abort, .Location = New Point(428, 214), .Size = New Size(80, 25), .TabIndex = 10, .UseVisualStyleBackColor = True}
        ' Hidden at first and placed below the collapsed client area. ShowDialog fills its text,
        ' and that text also becomes the body of the mailed report.
        tbDetails = New TextBox With {.Name = "tbDetails", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Location = New Point(12, 247), .Size = New Size(496, 200), .Visible = False, .TabIndex = 11}
        Controls.AddRange(New Control() {pbIcon, lblMessage, lblSender, tbSender, lblComment, tbComment, lblStatus, btDetails, btSend, btContinue, btQuit, tbDetails})
        Me.Name = "ExceptionMail"
        Me.Text = My.Resources.DetailDeLErreur
        Me.ClientSize = New Size(520, 251)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.CancelButton = btContinue
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    ''' <summary>
    ''' Fills the message and the full exception text before showing the dialog. The value returned
    ''' is the one set by the button that closed it: OK for Continue or Esc, Abort for Quit.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal ex As Exception) As DialogResult
        theException = ex
        lblMessage.Text = ex.Message
        tbDetails.Text = cTools.GetFullExceptionText(ex)
        Return MyBase.ShowDialog()
    End Function

    Private Sub btDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDetails.Click
        ' The height toggles between 251 and 459. The value 459 is the details box's bottom (247 +
        ' 200) plus the same 12-pixel margin, so when the box is hidden it lies outside the client
        ' area.
        tbDetails.Visible = Not tbDetails.Visible
        btDetails.Text = If(tbDetails.Visible, My.Resources.CacherLesDétailsDeLErreur, My.Resources.AfficherLesDétailsDeLErreur)
        Me.ClientSize = New Size(520, If(tbDetails.Visible, 459, 251))
    End Sub

    Private Sub btSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSend.Click
        Dim from As String = tbSender.Text.Trim
        ' A sender that is empty or only blanks stops the send before any mail is built, and focus
        ' returns to the sender box.
        If from.Length = 0 Then
            SyvozaMessage.Show(My.Resources.VousDevezEntrerUneAdresseEmailValideOuUnNomDeSociétéDansLaCaseDeLExpéditeur, My.Resources.EnvoiDeMessage, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            tbSender.Focus()
            Exit Sub
        End If
        lblStatus.Text = My.Resources.MessageEnCoursDEnvoi
        ' Refresh paints the status at once. The send below runs synchronously on the UI thread,
        ' so without it the label would not update until the send returns.
        lblStatus.Refresh()
        Try
            Using msg As New MailMessage()
                ' A sender that cTools.IsEmail accepts becomes the From address. Any other text,
                ' e.g. "Dupont SA", is kept only as the display name over the support address.
                msg.From = New MailAddress(If(cTools.IsEmail(from), from, SupportAddress), from)
                msg.To.Add(SupportAddress)
                ' For example, a NullReferenceException gives a subject of the form "Erreur
                ' <product name> - NullReferenceException (<company code>)".
                msg.Subject = String.Format("Erreur {0} - {1} ({2})", Application.ProductName, theException.GetType.Name, defs.gCompanyCode)
                ' Sender, company and comment each take one CRLF-terminated line. A blank line
                ' follows, then the full exception text from the details box.
                msg.Body = String.Format("Expéditeur: {0}{1}Société: {2}{1}Commentaire: {3}{1}{1}{4}", from, vbCrLf, defs.gCompanyCode, tbComment.Text, tbDetails.Text)
                ' A SmtpClient built without arguments takes host, port and credentials from
                ' system.net/mailSettings. Using disposes the client and the message after the
                ' send.
                Using client As New SmtpClient()
                    client.Send(msg)
                End Using
            End Using
            lblStatus.Text = My.Resources.MessageEnvoyé
            ' Disabled only after a successful send, so the same report cannot be sent twice.
            ' After a failure the button stays enabled for a retry.
            btSend.Enabled = False
        Catch ex As Exception
            lblStatus.Text = My.Resources.ERREURDENVOI
            cTools.LogSyvozaException(My.Resources.ERREURDENVOI & vbCrLf & tbDetails.Text, ex)
            SyvozaMessage.Show(My.Resources.ERREURDENVOI, ex.Message, My.Resources.EnvoiDeMessage, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class

''' <summary>
''' Shown for a database (SQL) error: the message, its details on demand, and the choice to
''' continue (OK) or to quit the program (Abort).
''' </summary>
Public Class ExceptionSQL
    Inherits Form

    Protected WithEvents pbIcon As PictureBox
    Protected WithEvents lblMessage As Label
    Protected WithEvents lblContinue As Label
    Protected WithEvents btDetails As Button
    Protected WithEvents tbDetails As TextBox
    Protected WithEvents btContinue As Button
    Protected WithEvents btQuit As Button

    Public Sub New()
        pbIcon = New PictureBox With {.Name = "pbIcon", .Image = SystemIcons.Warning.ToBitmap, .Location = New Point(12, 12), .Size = New Size(32, 32), .TabIndex = 0}
        lblMessage = New Label With {.Name = "lblMessage", .Location = New Point(52, 12), .Size = New Size(456, 60), .TabIndex = 1}
        lblContinue = New Label With {.Name = "lblContinue", .Text = My.Resources.VousPouvezContinuerLOpérationEnAppuyantSurOK, .Location = New Point(52, 76), .Size = New Size(456, 20), .TabIndex = 2}
        btDetails = New Button With {.Name = "btDetails", .Text = My.Resources.AfficherLesDétailsDeLErreur, .Location = New Point(12, 104), .Size = New Size(180, 25), .TabIndex = 3, .UseVisualStyleBackColor = True}
        ' Continue is both the AcceptButton and the CancelButton, so Enter and Esc both return OK.
        btContinue = New Button With {.Name = "btContinue", .Text = My.Resources.TxtOK, .DialogResult = DialogResult.OK, .Location = New Point(347, 104), .Size = New Size(75, 25), .TabIndex = 4, .UseVisualStyleBackColor = True}
        btQuit = New Button With {.Name = "btQuit", .Text = "Quitter", .DialogResult = DialogResult.Abort, .Location = New Point(428, 104), .Size = New Size(80, 25), .TabIndex = 5, .UseVisualStyleBackColor = True}
        tbDetails = New TextBox With {.Name = "tbDetails", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Location = New Point(12, 137), .Size = New Size(496, 200), .Visible = False, .TabIndex = 6}
        Controls.AddRange(New Control() {pbIcon, lblMessage, lblContinue, btDetails, btContinue, btQuit, tbDetails})
        Me.Name = "ExceptionSQL"
        Me.Text = "Erreur de base de données"
        ' 141 is the button row's bottom (104 + 25) plus 12. The 349 used in btDetails_Click is
        ' the details box's bottom (137 + 200) plus 12.
        Me.ClientSize = New Size(520, 141)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.AcceptButton = btContinue
        Me.CancelButton = btContinue
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    Public Overloads Function ShowDialog(ByVal ex As Exception) As DialogResult
        lblMessage.Text = ex.Message
        tbDetails.Text = cTools.GetFullExceptionText(ex)
        Return MyBase.ShowDialog()
    End Function

    Private Sub btDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDetails.Click
        tbDetails.Visible = Not tbDetails.Visible
        btDetails.Text = If(tbDetails.Visible, My.Resources.CacherLesDétailsDeLErreur, My.Resources.AfficherLesDétailsDeLErreur)
        Me.ClientSize = New Size(520, If(tbDetails.Visible, 349, 141))
    End Sub

End Class
