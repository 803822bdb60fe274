' Dialog for editing which access rights each of four levels holds and the password for each
' level. On load it fills a grid with one row per right, ticks each level column from
' gAccessRights, and copies the stored passwords into four text boxes. On OK or F8, SaveData
' checks the passwords and asks to reconfirm a changed level-1 password. It then writes the grid
' and passwords back into gAccessRights, and SaveAccessRights stores all four levels through the
' StoreAccess procedure. Any failed check sets DialogResult to None, which keeps the dialog open.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class frmAccess
    Inherits Syvoza.slBase.frmBaseDlg

    ''' <summary>
    ''' Members double as grid column indexes, and the loops index columns directly by an
    ''' AccessLevel value, so L1 to L4 must sit at the same numbers as Level1 to Level4.
    ''' </summary>
    Private Enum colDef
        accessStr
        L1
        L2
        L3
        L4
        id
    End Enum

    ''' <summary>
    ''' Level-1 password as loaded, kept so SaveData can tell whether it was edited and ask for
    ''' confirmation.
    ''' </summary>
    Private oldAdminPass As String = ""

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Hides the base ShowDialog so the icon is set before every display.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        Me.SetIcon(My.Resources.Access_16)
        Return MyBase.ShowDialog()
    End Function

    Private Sub frmAccess_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AccessStrings As New Hashtable
        Dim access As UserAccess
        Dim lvl As AccessLevel
        Dim i As Integer

        Me.HelpIndex = HelpPage.GestiondesAcces
        cAccessRightsMgr.GetAccessRightStrings(AccessStrings)

        ' Hashtable keys come out in no fixed order, which is why the grid is sorted once filled.
        For Each access In AccessStrings.Keys
            Dim row As C1.Win.C1FlexGrid.Row = Me.fgAccess.Rows.Add
            row.Item(colDef.id) = access
            row.Item(colDef.accessStr) = AccessStrings.Item(access)
        Next

        For lvl = AccessLevel.Level1 To AccessLevel.Level4
            ' Row 0 is the grid's header row, so data rows run from 1 to Count - 1.
            For i = 1 To Me.fgAccess.Rows.Count - 1
                Me.fgAccess(i, lvl) = gAccessRights.HasAccess(lvl, Me.fgAccess(i, colDef.id))
            Next
        Next

        ' Sorting after the ticks are filled is fine because rows move whole, keeping each id with
        ' its ticks.
        Me.fgAccess.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, colDef.accessStr)

        Me.fgAccess.AutoSizeCols()
        Me.fgAccess.Select(1, 1)

        oldAdminPass = gAccessRights.GetPassword(AccessLevel.Level1)

        Me.tbPass1.Text = Me.oldAdminPass
        Me.tbPass2.Text = gAccessRights.GetPassword(AccessLevel.Level2)
        Me.tbPass3.Text = gAccessRights.GetPassword(AccessLevel.Level3)
        Me.tbPass4.Text = gAccessRights.GetPassword(AccessLevel.Level4)
    End Sub

    ''' <summary>
    ''' The command is built once and its parameters are only changed for levels 2 to 4. Level 1
    ''' always gets MaxRightsValue, not its RightsTable entry.
    ''' </summary>
    Private Sub SaveAccessRights()
        Dim proc As New cProcExec("StoreAccess")

        'On sauve d'abord le mot de passe.
        proc.AddParam("level", AccessLevel.Level1)
        proc.AddParam("password", gAccessRights.PassTable(AccessLevel.Level1), 8, ParameterDirection.Input)
        proc.AddParam("rights", gAccessRights.MaxRightsValue)

        proc.Exec()

        'Ensuite pour chaque nv de droits
        For lvl As AccessLevel = AccessLevel.Level2 To AccessLevel.Level4
            proc.ChangeParamValue("level", lvl)
            proc.ChangeParamValue("password", CStr(gAccessRights.PassTable(lvl)))
            proc.ChangeParamValue("rights", gAccessRights.RightsTable(lvl))

            proc.Exec()
        Next

        proc.Dispose()
        proc = Nothing
    End Sub

    Private Sub SaveData()
        Dim lvl As AccessLevel
        Dim i As Integer

        'On vérifie les mots de passe
        If ((Me.tbPass1.Text.Length = 0) Or _
        (Me.tbPass2.Text.Length = 0) Or _
        Me.tbPass3.Text.Length = 0) Or Me.tbPass4.Text.Length = 0 Then

            SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUnMotDePassePourTousLesNiveauxDUtilisation, My.Resources.TitleGestionDesAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
            Me.DialogResult = Windows.Forms.DialogResult.None

            Exit Sub
        End If

        ' The case-insensitive comparison rejects "Abc" and "aBC" as the same password, while the
        ' later check against oldAdminPass is case-sensitive.
        If ((Me.tbPass1.Text.ToLower = Me.tbPass2.Text.ToLower) Or _
        (Me.tbPass1.Text.ToLower = Me.tbPass3.Text.ToLower) Or _
        (Me.tbPass1.Text.ToLower = Me.tbPass4.Text.ToLower) Or _
        (Me.tbPass2.Text.ToLower = Me.tbPass3.Text.ToLower) Or _
        (Me.tbPass2.Text.ToLower = Me.tbPass4.Text.ToLower) Or _
        Me.tbPass3.Text.ToLower = Me.tbPass4.Text.ToLower) Then

            SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerDesMotsDePasseDifferentsPourChaqueNiveau, My.Resources.TitleGestionDesAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
            Me.DialogResult = Windows.Forms.DialogResult.None

            Exit Sub
        End If

        'On vérifie que le mot de passe admin n'a pas été changé.
        'S'il l'a été, on demande la confirmation.
        If Me.oldAdminPass <> Me.tbPass1.Text Then
            ' Entry is hidden, and the typed value must match tbPass1 exactly, case included.
            Using dlg As New frmEnterName
                With dlg
                    .SetDescription(My.Resources.TxtVeuillezConfirmerLeMotDePasseDeNiveau1)
                    .HideEntry = True
                    If .ShowDialog(My.Resources.TitleChangementDeMotDePasse) = Windows.Forms.DialogResult.Cancel Then
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Exit Sub
                    End If

                    If .Result <> Me.tbPass1.Text Then
                        SyvozaMessage.Show(My.Resources.ErrorLeMotDePasseDeNiveau1NeCorrespondPasACeluiEntrePour, My.Resources.TitleGestionDesAcces, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Hand)
                        Me.DialogResult = Windows.Forms.DialogResult.None

                        Exit Sub
                    End If
                End With
            End Using
        End If

        'On sauve les droits:
        For lvl = AccessLevel.Level1 To AccessLevel.Level4
            For i = 1 To Me.fgAccess.Rows.Count - 1
                gAccessRights.SetAccess(lvl, Me.fgAccess(i, colDef.id), Me.fgAccess(i, lvl))
            Next
        Next

        'On sauve les mots de passe
        gAccessRights.ChangePassword(AccessLevel.Level1, Me.tbPass1.Text)
        gAccessRights.ChangePassword(AccessLevel.Level2, Me.tbPass2.Text)
        gAccessRights.ChangePassword(AccessLevel.Level3, Me.tbPass3.Text)
        gAccessRights.ChangePassword(AccessLevel.Level4, Me.tbPass4.Text)

        'Puis on écrit les droits dans la base de données
        Me.SaveAccessRights()
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click

        Me.SaveData()

    End Sub

    Private Sub frmAccess_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F8 stands in for the OK button only while that button is enabled and visible.
        ' DialogResult is set first so that a failed check in SaveData can reset it to None.
        If e.KeyCode = Keys.F8 Then
            If Me.btOK.Enabled AndAlso Me.btOK.Visible Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.SaveData()
            End If
        End If
    End Sub

End Class
