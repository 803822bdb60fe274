' Lets the user merge two loyalty cards. Both grids list the same cards: the card picked on the
' left is removed and the card picked on the right is kept. SearchFidel loads the cards into both
' grids in the same order, optionally only those whose surname starts with the filter text.
' Because the rows match, duplicate filtering can hide the same rows in each grid. Selecting a row
' fills the detail labels on that side, and Merge folds one card into the other in a single
' transaction and then reloads the grids.
Imports C1.Win.C1FlexGrid
Imports Syvoza.slTools
Imports Syvoza.slConnect.defs

Public Class frmMergeFidel

    ''' <summary>
    ''' Set while SearchFidel refills the grids, so the selection and option handlers do not query
    ''' the database for each added row or filter a half-filled grid.
    ''' </summary>
    Dim searching As Boolean = False

    Private Sub frmMergeFidel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call Clean()
        ' Column 0 stays in the grid, hidden, because row selection, double-click and Merge read
        ' the card id from it.
        fgFidel.Cols(0).Visible = False 'Ref Client
        fgFidel2.Cols(0).Visible = False 'Ref Client
        fgFidel.Cols(3).Visible = False 'CP
        fgFidel2.Cols(3).Visible = False 'CP
    End Sub

    Private Sub Clean()
        ' Setting Rows.Count to 1 keeps only the header row and drops every card row.
        fgFidel.Rows.Count = 1
        lblCardNum.Text = ""
        lblAdr.Text = ""
        lblCP.Text = ""
        lblVille.Text = ""
        lblDateCrea.Text = ""
        lblMag.Text = ""
        fgFidel2.Rows.Count = 1
        lblCardNum2.Text = ""
        lblAdr2.Text = ""
        lblCP2.Text = ""
        lblVille2.Text = ""
        lblDateCrea2.Text = ""
        lblMag2.Text = ""
    End Sub

    Private Sub SearchFidel()
        searching = True
        Call Clean()
        fgFidel.Redraw = False
        fgFidel2.Redraw = False
        Using dc As New dcFidelDataContext(gDBConfigMgr.cxString)
            ' Sorting by name, first name, postcode and then id puts identical people on adjacent
            ' rows, which IsDuplicate relies on by comparing each row only with the next one.
            Dim clts = From f In dc.CarteFidel Order By f.nom, f.prenom, f.cp, f.id Select New With {f.id, f.nom, f.prenom, f.cp}
            ' An empty filter lists every card; otherwise only cards whose surname begins with the
            ' typed text are listed.
            If (tbFilter.Text.Length > 0) Then
                clts = (From dt In clts Where dt.nom.StartsWith(tbFilter.Text))
            End If

            For Each Client In clts
                Dim r As Row = fgFidel.Rows.Add
                r(0) = Client.id
                r(1) = Client.nom
                r(2) = Client.prenom
                r(3) = Client.cp

                ' Both grids get identical rows in identical order, so the same row index means
                ' the same card on both sides.
                Dim r2 As Row = fgFidel2.Rows.Add
                r2(0) = Client.id
                r2(1) = Client.nom
                r2(2) = Client.prenom
                r2(3) = Client.cp
            Next
        End Using

        fgFidel.Redraw = True
        fgFidel2.Redraw = True

        fgFidel.AutoSizeCols()
        fgFidel2.AutoSizeCols()

        searching = False

        ' Filtering runs only after searching is cleared and redraw is restored; in show-all mode
        ' the first card is selected and shown on both sides instead.
        If rbShowAll.Checked = False Then
            ChangeDuplicateState()
        Else
            If fgFidel.Rows.Count > 1 Then
                fgFidel.Select(1, 1)
                fgFidel2.Select(1, 1)
                Call SelectFidelRow(1)
                Call SelectFidel2Row(1)
            End If
        End If

    End Sub

    Private Sub ChangeDuplicateState()
        ' Rows.Count includes the header row, so this needs at least one card; with none, row
        ' visibility is left as it is.
        If fgFidel.Rows.Count >= 2 Then
            fgFidel.Redraw = False
            fgFidel2.Redraw = False

            'Autres : Visibles
            For i As Integer = 1 To fgFidel.Rows.Count - 1
                fgFidel.Rows(i).Visible = True
                fgFidel2.Rows(i).Visible = True
            Next

            If rbShowAll.Checked = True Then
                fgFidel.Select(1, 1)
                fgFidel2.Select(1, 1)

                Call SelectFidelRow(1)
                Call SelectFidel2Row(1)
            Else
                Dim isDup As Boolean = False
                Dim idx As Integer = 0

                ' Stops one row short of the end because each row is compared with the next one,
                ' and isDup records whether the current row matched the row before it. Example
                ' with Dupont Jean, Dupont Jean, Martin Paul: at i=1 the rows match, so idx=1 and
                ' isDup=True. At i=2 they differ, so isDup resets and row 2 stays visible. After
                ' the loop isDup is False, so row 3 is hidden.
                For i As Integer = 1 To fgFidel.Rows.Count - 2
                    If IsDuplicate(i) Then
                        If idx = 0 Then idx = i
                        isDup = True
                    Else
                        If isDup = False Then
                            fgFidel.Rows(i).Visible = False
                            fgFidel2.Rows(i).Visible = False
                        Else
                            isDup = False
                        End If
                    End If
                Next

                ' The last row has no row after it, so it stays visible only when the final
                ' comparison matched it with the row above.
                If isDup = False Then
                    fgFidel.Rows(fgFidel.Rows.Count - 1).Visible = False
                    fgFidel2.Rows(fgFidel.Rows.Count - 1).Visible = False
                End If

                ' idx is the first row of the first duplicate group, so both grids open on that
                ' group.
                fgFidel.Select(idx, 1)
                fgFidel2.Select(idx, 1)

            End If
            fgFidel.Redraw = True
            fgFidel2.Redraw = True
        End If
    End Sub

    ''' <summary>
    ''' Compares row i with row i+1 of the left grid only, which holds for both grids because their
    ''' rows match; the NPCP option also requires the same postcode.
    ''' </summary>
    Private Function IsDuplicate(ByVal i As Integer) As Boolean
        If rbDoublonsNPCP.Checked = True Then
            Return GetValue(i, 1) = GetValue(i + 1, 1) AndAlso GetValue(i, 2) = GetValue(i + 1, 2) AndAlso GetValue(i, 3) = GetValue(i + 1, 3)
        ElseIf rbDoublonsNP.Checked = True Then
            Return GetValue(i, 1) = GetValue(i + 1, 1) AndAlso GetValue(i, 2) = GetValue(i + 1, 2)
        End If
    End Function

    Private Function GetValue(ByVal l As Integer, ByVal c As Integer) As String
        ' Empty cells count as empty text and values are lowercased, so Dupont and DUPONT compare
        ' as the same name.
        If fgFidel(l, c) Is Nothing Then
            Return ""
        Else
            Return CStr(fgFidel(l, c)).ToLower
        End If
    End Function

    Private Sub SelectFidelRow(ByVal r As Integer)
        ' Only the id comes from the grid; the address, town, creation date and store name are
        ' read fresh from the database.
        Dim gc As Integer = CInt(fgFidel(r, 0))
        Using dc As New dcFidelDataContext(gDBConfigMgr.cxString)
            Dim h As CarteFidel = (From f In dc.CarteFidel Where f.id = gc).First
            lblCardNum.Text = CStr(gc)
            lblAdr.Text = h.adr
            lblCP.Text = h.cp
            lblVille.Text = h.ville
            lblDateCrea.Text = h.dateCreation.ToShortDateString
            lblMag.Text = h.FournMag.raison_sociale
        End Using
    End Sub

    Private Sub SelectFidel2Row(ByVal r As Integer)
        Dim gc As Integer = CInt(fgFidel2(r, 0))
        Using dc As New dcFidelDataContext(gDBConfigMgr.cxString)
            Dim h As CarteFidel = (From f In dc.CarteFidel Where f.id = gc).First
            lblCardNum2.Text = CStr(gc)
            lblAdr2.Text = h.adr
            lblCP2.Text = h.cp
            lblVille2.Text = h.ville
            lblDateCrea2.Text = h.dateCreation.ToShortDateString
            lblMag2.Text = h.FournMag.raison_sociale
        End Using
    End Sub

    Private Sub Merge()
        ' A RowSel below 1 means no card row is selected in that grid.
        If fgFidel.RowSel < 1 OrElse fgFidel2.RowSel < 1 Then Exit Sub
        Dim id1 As Integer = CInt(fgFidel(fgFidel.RowSel, 0)) 'Client qui disparait
        Dim id2 As Integer = CInt(fgFidel2(fgFidel2.RowSel, 0)) 'Client qui reste

        ' Merging a card into itself would delete the only record, so it is refused.
        If id1 = id2 Then
            SyvozaMessage.Show(My.Resources.Resources.VousDevezSélectionnerDeuxClientsDifférents, My.Resources.Resources.FusionCartesFidélité)
            Exit Sub
        End If

        Try
            Using dc As New dcFidelDataContext(gDBConfigMgr.cxString)
                Dim cdrop As CarteFidel = (From cl In dc.CarteFidel Where cl.id = id1).First
                Dim cconserver As CarteFidel = (From cl In dc.CarteFidel Where cl.id = id2).First
                ' Each block fills a field of the kept card only when that field is null or empty,
                ' so existing data on the kept card is never overwritten.
                If cconserver.prenom Is Nothing OrElse cconserver.prenom.Length = 0 Then
                    If Not cdrop.prenom Is Nothing AndAlso cdrop.prenom.Length > 0 Then cconserver.prenom = cdrop.prenom
                End If
                If cconserver.tel Is Nothing OrElse cconserver.tel.Length = 0 Then
                    If Not cdrop.tel Is Nothing AndAlso cdrop.tel.Length > 0 Then cconserver.tel = cdrop.tel
                End If
                If cconserver.mobile Is Nothing OrElse cconserver.mobile.Length = 0 Then
                    If Not cdrop.mobile Is Nothing AndAlso cdrop.mobile.Length > 0 Then cconserver.mobile = cdrop.mobile
                End If
                If cconserver.adr2 Is Nothing OrElse cconserver.adr2.Length = 0 Then
                    If Not cdrop.adr2 Is Nothing AndAlso cdrop.adr2.Length > 0 Then cconserver.adr2 = cdrop.adr2
                End If
                If cconserver.cp Is Nothing OrElse cconserver.cp.Length = 0 Then
                    If Not cdrop.cp Is Nothing AndAlso cdrop.cp.Length > 0 Then cconserver.cp = cdrop.cp
                End If
                If cconserver.ville Is Nothing OrElse cconserver.ville.Length = 0 Then
                    If Not cdrop.ville Is Nothing AndAlso cdrop.ville.Length > 0 Then cconserver.ville = cdrop.ville
                End If
                If cconserver.pays Is Nothing OrElse cconserver.pays.Length = 0 Then
                    If Not cdrop.pays Is Nothing AndAlso cdrop.pays.Length > 0 Then cconserver.pays = cdrop.pays
                End If
                If cconserver.moisNaiss Is Nothing Then
                    If Not cdrop.moisNaiss Is Nothing Then cconserver.moisNaiss = cdrop.moisNaiss
                End If
                If cconserver.anneeNaiss Is Nothing Then
                    If Not cdrop.anneeNaiss Is Nothing Then cconserver.anneeNaiss = cdrop.anneeNaiss
                End If
                If cconserver.email Is Nothing OrElse cconserver.email.Length = 0 Then
                    If Not cdrop.email Is Nothing AndAlso cdrop.email.Length > 0 Then cconserver.email = cdrop.email
                End If
                If cconserver.observations Is Nothing OrElse cconserver.observations.Length = 0 Then
                    If Not cdrop.observations Is Nothing AndAlso cdrop.observations.Length > 0 Then cconserver.observations = cdrop.observations
                End If
                ' Counters are added together; for example, 3 visits on the kept card and 5 on the
                ' dropped card give 8.
                cconserver.nbrPassages += cdrop.nbrPassages 'Cumul des passages
                cconserver.nbrArticles += cdrop.nbrArticles 'Cumul des articles
                cconserver.totMontant += cdrop.totMontant  'Cumul du montant

                ' Opening the connection and attaching a transaction before SubmitChanges makes
                ' the field updates, the reassignments and the delete below commit or fail
                ' together.
                dc.Connection.Open()
                dc.Transaction = dc.Connection.BeginTransaction()
                ' After the kept card is saved, the commands move tickets and card detail rows
                ' from id1 to id2 and only then delete card id1, so no row still refers to that
                ' card when it is removed.
                dc.SubmitChanges()

                'mise à jour des tickets
                dc.ExecuteCommand("update ticket set idFidel = {0} where idFidel = {1}", id2, id1)
                'mise à jour des detail des tickets
                dc.ExecuteCommand("update cartefideldetail set idcarteFidel = {0} where idcarteFidel = {1}", id2, id1)
                'suppression des anciens clients fidèle
                dc.ExecuteCommand("delete from cartefidel where id = {0}", id1)
                dc.Transaction.Commit()

            End Using

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, and the grids are reloaded in either
            ' case.
            SyvozaMessage.Show(My.Resources.Resources.ErreurLorsDeLaFusion, ex.Message, My.Resources.Resources.FusionCartesFidélité)
        End Try

        Call SearchFidel()
    End Sub

    Private Sub fgFidel_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgFidel.DoubleClick
        Using dlg As New frmFidelInfo
            ' The detail dialog opens only when PrepareData returns True for the selected card.
            If dlg.PrepareData(CInt(fgFidel(fgFidel.RowSel, 0)), New ucFidelAucun, Nothing, New ArrayList, New ArrayList) Then
                dlg.ShowDialog()
            End If
        End Using
    End Sub

    Private Sub fgFidel2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgFidel2.DoubleClick
        Using dlg As New frmFidelInfo
            If dlg.PrepareData(CInt(fgFidel2(fgFidel2.RowSel, 0)), New ucFidelAucun, Nothing, New ArrayList, New ArrayList) Then
                dlg.ShowDialog()
            End If
        End Using
    End Sub

    Private Sub fgFidel_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgFidel.SelChange
        ' Skipped during a reload and when the header row is selected.
        If searching = False AndAlso fgFidel.RowSel >= 1 Then
            Call SelectFidelRow(fgFidel.RowSel)
        End If
    End Sub

    Private Sub fgFidel2_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgFidel2.SelChange
        If searching = False AndAlso fgFidel2.RowSel >= 1 Then
            Call SelectFidel2Row(fgFidel2.RowSel)
        End If
    End Sub

    Private Sub btFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFilter.Click
        Call SearchFidel()
    End Sub

    Private Sub btMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMerge.Click
        Call Merge()
    End Sub

    Private Sub tbFilter_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbFilter.KeyDown
        ' Pressing Enter in the filter box runs the same search as the filter button.
        If e.KeyCode = Keys.Enter Then
            Call SearchFidel()
        End If
    End Sub

    Private Sub Duplicate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDoublonsNPCP.CheckedChanged, rbDoublonsNP.CheckedChanged, rbShowAll.CheckedChanged
        ' Me.Visible stops this from running while the form is being built, and searching stops it
        ' during a reload, since SearchFidel applies the filter itself.
        If Me.Visible = True AndAlso searching = False Then ChangeDuplicateState()
    End Sub


End Class
