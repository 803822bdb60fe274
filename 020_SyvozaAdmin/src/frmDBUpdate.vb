' Dialog that upgrades the database schema one version at a time and then refreshes the postal
' code table. ShowDialog reads the current and target versions into two fields and sets the
' instruction text. The update button calls UpdateDB, which runs one SQL script per version step,
' each in its own frmDosExec window. It records every version reached, loads postal codes if none
' are stored, and notifies the workstations of the new version. UpdateCPData replaces all postal
' codes from a downloaded semicolon-separated file, and F12 also triggers it.
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slSQL
Imports Syvoza.slDosExec
Imports Microsoft.VisualBasic.FileIO
Imports C1.Win.C1Input
Imports Syvoza.slConfigMgr

''' <summary>
''' Gestion de la mise à jour de la DB
''' </summary>
Public Class frmDBUpdate
    Inherits Syvoza.slBase.frmBaseDlg

    'Données membres
    Private startVersion As Integer
    ''' <summary>
    ''' The start and target versions are set by ShowDialog; UpdateDB reads the target again from
    ''' the input box, so the user can change it before updating.
    ''' </summary>
    Private endVersion As Integer

    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr

    'Ctor
    Public Sub New()

        InitializeComponent()
    End Sub

    'Affiche la boite de dialogue
    Overloads Function ShowDialog() As Windows.Forms.DialogResult
        Me.lblDBVersion.Text = slCommun.Utils.DBVersion
        Me.tbFinalVersion.Value = slConnect.defs.COMPATIBLE_DATABASE_VERSION
        Me.HelpIndex = HelpPage.Gestion_de_la_base_de_données
        ' If parsing fails, the fields keep their previous values, which are 0 on first display;
        ' that gives a difference of 0, the "no update needed" text and a disabled button.
        Try
            Me.startVersion = Integer.Parse(Me.lblDBVersion.Text)
            Me.endVersion = CType(Me.tbFinalVersion.Value, Integer)
        Catch ex As Exception
            'Ne rien faire
        End Try

        Select Case Me.endVersion - Me.startVersion

            Case 0
                Me.lblSteps.Text = My.Resources.TxtAucuneMiseAJourNEstNecessaire
                Me.btUpdate.Enabled = False

            Case 1
                Me.lblSteps.Text = My.Resources.TxtCliquezSurLeBoutonDeMiseAJourPourMettreVotreBaseDeDonnee + vbCrLf + _
                                    My.Resources.TxtUneFenetreVaSOuvrirPermettantDeSuivreLeProcessusEtDe + vbCrLf + _
                                    My.Resources.TxtLorsqueLeProcessusEstTermineFermezCetteFenetre

            Case Is > 1
                Me.lblSteps.Text = My.Resources.TxtCliquezSurLeBoutonDeMiseAJourPourMettreVotreBaseDeDonnees + vbCrLf + _
                                    My.Resources.TxtLaMiseANiveauSeFeraVersionParVersionUneFenetreVaSOuvrir + vbCrLf + _
                                    My.Resources.TxtLorsquUnProcessusEstTermineFermezLaFenetreDeSuiviLa

            ' A negative difference leaves the instruction text unchanged and the button enabled.
            Case Else

        End Select

        Return MyBase.ShowDialog()
    End Function

    Private Sub UpdateDB()
        tr.TraceFunctionEntry(False)
        Try
            Me.endVersion = CType(Me.tbFinalVersion.Value, Integer)
        Catch ex As Exception
            SyvozaMessage.Show("Valeur invalide", "Erreur de saisie", SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
            tr.TraceFunctionExit()
            Exit Sub
        End Try

        ' This also rejects a target equal to the start, so at least one script always runs past
        ' this point.
        If Me.startVersion >= Me.endVersion Then
            SyvozaMessage.Show("La version de destination doit être supérieure à la version de départ!", "Erreur de saisie", _
                               SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
            tr.TraceFunctionExit()
            Exit Sub
        End If

        tr.TraceVar("startVersion", Me.startVersion, TraceLevel.Verbose)
        tr.TraceVar("endVersion", Me.endVersion, TraceLevel.Verbose)

        Dim commands As New cKeyedList
        ' For example, 384 to 502 runs 384to385, 385to386, 386to500, 500to501 and 501to502. Any
        ' step starting from 386 to 499 is replaced by the single 386to500 script, and setting i
        ' to 499 makes Next resume at 500.
        For i As Integer = Me.startVersion To Me.endVersion - 1

            Dim startFrom As Integer = i
            Dim endAt As Integer = i + 1 'Versions de 2 en 2 ...
            If startFrom >= 386 And startFrom < 500 Then
                startFrom = 386
                endAt = 500
                i = 499
            End If

            Dim scriptname As String = String.Format("{0}to{1}.sql", startFrom, endAt)
            Dim command As String = cAdminTools.GetSQLScriptCommand(scriptname, True)
            tr.TraceVar("Commande", command, TraceLevel.Verbose)

            ' The list holds only this step's command, because it is cleared after each success,
            ' so each frmDosExec window runs exactly one script.
            commands.Add(String.Format("Mise à jour: {0} à {1}", startFrom, endAt), command)
            Using dlg As New frmDosExec
                dlg.ShowDialog(commands)
                ' The script command is cleaned up as soon as the window closes, whether or not
                ' the step failed.
                cAdminTools.CleanSqlScriptCommand(scriptname)

                If dlg.HasError Then
                    SyvozaMessage.Show(String.Format(My.Resources.ErrorLePassageDeLaVersion0ALaVersion1AEchoueContactezSyvoza, startFrom, endAt),
                                       My.Resources.TitleErreurDeMiseAJour, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
                    tr.TraceFunctionExit()
                    Exit Sub
                End If
                'Sauvegarder le n° de la version en cours
                cMiscOpt.SetOption("Database", CType(endAt, String))
                commands.Clear()
                tr.TraceMsg("Passage à la version " + CStr(endAt), TraceLevel.Verbose)
            End Using

        Next

        'Mettre à jour les codes postaux stockés en DB: celà permet 
        'd'utiliser le code postal pour identifier une ville
        Using db As New dcAdminDataContext(gDBConfigMgr.cxString)
            'Est-ce que des codes postaux sont stockés en DB?
            If db.CodePostals.Count = 0 Then
                Me.UpdateCPData()
            End If
        End Using

        Dim asmInfo As New AssemblyInfo

        SyvozaMessage.Show(My.Resources.TxtVotreBaseDeDonneesAEteMiseAJourAvecSuccesALaVersion & Me.endVersion, _
                           My.Resources.TxtLesPostesDeTravailVontEtreAutomatiquementNotifiesPour & asmInfo.ShortVersion, _
                           "Mise à jour")

        'Il est nécessaire de notifier tous les postes de travail de la nouvelle version de la DB
        Using proc As New cProcExec("SetPosteReqVersion")
            ' The target version sent is the application assembly's short version, not the
            ' database version number endVersion.
            proc.AddParam("idPoste", 0)
            proc.AddParam("version", asmInfo.ShortVersion, 10, ParameterDirection.Input)
            proc.Exec()
        End Using

        ' The dialog closes with OK only after every step has succeeded; each error path above
        ' exits with the dialog still open.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

        tr.TraceFunctionExit()

    End Sub

    Private Sub UpdateCPData()
        'Mettre à jour les codes postaux stockés en DB:
        'ils sont ensuite utilisés, sur demande, pour remplir le champ ville
        Dim fname As String = Application.StartupPath + "\" + "cp.csv"
        Dim frmStatus As New frmStatus
        frmStatus.DisplayImage = frmStatus.StatusImageEnum.NoImage
        Try
            ' Any leftover file is removed first, because the two-argument DownloadFile overload
            ' refuses to overwrite an existing file.
            If My.Computer.FileSystem.FileExists(fname) = True Then
                My.Computer.FileSystem.DeleteFile(fname)
            End If

            frmStatus.Show("Téléchargement des codes postaux, veuillez patienter ...")
            Dim downloadAddress As String = "http://downloads.example/transfer/insee.csv"
            My.Computer.Network.DownloadFile(downloadAddress, fname)

            Using tfp As New TextFieldParser(fname)
                Dim currentRow As String()
                tfp.TextFieldType = FieldType.Delimited
                tfp.SetDelimiters(";")
                tfp.TrimWhiteSpace = True

                Using db As New dcAdminDataContext(gDBConfigMgr.cxString)
                    db.Connection.Open()
                    db.Transaction = db.Connection.BeginTransaction()
                    'Effacer les codes postaux actuels: Cela permet de repartir d'une base propre et
                    'limite de facto les risques de doublons
                    frmStatus.Show("Effacement des anciens codes postaux, veuillez patienter ...")
                    ' The delete is submitted before any row is read, within a transaction that is
                    ' committed only once all rows are inserted.
                    db.CodePostals.DeleteAllOnSubmit(From cp In db.CodePostals Select cp)
                    ' The delete is sent inside the open transaction, so other connections only
                    ' see it once the commit at the end succeeds.
                    db.SubmitChanges()
                    'Ajouter/mettre à jour les code postaux
                    frmStatus.Show("Mise à jour des codes postaux, veuillez patienter ...")
                    While Not tfp.EndOfData
                        currentRow = tfp.ReadFields()
                        ' Column 0 holds the town and column 1 the code, which is converted to
                        ' Integer, so "01000" is stored as 1000. A row with fewer than two fields
                        ' or a non-numeric code throws, and control skips the commit and goes
                        ' straight to the catch.
                        db.CodePostals.InsertOnSubmit(New CodePostal With {.code = CType(currentRow(1), Integer),
                          .ville = currentRow(0)})
                        ' DoEvents keeps the status window responsive during the long insert loop.
                        Application.DoEvents()
                    End While
                    db.SubmitChanges()
                    db.Transaction.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Failures are only shown to the user; the method returns normally, so UpdateDB goes
            ' on to its success message.
            MessageBox.Show(ex.ToString)
        Finally
            ' The downloaded file is removed whether or not the import succeeded.
            If My.Computer.FileSystem.FileExists(fname) = True Then
                My.Computer.FileSystem.DeleteFile(fname)
            End If
        End Try
        frmStatus.Hide()
        frmStatus.Dispose()

    End Sub

    Private Sub btUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpdate.Click
        Me.UpdateDB()
    End Sub

    Private Sub frmDBUpdate_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F12 reloads the postal codes on demand, even when the table already holds data.
        If e.KeyCode = Keys.F12 Then
            Me.UpdateCPData()
        End If
    End Sub
End Class
