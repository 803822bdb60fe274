' Checks the typed contact email with cTools.IsEmail and saves it with the company name through
' cAdminTools.UpdateContact, otherwise warns and keeps the dialog open.
Imports Syvoza.slTools

''' --------------------------------------------------------------------------------------------
''' <summary>Formulaire de saisie de l'adresse mail de contact</summary>
''' --------------------------------------------------------------------------------------------
Public Class frmAdminInfo

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>Validation de la saisie et fermeture du formulaire</summary>
    ''' --------------------------------------------------------------------------------------------
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btOK.Click
        If Not cTools.IsEmail(tbMail.Text) Then
            SyvozaMessage.Show("Veuillez entrer une adresse email de contact valide.", "Informations client")
            ' Resetting the result to None stops a modal form from closing, so the user can
            ' correct the address.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        Else
            ' The company text is passed unchecked, so it may be empty.
            cAdminTools.UpdateContact(tbCompany.Text, tbMail.Text)
        End If
    End Sub
End Class
