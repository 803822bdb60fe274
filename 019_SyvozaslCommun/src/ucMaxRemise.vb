' Edits a discount-limit setting held as a string. Initialize parses the string into a cMaxRemise
' and copies its values into the controls. Formule copies the controls back into that same object
' and returns its formatted string. Initialize must run before Formule, because max is created
' only in Initialize.
Imports Syvoza.slBase
Imports Syvoza.slTools

Public Class ucMaxRemise

    Private max As cMaxRemise

    Public Sub Initialize(ByVal strMaxRemise As String)
        max = New cMaxRemise(strMaxRemise)
        chkUseMaxRemise.Checked = max.UseMaxRemise
        tbMaxRemise.Value = max.MaxRemise
        tbPassword.Text = max.Password
        chkAllowMagChange.Checked = max.AllowMagChange
        tbMaxRemise2.Value = max.MaxRemise2
        tbPassword2.Text = max.Password2
        UpdateInterface()
        If MyPoste IsNot Nothing AndAlso MyPoste.IsCaisse Then
            chkAllowMagChange.Visible = False
        End If
    End Sub

    Public Function Formule() As String
        max.UseMaxRemise = chkUseMaxRemise.Checked
        max.MaxRemise = tbMaxRemise.Value
        max.Password = tbPassword.Text
        max.AllowMagChange = chkAllowMagChange.Checked
        max.MaxRemise2 = tbMaxRemise2.Value
        max.Password2 = tbPassword2.Text
        Return max.Format
    End Function

    Private Sub UpdateInterface()
        gbOpbMaxRemise.Enabled = chkUseMaxRemise.Checked
        gbOpbMaxRemise2.Enabled = chkUseMaxRemise.Checked
    End Sub

    Private Sub chkUseMaxRemise_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseMaxRemise.CheckedChanged
        UpdateInterface()
    End Sub

    Public ReadOnly Property isValid() As Boolean
        Get
            ' The control is valid when the second limit is at least the first. For example, 10
            ' and 15 passes, but 15 and 10 fails.
            Return (CDbl(tbMaxRemise2.Value) >= CDbl(tbMaxRemise.Value))
        End Get
    End Property

End Class
