' Dialog that takes a shortcut letter, a description and a date range, and registers them through
' gDateShortcutMgr; the dialog stays open whenever validation or registration fails.
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools


Public Class frmAddShortcut

  Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
    If tbKey.Text.Length = 0 Then
      SyvozaMessage.Show(My.Resources.TxtVousDevezEntrerUneLettreDeRaccourcis, My.Resources.TitleErreur)
      ' Resetting DialogResult to None keeps the dialog open after the error message.
      DialogResult = DialogResult.None
      Exit Sub
    End If
    ' Only the first character is checked and passed on, so any later characters are ignored.
    If Char.IsLetter(tbKey.Text(0)) = False Then
      SyvozaMessage.Show(My.Resources.TxtSeulesLesLettresSontAccepteesEnTantQueRaccourcis, My.Resources.TitleErreur)
      DialogResult = DialogResult.None
      Exit Sub
    End If

    ' A False result means the shortcut already exists; the dates are passed as short-date
    ' strings.
    If gDateShortcutMgr.AddShortcut(tbKey.Text(0), tbDesc.Text, CDate(dtpDu.Value).ToShortDateString, CDate(dtpAu.Value).ToShortDateString) = False Then
      SyvozaMessage.Show(My.Resources.TxtCeRaccourcisExisteDeja, My.Resources.TitleErreur)
      DialogResult = DialogResult.None
      Exit Sub
    End If
  End Sub

  Private Sub frmAddShortcut_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    ' Both pickers start at today, so the default range is a single day.
    dtpDu.Value = Now
    dtpAu.Value = Now
  End Sub

  Private Sub frmAddShortcut_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress
    If e.KeyChar = ChrW(Keys.Enter) Then
      ' Enter advances focus only within the tbKey to dtpAu tab range; outside that range the key
      ' stays unhandled.
      If ActiveControl.TabIndex >= tbKey.TabIndex AndAlso ActiveControl.TabIndex <= dtpAu.TabIndex Then
        SelectNextControl(ActiveControl, True, True, False, False)
        e.Handled = True
      End If
    End If
  End Sub
End Class
