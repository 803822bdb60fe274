Imports Syvoza.slTools
Imports Syvoza.slConnect.defs
Imports Syvoza.slSQL

''' <summary>
''' Backup options of the database, through serverMgr: the folder where backups are looked for
''' (registry "BackupDirectory" of the database, the one the restore (-r) opens), the recovery
''' model (simple: no log backups), the last backups and the sizes, and shrinking the files.
''' </summary>
Public Class frmBackupOptions
    Inherits Syvoza.slBase.frmBaseDlg

    Private tbDirectory As TextBox
    Private WithEvents btBrowse As Button
    Private chkSimple As CheckBox
    Private lblInfo As Label
    Private WithEvents btShrink As Button
    Private WithEvents btOK As Button
    Private WithEvents btCancel As Button

    Public Sub New()
        Dim lblDirectory As New Label With {.Location = New Point(12, 15), .Size = New Size(170, 20), .TabIndex = 0, .Text = "Répertoire des sauvegardes :"}
        tbDirectory = New TextBox With {.Location = New Point(185, 12), .Size = New Size(280, 20), .TabIndex = 1}
        btBrowse = New Button With {.Location = New Point(470, 10), .Size = New Size(30, 24), .TabIndex = 2, .Text = "..."}
        chkSimple = New CheckBox With {.Location = New Point(12, 44), .Size = New Size(488, 20), .TabIndex = 3,
            .Text = "Mode de récupération simple (pas de sauvegarde du journal)"}
        lblInfo = New Label With {.Location = New Point(12, 72), .Size = New Size(488, 72), .TabIndex = 4}
        btShrink = New Button With {.Location = New Point(12, 152), .Size = New Size(160, 27), .TabIndex = 5, .Text = "Réduire la base"}
        btOK = New Button With {.Location = New Point(320, 152), .Size = New Size(87, 27), .TabIndex = 6, .Text = "OK"}
        btCancel = New Button With {.Location = New Point(413, 152), .Size = New Size(87, 27), .TabIndex = 7, .Text = "Annuler", .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {lblDirectory, tbDirectory, btBrowse, chkSimple, lblInfo, btShrink, btOK, btCancel})
        ClientSize = New Size(512, 191)
        Text = "Options de sauvegarde"
        CancelButton = btCancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' Registry section shared with the options dialog: "DB" followed by the database name, so each
    ''' database keeps its own backup folder.
    ''' </summary>
    Private ReadOnly Property Section() As String
        Get
            Return "DB" & gDBConfigMgr.database
        End Get
    End Property

    ''' <summary>
    ''' Hides the base ShowDialog so the form is filled first: the stored folder, or a Backup folder
    ''' under the start-up path when none is stored, then the server is switched to the
    ''' administrator login for this database before ShowInfo queries it.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        tbDirectory.Text = GetSetting("Syvoza", Section, "BackupDirectory", Application.StartupPath & "\Backup")
        SetServerToSA(gDBConfigMgr.database)
        ShowInfo()
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Rebuilds the info label from three server queries; it runs on opening and again after a
    ''' shrink, so the sizes shown are current.
    ''' </summary>
    Private Sub ShowInfo()
        Dim db As String = gDBConfigMgr.database
        Dim last As Date = serverMgr.LastDataBackupDate(db)
        ' The log size is divided by 1024 while the database size is shown as returned, and a last
        ' backup date of Date.MinValue is shown as "aucune" (none).
        lblInfo.Text = String.Format("Base {0} : {1:0.0} Mo (journal {2:0.0} Mo)" & vbCrLf & "Dernière sauvegarde des données : {3}",
            db, serverMgr.DatabaseSize(db), serverMgr.LogFileSize(db) / 1024, If(last = Date.MinValue, "aucune", last.ToString("g")))
    End Sub

    Private Sub btBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btBrowse.Click
        ' The browser starts at the folder already typed, so the user picks from there.
        Using dlg As New FolderBrowserDialog
            dlg.SelectedPath = tbDirectory.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then tbDirectory.Text = dlg.SelectedPath
        End Using
    End Sub

    ''' <summary>
    ''' Any return code other than noError shows the server manager's last error, and the info is
    ''' refreshed either way.
    ''' </summary>
    Private Sub btShrink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btShrink.Click
        Cursor.Current = Cursors.WaitCursor
        If serverMgr.ShrinkDB(gDBConfigMgr.database) <> SqlDefinitions.SQLRetCodeEnum.noError Then
            SyvozaMessage.Show("Erreur lors de la réduction de la base", serverMgr.LastError, Text)
        End If
        Cursor.Current = Cursors.Default
        ShowInfo()
    End Sub

    ''' <summary>
    ''' Stores the trimmed folder in the per-database section and applies the recovery model from
    ''' the checkbox, simple when ticked, before closing with OK.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        SaveSetting("Syvoza", Section, "BackupDirectory", tbDirectory.Text.Trim)
        serverMgr.ChangeRecoveryModel(gDBConfigMgr.database, chkSimple.Checked)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
