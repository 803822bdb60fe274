''' <summary>
''' The import options: the folder of categ.dat, the folder of the till files (that folder when
''' empty) and whether a failing file stops the import. OK saves them in ImportConfig.xml.
''' </summary>
Public Class frmOptions

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        txtRootDir.Text = importOptMgr.opt.rootDir
        txtCaisseDir.Text = importOptMgr.opt.caisseDir
        chkStopOnError.Checked = importOptMgr.opt.stopOnFatalError
    End Sub

    Private Sub btRootDir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btRootDir.Click
        ChooseDir(txtRootDir)
    End Sub

    Private Sub btCaisseDir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCaisseDir.Click
        ChooseDir(txtCaisseDir)
    End Sub

    Private Sub ChooseDir(ByVal txt As TextBox)
        Using dlg As New FolderBrowserDialog
            dlg.SelectedPath = txt.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txt.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        If txtRootDir.Text.Trim() = "" Then
            SyvozaMessage.Show("Indiquez le répertoire du fichier categ.dat.", "Options")
            Exit Sub
        End If
        importOptMgr.opt.rootDir = txtRootDir.Text.Trim()
        importOptMgr.opt.caisseDir = txtCaisseDir.Text.Trim()
        importOptMgr.opt.stopOnFatalError = chkStopOnError.Checked
        importOptMgr.SaveOptions()
        DialogResult = DialogResult.OK
    End Sub

End Class
