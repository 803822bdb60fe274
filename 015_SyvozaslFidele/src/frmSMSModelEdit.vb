' Creates or edits one SMS template through a data context, and can mark it as the global default
' template read from IdModelSMSBonAchat. Callers open it with ShowDialog(id). -1 queues a new
' record, and any other id loads that record into the fields. OK writes the name and content and
' submits them, then updates the global option. Keyword buttons insert placeholders, and the text
' handler counts characters and SMS parts.
Imports Syvoza.slConnect
Imports System.Text.RegularExpressions

Public Class frmSMSModelEdit
    Inherits slBase.frmBaseDlg

    ''' <summary>
    ''' One context per dialog, which tracks ModelInfo, so SubmitChanges in the OK handler writes
    ''' both edits and a queued insert.
    ''' </summary>
    Private ReadOnly db As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)

    Private Property ModelInfo As SMSModele

    ''' <summary>
    ''' Whether the model was the default when opened; the OK handler compares it with the checkbox
    ''' to decide whether the global option changes.
    ''' </summary>
    Private _isDefaultSMSModel As Boolean

#Region "Methodes"
    Overloads Function ShowDialog(ByVal idModel As Integer) As DialogResult

        Dim idmodele As Integer = idModel ' pour passage en argument dans expression lambda

        If idmodele = -1 Then
            ModelInfo = New SMSModele
            ' The record is only inserted on SubmitChanges, and activation is disabled because a
            ' new template has nothing to toggle yet.
            db.SMSModele.InsertOnSubmit(ModelInfo)
            btActivation.Enabled = False
        Else
            ModelInfo = (From x In db.SMSModele() Where x.id = idmodele).FirstOrDefault
            tbModelName.Text = ModelInfo.nom
            txtSMSContent.Text = ModelInfo.contenu
            btActivation.Text = IIf(ModelInfo.inactif, "Activer", "Désactiver")

            If slCommun.defs.gGlobalOptions.IdModelSMSBonAchat = idmodele Then
                chkModelBA.Checked = True
                _isDefaultSMSModel = True
            End If
        End If

        'remplissage de la liste des keywords
        lstKeywords.ValueMember = "ID"
        lstKeywords.DisplayMember = "Value"
        lstKeywords.DataSource = defs.SMSKeywordList

        Return MyBase.ShowDialog()
    End Function

    Private Sub AddKeywordToContent()

        ' Inserts the selected keyword's displayed text, wrapped in angle brackets, at the caret;
        ' with the caret at 3 in "Hello", "<X>" goes between "Hel" and "lo".
        txtSMSContent.Text = txtSMSContent.Text.Insert(txtSMSContent.SelectionStart, "<" & lstKeywords.Text & ">")
    End Sub
#End Region

#Region "Events"

    Private Sub btActivation_Click(sender As System.Object, _
                                   e As System.EventArgs) Handles btActivation.Click

        'Le bouton sert soit à désactiver soit à ractiver
        ModelInfo.inactif = Not (ModelInfo.inactif)
        btActivation.Text = IIf(ModelInfo.inactif, "Activer", "Désactiver")

    End Sub


    Private Sub btOK_Click(sender As System.Object, _
                           e As System.EventArgs) Handles btOK.Click

        If String.IsNullOrEmpty(txtSMSContent.Text) OrElse _
            String.IsNullOrEmpty(tbModelName.Text) Then

            slTools.SyvozaMessage.Show(My.Resources.VousDevezEntrerTousLesÉlémentsDuSMS,
                                       My.Resources.EditionDeModèleDeSMS)
            ' Resetting DialogResult cancels the close, so the user can complete the fields.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ModelInfo.contenu = txtSMSContent.Text
        ModelInfo.nom = tbModelName.Text

        ' Submitting first means the id read below belongs to the saved row.
        db.SubmitChanges()

        ' Checked and already default clears the option only if the model is now inactive; checked
        ' and not default makes it default; unchecked and formerly default clears it to 0.
        If chkModelBA.Checked Then
            If _isDefaultSMSModel Then
                If ModelInfo.inactif Then
                    slCommun.defs.gGlobalOptions.IdModelSMSBonAchat = 0
                    slCommun.defs.gGlobalOptions.Save()
                End If
            Else
                slCommun.defs.gGlobalOptions.IdModelSMSBonAchat = ModelInfo.id
                slCommun.defs.gGlobalOptions.Save()
            End If
        Else
            If _isDefaultSMSModel Then
                slCommun.defs.gGlobalOptions.IdModelSMSBonAchat = 0
                slCommun.defs.gGlobalOptions.Save()
            End If
        End If

    End Sub

    Private Sub btAddKeywork_Click(sender As System.Object, e As System.EventArgs) Handles btAddKeywork.Click
        AddKeywordToContent()
    End Sub

    Private Sub lstKeywords_DoubleClick(sender As Object, e As System.EventArgs) Handles lstKeywords.DoubleClick
        AddKeywordToContent()
    End Sub
#End Region

    Private Sub txtSMSContent_TextChanged(sender As Object, e As System.EventArgs) Handles txtSMSContent.TextChanged

        ' Bracketed segments are left out of the count; "Hi [x] there" counts 9 characters.
        Dim reg As String = "(?<=)(\[.*?\])(?=)"
        Dim countedText As String = txtSMSContent.Text

        countedText = Regex.Replace(countedText, reg, "")
        ' Each line break counts as one character instead of two.
        countedText = countedText.Replace(vbCrLf, vbCr)

        Dim nbrcars As Integer = countedText.Length
        lblNbrCars.Text = nbrcars.ToString
        ' Integer division gives one message per started block of 160, e.g. 170 characters give
        ' (170 - 1) \ 160 + 1 = 2.
        lblNbrSMS.Text = String.Format("({0} SMS)", (nbrcars - 1) \ 160 + 1)

    End Sub
End Class
