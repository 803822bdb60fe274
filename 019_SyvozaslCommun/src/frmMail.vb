' Sends mail through an SMTP server whose settings come from MyPoste, and provides a dialog for
' writing one message. cMailSend.SendMail builds and sends a single message and hands back any
' failure as a return value. SendMailsWithAttachements first asks for the subject and body, then
' calls SendMail once for each document. frmMail collects recipients, typed in or picked from a
' lazily filled address list, and calls the same SendMail. When the form closes, it deletes its
' attachment file.
Imports Syvoza.slCommun
Imports System.Net.Mail

Imports Syvoza.slConnect
Imports Syvoza.slTools.cTools
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slTools
Imports C1.Data

Namespace Global.Syvoza.slCommun
''' <summary>
''' Helper class for mail sending.
''' </summary>
Public Class cMailSend
  ''' <summary>
  ''' Sends a mail.
  ''' </summary>
  ''' <param name="destination">Destination address</param>
  ''' <param name="subject">Mail subject</param>
  ''' <param name="message">Mail body</param>
  ''' <param name="fileName">Filename to attach to the mail. Can be empty.</param>
  ''' <param name="copyTo">Additional recipient(s)</param>
  ''' <returns>An exception if an error occurs, null otherwise.</returns>
  Public Shared Function SendMail(ByVal destination As String, ByVal subject As String, ByVal message As String, Optional ByVal fileName As String = Nothing, _
                          Optional ByVal copyTo As String = "", Optional ByVal isBodyHtml As Boolean = False) As Exception

    ' A missing sender address is thrown as a SyvozaException, not returned, so callers must
    ' handle both a thrown exception and a returned one.
    If (Len(MyPoste.MailSender.Trim) = 0) Then
      Throw New SyvozaException(My.Resources.VosParamètresDeMailsDoiventÊtreConfigurésDansLesOptions)
    End If

    ' Disposing the message also disposes its attachments, which frees the attached file's handle
    ' so frmMail can delete it afterwards.
    Using mail As New MailMessage
      Try

        If (String.IsNullOrEmpty(MyPoste.MailSenderClearName)) Then
          mail.From = New MailAddress(MyPoste.MailSender.Trim())
        Else
          mail.From = New MailAddress(MyPoste.MailSender.Trim(), MyPoste.MailSenderClearName)
        End If

        If (destination.Contains(";")) Then
          Dim tabDestinataires As String() = destination.Split(";"c)
          For Each Destinataire As String In tabDestinataires
            If (Destinataire.Trim().Length <> 0) Then mail.To.Add(Destinataire.Trim())
          Next
        Else
          mail.To.Add(destination)
        End If

        ' copyTo defaults to "", so no CC is added unless the caller passes a value.
        If (copyTo.Length <> 0) Then
          mail.CC.Add(copyTo)
        End If

        mail.Subject = subject
        mail.Priority = MailPriority.Normal
        mail.IsBodyHtml = isBodyHtml
        mail.BodyEncoding = System.Text.Encoding.Default
        mail.Body = message

        If (Not String.IsNullOrEmpty(fileName)) Then
          mail.Attachments.Add(New Attachment(fileName))
        End If

        ' The 10000 ms timeout caps each send attempt at ten seconds. Because default credentials
        ' are turned off, the client sends no credentials at all unless SMTPUseAuth is set.
        Using smtp As New SmtpClient
          smtp.Host = MyPoste.SMTPServer
          smtp.Port = MyPoste.SMTPPort
          smtp.EnableSsl = MyPoste.SMTPUseSSL
          smtp.Timeout = 10000
          smtp.UseDefaultCredentials = False

          If (MyPoste.SMTPUseAuth) Then
            smtp.Credentials = New System.Net.NetworkCredential(MyPoste.SMTPUser, MyPoste.SMTPPass)
          End If

          smtp.Send(mail)
        End Using

        Return Nothing

      Catch E As Exception
        ' Errors from address parsing, a missing attachment file or the SMTP exchange all come
        ' back here as the return value instead of being thrown.
        Return E
      End Try
    End Using

  End Function

  ''' <summary>
  ''' Sends multiple emails.
  ''' </summary>
  ''' <param name="elems">Elements to process. elems.Key MUST be a valid mail address</param>
  ''' <returns>An empty string if no error occured, an error string otherwise.</returns>
  Public Shared Function SendMailsWithAttachements(ByVal elems As Dictionary(Of String, List(Of String)),
                                                   Optional ByRef subject As String = "",
                                                   Optional ByRef message As String = "") As String
    Dim errors As String = ""

    ' The Finally block hides the status form on every exit path, including the early return when
    ' the user cancels the content dialog.
    Dim sf As New frmStatus
    Try
      Using f As New frmMailContent
        f.Subject = subject
        f.Message = message
        ' Cancelling returns Nothing rather than an error string, and the ByRef subject and
        ' message are left unchanged.
        If (f.ShowDialog = DialogResult.Cancel) Then Return Nothing
        ' Writes the edited text back through the ByRef parameters, so the caller can reuse it.
        subject = f.Subject
        message = f.Message
      End Using

      sf.DisplayImage = Syvoza.slTools.frmStatus.StatusImageEnum.siEnvoiMail
      sf.Show(My.Resources.EnvoisEnCours)

      ' Each document goes out as its own mail, so a key with two file names gets two separate
      ' messages. Failures are collected per message and do not stop the loop.
      For Each kvp As KeyValuePair(Of String, List(Of String)) In elems
        If Not IsEmail(kvp.Key) Then
          errors &= My.Resources.EnvoiDuMailÀ & kvp.Key & My.Resources.MailInvalide & vbCrLf
        Else
          For Each docName As String In kvp.Value
            Dim err As Exception = SendMail(kvp.Key, subject, message, docName)

            If (Not err Is Nothing) Then
              errors &= My.Resources.EnvoiDuMailÀ & kvp.Key & My.Resources.Échoué & vbCrLf
              errors &= err.Message & vbCrLf
            End If
          Next
        End If
      Next

      Return errors
    Finally
      sf.Hide()
    End Try

  End Function

  ''' <summary>
  ''' Verify if specified elements are filled or not into the mail config.
  ''' </summary>
  Public Shared Function CheckMailConfigFilled() As Boolean
    ' Only the sender address and the SMTP server are checked; the port and credentials are not.
    Return ((Not String.IsNullOrEmpty(MyPoste.MailSender.Trim())) AndAlso
            (Not String.IsNullOrEmpty(MyPoste.SMTPServer)))
  End Function
