' Records a voucher against an entry chosen from the FournMags rows whose type is DestType.Client.
' Opening the dialog loads that list into cbMairie. F8 or btOK runs ValidateForm, which checks the
' fields and writes an AvAc credit flagged isBonMairie, then a BonMairie row pointing to it. It
' then reloads the caisse data and closes with OK. btNewMairie opens frmMairie and reselects the
' new entry.
Imports Syvoza.slBase
Imports Syvoza.slCaisse
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmBonMairie
  Inherits slBase.frmBaseDlg

  ''' <summary>
  ''' Because this shadows rather than overrides, the icon and list are set up only when the dialog
  ''' is opened through a frmBonMairie reference.
  ''' </summary>
  Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult
    SetIcon(My.Resources.mairie_32)
    RefreshMairies()
    Return MyBase.ShowDialog
  End Function

  Private Sub RefreshMairies()
    ' Binding happens inside the Using block, so the deferred query runs while the context is
    ' still open.
    Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
      Dim mairies = From m In dc.FournMags _
               Where m.type = CInt(DestType.Client) _
               Select New With {.id = m.id, .raison_sociale = m.raison_sociale}
      With cbMairie
        .DisplayMember = "raison_sociale"
        .ValueMember = "id"
        .DataSource = mairies
      End With
      cbMairie.RefreshCols()
    End Using

  End Sub

  ''' <summary>
  ''' On any failed check it returns with DialogResult unset, so the dialog stays open for
  ''' correction.
  ''' </summary>
  Private Sub ValidateForm()
    Dim c As Control
    For Each c In Controls.Cast(Of Control)().Concat(GroupBox2.Controls.Cast(Of Control)())
      ' Direct children of the form are scanned, then the fields placed inside GroupBox2.
      If c.Name.StartsWith("tb") AndAlso c.Text.Trim.Length = 0 Then
        SyvozaMessage.Show(My.Resources.ErrorTousLesChampsSontObligatoires, My.Resources.TitleErreurDeSaisie)
        c.Select()
        Return
      End If
    Next

    ' A SelectedIndex of -1 means no entry is chosen, so the lookup below has a valid key.
    If cbMairie.SelectedIndex < 0 Then
      SyvozaMessage.Show(My.Resources.ErrorTousLesChampsSontObligatoires, My.Resources.TitleErreurDeSaisie)
      cbMairie.Select()
      Return
    End If

    Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
      ' First throws if no row matches, but the key comes from the list loaded from this same
      ' table.
      Dim fournisseur = (From f In dc.FournMags _
                         Where f.id = cbMairie.SelectedValue).First

      Dim avoir As New AvAc
      With avoir
        .idMag = slBase.defs.MyPoste.IdMag
        .montant = CDec(tbMontant.Value)
        .client = tbNumBon.Text
        .dateAvAc = Now.Date
        .idTicket = 0
        .idArt = -1
        ' The adresse2 line is added only when it is non-empty. The double line break after the
        ' contact separates the supplier details from the customer details.
        .obs = _
              String.Format("Bon : {0}{1}", tbNumBon.Text, vbCrLf) & _
              String.Format("Montant initial:{0}{1}", tbMontant.Text, vbCrLf) & _
              String.Format("Adresse: {0}{1}", fournisseur.adresse, vbCrLf) & _
              If(Len(fournisseur.adresse2) = 0, "", String.Format("         {0}{1}", fournisseur.adresse2, vbCrLf)) & _
              String.Format("Code P: {0}{1}", fournisseur.code_postal, vbCrLf) & _
              String.Format("Ville: {0}{1}", fournisseur.ville, vbCrLf) & _
              String.Format("Téléphone: {0}{1}", fournisseur.telephone1, vbCrLf) & _
              String.Format("Contact: {0}{1}{2}", fournisseur.responsable, vbCrLf, vbCrLf) & _
              String.Format("Client: {0}{1}", tbNomClient.Text, vbCrLf) & _
              String.Format("Téléphone: {0}{1}", tbTelClient.Text, vbCrLf)
        .isBonMairie = True
      End With
      dc.AvAcs.InsertOnSubmit(avoir)
      ' This first submit has to come before the BonMairie is built, because the voucher record
      ' links to avoir.id.
      dc.SubmitChanges()

      Dim bon As New BonMairie
      bon.idMag = slBase.defs.MyPoste.IdMag
      bon.numero = tbNumBon.Text
      bon.montantInitial = CDec(tbMontant.Value)
      bon.montantRestant = CDec(tbMontant.Value)
      ' A new voucher starts with nothing invoiced, and its remaining amount equals the initial
      ' amount.
      bon.montantFacture = 0
      bon.IdClientMairie = fournisseur.id
      bon.nomClient = tbNomClient.Text
      bon.telClient = tbTelClient.Text
      bon.dateSaisie = Now.Date
      ' avoir.id is read here, so the AvAc must already be submitted above. With id 42 this stores
      ' "_42_".
      bon.avoirs = String.Format("_{0}_", avoir.id)
      dc.BonMairies.InsertOnSubmit(bon)
      dc.SubmitChanges()

      slCaisse.Defs.caisseDataMgr.RefreshDataFromDB()

      ' Setting DialogResult on a modal form closes it and returns OK to the caller.
      Me.DialogResult = Windows.Forms.DialogResult.OK

    End Using

  End Sub

  Private Sub frmBonMairie_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    ' Enter is turned into Tab only for controls whose tab order lies between tbNumBon and
    ' tbTelClient. Handled stops the Enter itself from being processed.
    If e.KeyChar = vbCr AndAlso _
    Me.ActiveControl.TabIndex >= tbNumBon.TabIndex AndAlso _
    Me.ActiveControl.TabIndex <= tbTelClient.TabIndex Then
      SendKeys.Send(vbTab)
      e.Handled = True
    End If
  End Sub

  Private Sub frmBonMairie_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    If e.KeyCode = Keys.F8 Then
      ' Moving focus to btOK first makes the field being edited lose focus before validation runs.
      Me.ActiveControl = btOK
      ValidateForm()
      e.Handled = True
    End If

  End Sub

  Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
    ValidateForm()
  End Sub

  Private Sub btNewMairie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNewMairie.Click
    Using f As New frmMairie

      ' The list is reloaded so the new entry exists before its id is selected.
      If f.ShowDialog = Windows.Forms.DialogResult.OK Then
        RefreshMairies()
        cbMairie.SelectedValue = f.IdMairie
      End If

    End Using
  End Sub
End Class
