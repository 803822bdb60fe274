Imports Syvoza.slBase

''' <summary>
''' Asks for a password before a protected command; OK only when the password opens an access
''' level (gAccessRights, as Admin checks it).
''' </summary>
Public Class frmPass

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        If gAccessRights.ChangeLevel(tbPassword.Text) Then
            Me.DialogResult = DialogResult.OK
        Else
            lblError.Visible = True
            tbPassword.SelectAll()
            tbPassword.Focus()
        End If
    End Sub
End Class