End Class
''' <summary>
''' La fenêtre d'envoi de mail par email
''' </summary>
Public Class frmMail
  ''' <summary>
  ''' Path of the file to attach. It is deleted when the form closes.
  ''' </summary>
  Private attachementFile As String
  ''' <summary>
  ''' Stays Nothing until the first recipient selection. FormClosing uses it to tell whether DSMail
  ''' was created.
  ''' </summary>
  Private dvMail As C1.Data.C1DataView = Nothing
  Private DSMail As C1.Data.C1DataSet

  Public WriteOnly Property Destination() As String
    Set(ByVal Value As String)
      textTo.Text = Value
    End Set
  End Property

  Sub New(ByVal msg As String)
    InitializeComponent()
    Me.textMsg.Text = msg
    tbStatus.Text = My.Resources.LeDocumentPDFEstAttachéÀLEmailEtPrêtÀÊtreEnvoyé
  End Sub

  Sub New(ByVal subject As String, ByVal filename As String)
    InitializeComponent()

    Me.textSubject.Text = subject
    Me.attachementFile = filename

    tbStatus.Text = My.Resources.LeDocumentPDFEstAttachéÀLEmailEtPrêtÀÊtreEnvoyé
  End Sub

  Private Sub frmMail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    MyBase.SetIcon(My.Resources.mail_write_16)

    ' If a recipient has already been set through Destination, focus starts on the subject
    ' instead.
    If (Me.textTo.Text.Length) Then
      Me.ActiveControl = Me.textSubject
      Me.textSubject.SelectAll()
    Else
      Me.ActiveControl = Me.textTo
      Me.textTo.SelectAll()
    End If
  End Sub

  ''' <summary>
  ''' Permet d'envoyer un mail
  ''' </summary>
  Private Sub SendMail()
    If (Me.textTo.Text.Length = 0) Then
      SyvozaMessage.Show(My.Resources.VousDevezEntrerLesDestinatairesDeLEMail, My.Resources.TxtErreurDeSaisie)
      Exit Sub
    End If

    Me.butnSendMail.Enabled = False
    Me.tbStatus.Text = My.Resources.EnvoiEnCours
    ' Lets the disabled button and the status text repaint before the blocking send starts.
    Application.DoEvents()
    Dim E As Exception
    Try
      ' cMailSend.SendMail can throw as well as return an exception, so the Catch merges both into
      ' E.
      E = cMailSend.SendMail(Me.textTo.Text.Trim, Me.textSubject.Text.Trim, Me.textMsg.Text, Me.attachementFile, "")
    Catch ex As Exception
      E = ex
    End Try

    If (E Is Nothing) Then
      Me.Close()
    Else
      ' A FormatException comes from parsing a malformed address. It gets its own message and
      ' clears the status, while other errors are shown in full in the status box.
      If (Not E.GetType Is GetType(System.FormatException)) Then
        Me.tbStatus.Text = My.Resources.ErreurDEnvoiDuMessage & vbCrLf & GetFullExceptionText(E)
      Else
        SyvozaMessage.Show(My.Resources.AdresseEmailInvalide, My.Resources.ErreurDeSaisie)
        Me.tbStatus.Text = ""
      End If
    End If

    ' Only reached when sending fails, because a successful send has already closed the form.
    Me.butnSendMail.Enabled = True
  End Sub

  ''' <summary>
  ''' Built on demand so the address list is only loaded if the user opens the selection dialog.
  ''' </summary>
  Private Sub InitEmailList()
    DSMail = New C1.Data.C1DataSet()
    DSMail.CaseSensitive = False
    DSMail.DataLibrary = "slDataLibrary"
    DSMail.DataSetDef = "DSMail"
    DSMail.EnforceConstraints = False
    DSMail.FillOnRequest = False
    DSMail.Locale = New System.Globalization.CultureInfo("fr-FR")
    DSMail.Name = "DSMail"
    DSMail.SchemaClassName = "Syvoza.slDataLibrary.DataClass"

    dvMail = New C1.Data.C1DataView()
    dvMail.DataSet = DSMail
    dvMail.Sort = "description"
    dvMail.TableName = "Mail"

    DSMail.Fill()
  End Sub

  Private Sub SelectDest()
    If dvMail Is Nothing Then InitEmailList()

    Using dlg As New frmMailSel
      dlg.DSMail = DSMail
      dlg.dvMail = dvMail

      If dlg.ShowDialog(My.Resources.SélectionDesDestinataires, dvMail, "fullDesc", "id") <> Windows.Forms.DialogResult.OK Then
        Exit Sub
      End If

      ' dlg.Result is passed through SubstringAfter with " (" and any trailing ')' characters are
      ' trimmed before the text is added as an address.
      AddDest(SubstringAfter(dlg.Result, " (").TrimEnd(")"c))
    End Using
  End Sub

  Private Sub AddDest(ByVal addr As String)

    ' Uses ';' as the separator because that is what cMailSend.SendMail splits on.
    If (Me.textTo.Text.Length()) Then Me.textTo.Text &= ";"

    Me.textTo.Text &= addr
  End Sub

  Private Sub butnSendMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnSendMail.Click
    SendMail()
  End Sub

  Private Sub frmMail_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Deletion errors are swallowed, so a locked or already missing file does not stop the form
    ' from closing.
    If Me.attachementFile IsNot Nothing AndAlso Me.attachementFile.Length Then
      Try
        My.Computer.FileSystem.DeleteFile(Me.attachementFile)
      Catch ex As Exception

      End Try

    End If

    If Not Me.dvMail Is Nothing Then
      DSMail.Clear()
      Me.dvMail.Dispose()
      Me.DSMail.Dispose()
    End If
  End Sub

  Private Sub btSelectDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSelectDest.Click
    SelectDest()
  End Sub

  Private Sub btMailOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMailOpt.Click
    Using frmMailCfg As New frmMailOptions()
      frmMailCfg.ShowDialog()
    End Using
  End Sub

  Protected Overrides Sub SaveDialogOptions()
    MyBase.SaveDialogOptions()

    ' The subject and body are saved under the keys "MailTitle" and "MailMessage" and read back by
    ' LoadDialogOptions.
    gDialogOptMgr.SetOption(Me, "MailTitle", Me.textSubject.Text)
    gDialogOptMgr.SetOption(Me, "MailMessage", Me.textMsg.Text)
  End Sub

  Protected Overrides Sub LoadDialogOptions()
    MyBase.LoadDialogOptions()

    Me.textSubject.Text = gDialogOptMgr.GetOption(Me, "MailTitle", "")
    Me.textMsg.Text = gDialogOptMgr.GetOption(Me, "MailMessage", "")

  End Sub

End Class : End Namespace
