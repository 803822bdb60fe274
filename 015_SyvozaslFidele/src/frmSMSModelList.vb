' Dialog that lists SMS models from the database and shows the selected model's text. It either
' builds an SMSBatch for sending or, in view-only mode, just manages models. ShowDialog prepares
' the controls and loads the list. Then the list and checkbox events keep the content box and
' buttons in step. After an OK close, the caller reads Result, which uses the list selection and
' the send date fixed by ValidateDialog.
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slBase

Public Class frmSMSModelList

    Private _modelList As New List(Of SMSModele)
    ''' <summary>
    ''' Stays Nothing unless ValidateDialog accepts a delayed send.
    ''' </summary>
    Private _dateEnvoi As Date = Nothing

#Region "Surcharges"
    ''' <summary>
    ''' DisplayMember and ValueMember are set before ReloadModelList binds the ListItem list, so
    ''' items show their name and SelectedValue yields the id.
    ''' </summary>
    Public Overloads Function ShowDialog(Optional ByVal sendSMSMode As Boolean = True) As DialogResult
        If Not sendSMSMode Then
            Me.Text = My.Resources.ModèlesDeSMS
            pnlSend.Visible = False
            btSend.Visible = False
            btCancel.Text = My.Resources.Fermer
        End If
        If Not String.IsNullOrEmpty(gSMSCode) Then lblNoAccount.Visible = False
        pnlDelaySend.Enabled = False
        dtpDate.Value = Now.Date
        dtpTime.Value = Now
        lstSMSModel.DisplayMember = "Value"
        lstSMSModel.ValueMember = "ID"
        tbBatchName.Text = Now.ToString
        ReloadModelList()
        Return MyBase.ShowDialog
    End Function
    Public Function Result() As SMSBatch
        ' The cast assumes a model is selected, which holds when btSend is enabled because the
        ' list is non-empty.
        Return New SMSBatch With {.idModele = CType(lstSMSModel.SelectedValue, Integer),
                                   .dateCreation = Now,
                                    .nom = tbBatchName.Text,
                                     .dateEnvoi = _dateEnvoi}
    End Function
#End Region

#Region "Private"
    Private Sub ReloadModelList()
        Using dc As New dcFidelDataContext(gDBConfigMgr.cxString)
            ' Loads every model, inactive ones included, so the inactive filter can run in memory
            ' after the context is disposed.
            _modelList = dc.SMSModele.ToList
        End Using
        FilterModelList()
        RefreshBt()
    End Sub
    Private Sub FilterModelList()
        If chkDisplayInactive.Checked Then
            lstSMSModel.DataSource = _modelList.Select(Function(c) New ListItem(c.nom, c.id)).ToList
        Else
            lstSMSModel.DataSource = _modelList.Where(Function(x) Not x.inactif).Select(Function(c) New ListItem(c.nom, c.id)).ToList
        End If
        ' Called explicitly because rebinding may leave the selection without the content box
        ' being updated.
        RefreshContent()
    End Sub
    Private Sub RefreshBt()
        btSend.Enabled = (lstSMSModel.Items.Count > 0 And Not String.IsNullOrEmpty(gSMSCode))
    End Sub
    Private Sub ValidateDialog()
        If String.IsNullOrEmpty(tbBatchName.Text) Then
            SyvozaMessage.Show(My.Resources.VousDevezEntrerUnNomPourLEnvoi, My.Resources.EnvoiDeSMS)
            ' Resetting DialogResult to None keeps the form open so the name can be entered.
            Me.DialogResult = DialogResult.None
        Else
            If chkDelaySend.Checked = True Then
                ' The picked day plus the time picker's hour and minute, with seconds dropped; for
                ' example, a day at midnight with a time of 14:30 gives that day at 14:30.
                _dateEnvoi = New Date(dtpDate.Value.Ticks).AddHours(dtpTime.Value.Hour).AddMinutes(dtpTime.Value.Minute)
                ' Compared with today's midnight, so an earlier hour today is still kept, while an
                ' earlier day falls back to no delay.
                If _dateEnvoi < Now.Date Then _dateEnvoi = Nothing
            End If
        End If
    End Sub
    Private Sub RefreshContent()
        If lstSMSModel.SelectedIndex < 0 Then
            txtSMSContent.Text = ""
            btEditSMSModel.Enabled = False
        Else
            ' Matches the bound id back to the loaded model to get its full content.
            Dim sM As SMSModele = _modelList.FirstOrDefault(Function(x) x.id = CType(lstSMSModel.SelectedValue, Integer))
            txtSMSContent.Text = sM.contenu
            btEditSMSModel.Enabled = True
        End If
    End Sub
#End Region

#Region "Events"
    Private Sub btSend_Click(sender As Object, e As EventArgs) Handles btSend.Click
        ValidateDialog()
    End Sub
    Private Sub chkDelaySend_CheckedChanged(sender As Object, e As EventArgs) Handles chkDelaySend.CheckedChanged
        pnlDelaySend.Enabled = chkDelaySend.Checked
    End Sub
    Private Sub chkDisplayInactive_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisplayInactive.CheckedChanged
        FilterModelList()
    End Sub
    Private Sub btEditSMSModel_Click(sender As Object, e As EventArgs) Handles btEditSMSModel.Click
        Using dlg As New frmSMSModelEdit
            ' Reloads only on OK so cancelled edits leave the list unchanged; -1 below asks for a
            ' new model.
            If dlg.ShowDialog(CType(lstSMSModel.SelectedValue, Integer)) = DialogResult.OK Then ReloadModelList()
        End Using
    End Sub
    Private Sub btAddSMSModel_Click(sender As Object, e As EventArgs) Handles btAddSMSModel.Click
        Using dlg As New frmSMSModelEdit
            If dlg.ShowDialog(-1) = DialogResult.OK Then ReloadModelList()
        End Using
    End Sub
    Private Sub lstSMSModel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSMSModel.SelectedIndexChanged
        RefreshContent()
    End Sub
#End Region

End Class
