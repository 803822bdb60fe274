' Lets the user pick, add, edit and delete MentionFacture rows through a single LINQ to SQL data
' context. InitData must run first: it opens the context, seeds row 0 if the table is empty, and
' binds the combo box, and until then the idMentionFacture setter does nothing. Each selection
' change reloads the label from the database and raises MentionFactureChanged. The buttons run the
' add, change and delete routines, which each submit at once, and the context lives until the
' control is disposed.
Imports Syvoza.slTools
Imports Syvoza.slConnect

Public Class ucMentionFacture
    Private db As dcCommunDataContext
    Public Sub InitData()
        db = New dcCommunDataContext(slConnect.defs.gDBConfigMgr.cxString)
        If db.MentionFacture.Count = 0 Then     'Remplir la table des mentions avec une mention vide si besoin
            ' Identity insert lets the seeded row take id 0, the value the other routines treat as
            ' no mention. The row is only added to an empty table, so it is never duplicated.
            db.ExecuteCommand("SET IDENTITY_INSERT MentionFacture ON;insert into mentionfacture (id, nom, mention) values (0, '<Aucune>', '');SET IDENTITY_INSERT MentionFacture OFF")
        End If
        cbMention.DisplayMember = "nom"
        cbMention.ValueMember = "id"
        ' The data source is set last because binding can raise SelectedValueChanged, and that
        ' handler already uses db.
        cbMention.DataSource = db.MentionFacture.GetNewBindingList
    End Sub
    Public Property idMentionFacture() As Integer
        Get
            Return cbMention.SelectedValue
        End Get
        Set(ByVal value As Integer)
            If db Is Nothing Then Exit Property     'Control non initialisé
            Dim mf As MentionFacture = (From m In db.MentionFacture Where m.id = value).FirstOrDefault
            If mf Is Nothing Then
                ' An unknown id, for example 42 with no matching row, falls back to 0, the seeded
                ' empty entry.
                value = 0
            Else
                lblMention.Text = mf.mention
            End If
            cbMention.SelectedValue = value
        End Set
    End Property

    Private Sub AddMention()
        Dim nom As String = ""
        Dim mention As String = ""
        Dim mf As MentionFacture

        ' Keeps asking while the name matches an existing row; returning Nothing abandons the
        ' whole add.
        Do
            nom = cTools.GetInput(My.Resources.NomDeLaMention, 25)
            If nom Is Nothing Then Exit Sub
            mf = (From m In db.MentionFacture Where m.nom = nom).FirstOrDefault
            If mf IsNot Nothing Then SyvozaMessage.Show(My.Resources.CeNomDeMentionExisteDéjà, My.Resources.MentionsFactures)
        Loop While mf IsNot Nothing
        mention = cTools.GetMultilineInput(My.Resources.TexteDeLaMention, 500)
        If mention IsNot Nothing Then
            mf = New MentionFacture With {.nom = nom, .mention = mention}
            db.MentionFacture.InsertOnSubmit(mf)
            ' SubmitChanges writes the row and fills mf.id with the generated identity, which the
            ' rebind and the selection below depend on.
            db.SubmitChanges()
            cbMention.DataSource = db.MentionFacture.GetNewBindingList
            cbMention.SelectedValue = mf.id
        End If
    End Sub
    Private Sub ChangeMention()
        Dim mention As String = ""

        ' Id 0 is the seeded empty entry and is never edited.
        If idMentionFacture = 0 Then Exit Sub
        mention = cTools.GetMultilineInput(My.Resources.ModificationDeLaMention & cbMention.Text, lblMention.Text)
        ' Cancelled or unchanged text needs no database write.
        If mention Is Nothing OrElse mention = lblMention.Text Then Exit Sub
        Dim id As Integer = idMentionFacture
        db.MentionFacture.First(Function(m) m.id = id).mention = mention
        db.SubmitChanges()
        lblMention.Text = mention
    End Sub
    Private Sub DeleteMention()
        If idMentionFacture = 0 Then Exit Sub
        Dim id As Integer = idMentionFacture
        ' The delete goes ahead only when at most one FournMag row refers to this mention;
        ' otherwise a message is shown and nothing changes.
        If (From f In db.FournMag Where f.idMentionFacture = idMentionFacture).Count <= 1 Then
            db.MentionFacture.DeleteOnSubmit(db.MentionFacture.First(Function(m) m.id = id))
            db.SubmitChanges()
            cbMention.SelectedValue = 0
        Else
            SyvozaMessage.Show(My.Resources.CetteMentionEstUtiliséeParUnAutreClient, "")
        End If
    End Sub
    Private Sub ucMentionFacture_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If db IsNot Nothing Then
            ' The control owns this data context and releases it when the control is disposed.
            db.Dispose()
        End If
    End Sub

    Public Event MentionFactureChanged As EventHandler(Of EventArgs)
    Private Sub cbMention_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbMention.SelectedValueChanged
        ' This runs for every selection change, including ones made by code, so the label is
        ' updated before subscribers are notified. The id is read first: an Object compared
        ' inside the query has no translation to SQL.
        Dim id As Integer = idMentionFacture
        lblMention.Text = db.MentionFacture.First(Function(m) m.id = id).mention
        RaiseEvent MentionFactureChanged(sender, e)
    End Sub

    Private Sub btAddMention_Click(sender As Object, e As EventArgs) Handles btAddMention.Click
        AddMention()
    End Sub
    Private Sub btChangeMention_Click(sender As Object, e As EventArgs) Handles btChangeMention.Click
        ChangeMention()
    End Sub
    Private Sub btDeleteMention_Click(sender As Object, e As EventArgs) Handles btDeleteMention.Click
        DeleteMention()
    End Sub
End Class
