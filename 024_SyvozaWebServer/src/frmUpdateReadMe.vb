''' <summary>
''' Modal update notice: ShowDialog puts the version into a resource format string, inserts the
''' message as RTF, then shows the form.
''' </summary>
Public Class frmUpdateReadMe


    Public Overloads Function ShowDialog(latestVersion As String, message As String) As System.Windows.Forms.DialogResult

        Me.lblNewVersion.Text = String.Format(My.Resources.FormatingUneMiseAJourDeLApplicationSyvozaDetailEstDisponible, latestVersion)
        Me.rtbMessage.SelectedRtf = message

        Return MyBase.ShowDialog()

    End Function

End Class
