''' <summary>
''' Edits one salesperson (name, address, phones, store, active) for frmVendeursDet: the values
''' are written to theVendeur on OK only, and the caller saves them.
''' </summary>
Public Class frmVendeurEditDet
    Inherits Form

    Private tbNom As New TextBox, tbPrenom As New TextBox, tbAdresse As New TextBox, tbAdresse2 As New TextBox
    Private tbCP As New TextBox, tbVille As New TextBox, tbTel1 As New TextBox, tbTel2 As New TextBox
    Private cbMag As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private chkActif As New CheckBox With {.Text = "Actif", .AutoSize = True}
    ''' <summary>
    ''' OK has no DialogResult of its own: btOK_Click validates first and closes the form only when
    ''' the name is present. Cancel closes through its DialogResult.
    ''' </summary>
    Private WithEvents btOK As New Button With {.Text = "OK"}
    Private btCancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' The seller being edited. btOK_Click writes the edited values into it, and nothing is written
    ''' when the dialog is cancelled.
    ''' </summary>
    Public Property theVendeur As ECaisse.Vendeur

    Public Sub New()
        Text = "Vendeur"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(380, 330)
        ' Each row is 28 pixels below the last one, and the label sits 3 pixels lower to line up
        ' with its box. The empty label makes tbAdresse2 a second address line.
        Dim y = 12
        For Each p In {New KeyValuePair(Of String, Control)("Nom :", tbNom), New KeyValuePair(Of String, Control)("Prénom :", tbPrenom),
                       New KeyValuePair(Of String, Control)("Adresse :", tbAdresse), New KeyValuePair(Of String, Control)("", tbAdresse2),
                       New KeyValuePair(Of String, Control)("Code postal :", tbCP), New KeyValuePair(Of String, Control)("Ville :", tbVille),
                       New KeyValuePair(Of String, Control)("Téléphone 1 :", tbTel1), New KeyValuePair(Of String, Control)("Téléphone 2 :", tbTel2),
                       New KeyValuePair(Of String, Control)("Magasin :", cbMag)}
            Controls.Add(New Label With {.Text = p.Key, .Location = New Point(12, y + 3), .AutoSize = True})
            p.Value.SetBounds(110, y, 255, 21)
            Controls.Add(p.Value)
            y += 28
        Next
        ' After the nine rows, y is 12 + 9 × 28 = 264, so the checkbox sits under the store combo.
        chkActif.Location = New Point(110, y)
        Controls.Add(chkActif)
        btOK.SetBounds(204, 295, 75, 25) : btCancel.SetBounds(290, 295, 75, 25)
        Controls.Add(btOK) : Controls.Add(btCancel)
        AcceptButton = btOK : CancelButton = btCancel
        ' These caps are the only length limit: btOK_Click copies the Text values as they are.
        tbNom.MaxLength = 20 : tbPrenom.MaxLength = 20 : tbAdresse.MaxLength = 50 : tbAdresse2.MaxLength = 50
        tbCP.MaxLength = 10 : tbVille.MaxLength = 20 : tbTel1.MaxLength = 20 : tbTel2.MaxLength = 20
        tbNom.Name = "tbNom" : tbPrenom.Name = "tbPrenom" : tbVille.Name = "tbVille" : cbMag.Name = "cbMag"
        chkActif.Name = "chkActif" : btOK.Name = "btOK" : btCancel.Name = "btCancel"
    End Sub

    Public Overloads Function ShowDialog(ByVal v As ECaisse.Vendeur) As DialogResult
        theVendeur = v
        cbMag.DisplayMember = "raison_sociale"
        cbMag.ValueMember = "id"
        ' Only FournMag rows of type 2 are listed. DisplayMember and ValueMember are set before
        ' DataSource, so each item shows raison_sociale and SelectedValue gives its id.
        cbMag.DataSource = QueryTable("SELECT id, raison_sociale FROM FournMag WHERE type = 2 ORDER BY raison_sociale")
        tbNom.Text = v.nom : tbPrenom.Text = v.prenom : tbAdresse.Text = v.adresse : tbAdresse2.Text = v.adresse2
        tbCP.Text = v.cp : tbVille.Text = v.ville : tbTel1.Text = v.tel1 : tbTel2.Text = v.tel2
        ' An id of 0 marks a seller that has not been saved yet.
        If v.id = 0 Then
            ' A new seller starts active, in the current store.
            chkActif.Checked = True
            cbMag.SelectedValue = Global.Syvoza.slBase.defs.MyPoste.IdMag
        Else
            chkActif.Checked = v.actif
            cbMag.SelectedValue = v.idMag
        End If
        Return MyBase.ShowDialog()
    End Function

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ' The name is the only required field. It is stored trimmed, while the other fields are
        ' stored exactly as typed.
        If tbNom.Text.Trim.Length = 0 Then
            SyvozaMessage.Show("Le nom du vendeur est obligatoire.", "Vendeur")
            Return
        End If
        theVendeur.nom = tbNom.Text.Trim : theVendeur.prenom = tbPrenom.Text : theVendeur.adresse = tbAdresse.Text
        theVendeur.adresse2 = tbAdresse2.Text : theVendeur.cp = tbCP.Text : theVendeur.ville = tbVille.Text
        theVendeur.tel1 = tbTel1.Text : theVendeur.tel2 = tbTel2.Text
        theVendeur.actif = chkActif.Checked
        ' With no store selected, idMag keeps the value it already had.
        If cbMag.SelectedValue IsNot Nothing Then theVendeur.idMag = CInt(cbMag.SelectedValue)
        ' Setting DialogResult closes the modal form. The early Return above keeps it open.
        DialogResult = DialogResult.OK
    End Sub
End Class
