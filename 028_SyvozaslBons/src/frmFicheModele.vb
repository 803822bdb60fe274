''' <summary>
''' Model file (right CreationModele, checked by frmBaseDlg): a new model with its category,
''' sub-category, size grid, supplier, reference, name, prices and criteria, and its articles:
''' the sizes of its grid × the colours of its category's ranges, each with its EAN, or one
''' article through cCategMonoArtMgr for a mono-article category. An existing model (zoom of the
''' model list) changes its supplier, reference, name, prices and criteria.
''' </summary>
Public Class frmFicheModele

    ''' <summary>
    ''' Stays 0 for a new model, and Save takes 0 to mean creation. After the first successful save
    ''' it holds the id that the database generated, so the criteria and articles are written
    ''' against that id.
    ''' </summary>
    Private idMod As Integer
    ''' <summary>EAN of the article of a new mono-article model ("" = built from its id).</summary>
    Private codeEAN As String = ""

    Public Sub New()
        InitializeComponent()
        ' frmBaseDlg checks this right before the dialog is allowed to open.
        RequiredAccess = UserAccess.CreationModele
        ' Both prices start at 0 rather than empty. Prix still maps an emptied field back to 0.
        tbPA.Value = 0D
        tbPV.Value = 0D
    End Sub

    ''' <summary>New model; code (an unknown code of a document entry) becomes the EAN of a mono-article model's article.</summary>
    Public Overloads Function ShowDialog(ByVal code As String) As DialogResult
        ' Only AddArticles reads this, and only when the chosen category is mono-article. Sized
        ' and coloured articles always get EANs built from their ids.
        codeEAN = code
        FillLists()
        ' Binding the lists auto-selects their first entry. Clearing that forces the user to pick
        ' a category and a supplier, which btOK_Click then checks. The clear also empties the
        ' sub-category and grid lists, because the handler finds no category (-1).
        cbCat.SelectedIndex = -1
        cbFourn.SelectedIndex = -1
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>Existing model: its category, sub-category and grid stay as they were created.</summary>
    Public Overloads Function ShowDialog(ByVal idModele As Integer) As DialogResult
        idMod = idModele
        FillLists()
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString), dcb As New dcBonsDataContext(gDBConfigMgr.cxString)
            ' Single throws if the model id does not exist, and the dialog is then never shown.
            Dim m = dc.Model.Single(Function(x) x.id = idModele)
            Dim sc = dcb.GetTable(Of EBons.SousCategorie)().SingleOrDefault(Function(s) s.id = m.idSCat)
            ' The category must be set first. Its SelectedIndexChanged handler refills cbSCat and
            ' cbGri, and only after that can the next two lines select values in them.
            If sc IsNot Nothing Then cbCat.SelectedValue = sc.idCat
            cbSCat.SelectedValue = m.idSCat
            cbGri.SelectedValue = m.idGri1
            cbFourn.SelectedValue = m.idFourn
            tbRef.Text = m.reference
            tbNom.Text = m.nom
            tbPA.Value = m.PA
            tbPV.Value = m.PV
            Dim crits = dcb.GetTable(Of EBons.Mod_Crit)().Where(Function(c) c.idMod = idModele).Select(Function(c) c.idCrit).ToList()
            ' A criterion is ticked when its ListItem ID appears among the model's Mod_Crit rows.
            ' All others are unticked.
            For i = 0 To clbCrit.Items.Count - 1
                clbCrit.SetItemChecked(i, crits.Contains(CType(clbCrit.Items(i), ListItem).ID))
            Next
        End Using
        ' Save writes category, sub-category and grid only on creation, so editing them here would
        ' have no effect.
        cbCat.Enabled = False
        cbSCat.Enabled = False
        cbGri.Enabled = False
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Both ShowDialog overloads call this before showing. Categories and suppliers are bound as
    ''' data sources, while criteria are added as ListItems. Only suppliers of type DestType.Fourn
    ''' are listed, sorted by name.
    ''' </summary>
    Private Sub FillLists()
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString), dcb As New dcBonsDataContext(gDBConfigMgr.cxString)
            cbCat.DisplayMember = "nom" : cbCat.ValueMember = "id"
            ' Assigning the DataSource raises cbCat_SelectedIndexChanged, which fills the
            ' dependent lists.
            cbCat.DataSource = dc.Categorie.OrderBy(Function(c) c.nom).ToList()
            cbFourn.DisplayMember = "raison_sociale" : cbFourn.ValueMember = "id"
            cbFourn.DataSource = (From f In dcb.FournMags Where f.type = DestType.Fourn Order By f.raison_sociale Select f).ToList()
            For Each c In dcb.GetTable(Of EBons.Critere)().OrderBy(Function(x) x.nom)
                clbCrit.Items.Add(New ListItem(c.nom, c.id))
            Next
        End Using
    End Sub

    ''' <summary>Sub-categories and size grids of the chosen category.</summary>
    Private Sub cbCat_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbCat.SelectedIndexChanged
        ' SelectedValue is Nothing (or not yet an Integer) while binding or after clearing. The
        ' value -1 matches no category and leaves both lists empty.
        Dim idCat = If(TypeOf cbCat.SelectedValue Is Integer, CInt(cbCat.SelectedValue), -1)
        Using dcb As New dcBonsDataContext(gDBConfigMgr.cxString)
            cbSCat.DisplayMember = "Value" : cbSCat.ValueMember = "ID"
            ' The first ToList runs the query against the database, and the ListItem projection is
            ' then done in memory.
            cbSCat.DataSource = dcb.GetTable(Of EBons.SousCategorie)().Where(Function(s) s.idCat = idCat).OrderBy(Function(s) s.nom).ToList().Select(Function(s) New ListItem(s.nom, s.id)).ToList()
            Dim gris = dcb.GetTable(Of EBons.Cat_Gri)().Where(Function(c) c.idCat = idCat).Select(Function(c) c.idGri).ToList()
            cbGri.DisplayMember = "Value" : cbGri.ValueMember = "ID"
            ' All grids are loaded, then kept only when linked to the category through Cat_Gri. A
            ' category with no linked grid gives an empty list, and Save then stores grid 0.
            cbGri.DataSource = dcb.GetTable(Of EBons.Grille)().ToList().Where(Function(g) gris.Contains(g.id)).Select(Function(g) New ListItem(g.nom, g.id)).ToList()
        End Using
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Dim missing As Label = Nothing
        ' Fields are checked in screen order and only the first missing one is reported.
        ' Reference, grid and prices are optional.
        If cbCat.SelectedValue Is Nothing Then
            missing = lblTCat
        ElseIf cbSCat.SelectedValue Is Nothing Then
            missing = lblTSCat
        ElseIf cbFourn.SelectedValue Is Nothing Then
            missing = lblTFourn
        ElseIf tbNom.Text.Trim.Length = 0 Then
            missing = lblTNom
        End If
        If missing IsNot Nothing Then
            ' The label text is reused with trailing spaces and colons removed. For example, "Nom
            ' :" gives « Nom ».
            SyvozaMessage.Show("Le champ « " & missing.Text.TrimEnd(" "c, ":"c) & " » est obligatoire.", Me.Text)
            Exit Sub
        End If
        ' A failing save shows the exception text and leaves the dialog open with its entries.
        Try
            Save()
        Catch ex As Exception
            SyvozaMessage.Show(ex.Message, Me.Text)
            Exit Sub
        End Try
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Function Prix(ByVal tb As C1.Win.C1Input.C1NumericEdit) As Decimal
        ' An emptied numeric field can hold Nothing or DBNull, and both count as 0.
        Return If(tb.Value Is Nothing OrElse IsDBNull(tb.Value), 0D, CDec(tb.Value))
    End Function

    ''' <summary>Writes the model and its criteria, and the articles of a new model.</summary>
    Private Sub Save()
        ' Decided before saving, because Save replaces idMod with the new id.
        Dim creation = idMod = 0
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString)
            Dim m As Model
            If creation Then
                ' A new model is visible. Its grid is 0 when none was selected.
                m = New Model With {.idSCat = CInt(cbSCat.SelectedValue), .idGri1 = If(cbGri.SelectedValue Is Nothing, 0, CInt(cbGri.SelectedValue)), .visible = True}
                dc.Model.InsertOnSubmit(m)
            Else
                m = dc.Model.Single(Function(x) x.id = idMod)
            End If
            m.idFourn = CInt(cbFourn.SelectedValue)
            m.reference = tbRef.Text.Trim
            m.nom = tbNom.Text.Trim
            m.PA = Prix(tbPA)
            m.PV = Prix(tbPV)
            ' SubmitChanges fills m.id with the generated id. The next line copies it so the
            ' criteria and articles below use it.
            dc.SubmitChanges()
            idMod = m.id
        End Using
        Using dcb As New dcBonsDataContext(gDBConfigMgr.cxString)
            Dim crits = dcb.GetTable(Of EBons.Mod_Crit)()
            ' Criteria are replaced, not merged. All the model's rows are deleted and the
            ' currently ticked ones inserted, in one SubmitChanges.
            crits.DeleteAllOnSubmit(crits.Where(Function(c) c.idMod = idMod).ToList())
            For Each it As ListItem In clbCrit.CheckedItems
                crits.InsertOnSubmit(New EBons.Mod_Crit With {.idMod = idMod, .idCrit = it.ID})
            Next
            dcb.SubmitChanges()
        End Using
        ' Articles are made only for a new model. Editing an existing one never adds or reprices
        ' articles.
        If creation Then AddArticles(CInt(cbCat.SelectedValue), Prix(tbPA), Prix(tbPV))
    End Sub

    Private Sub AddArticles(ByVal idCat As Integer, ByVal pa As Decimal, ByVal pv As Decimal)
        ' A mono-article category gets exactly one article, with codeEAN, and skips the size ×
        ' colour loop.
        If gCategMonoArtMgr.IsCatMonoArt(idCat) Then
            gCategMonoArtMgr.AddArticle(idMod, idCat, codeEAN, pa, pv)
            Exit Sub
        End If
        Dim idGri = If(cbGri.SelectedValue Is Nothing, 0, CInt(cbGri.SelectedValue))
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString), dcb As New dcBonsDataContext(gDBConfigMgr.cxString)
            ' Sizes are taken in the grid's rang order, which is the order the articles are
            ' created in for each colour.
            Dim tailles = dcb.GetTable(Of EBons.Gri_Tail)().Where(Function(g) g.idGri = idGri).OrderBy(Function(g) g.rang).Select(Function(g) g.idTail).ToList()
            Dim gammes = dcb.GetTable(Of EBons.Cat_Gam)().Where(Function(c) c.idCat = idCat).Select(Function(c) c.idGam).ToList()
            ' Distinct, because one colour may belong to several ranges of the same category and
            ' would otherwise give duplicate articles.
            Dim couleurs = dcb.GetTable(Of EBons.gam_coul)().ToList().Where(Function(g) gammes.Contains(g.idGam)).Select(Function(g) g.idCoul).Distinct().ToList()
            ' A category without grid or range gives its articles no size or no colour.
            If tailles.Count = 0 Then tailles.Add(0)
            ' For example, a grid of 3 sizes and a category with no range gives colours {0}, hence
            ' 3 articles with colour 0.
            If couleurs.Count = 0 Then couleurs.Add(0)
            ' Colour is the outer loop, so 2 colours × 4 sizes creates 8 articles: the 4 sizes of
            ' the first colour, then the 4 of the second.
            For Each idCoul In couleurs
                For Each idTail In tailles
                    Dim idArt As Long? = Nothing
                    ' The procedure returns the new article's id through the ByRef idArt. The EAN
                    ' it receives here is rewritten on the next line.
                    dc.AddArticle(0, idMod, idCoul, idTail, Nothing, pa, pv, 0, CstNewEAN, 0, idArt)
                    ' The article's EAN is derived from its own id by BuildEAN. idArt.Value throws
                    ' if the procedure returned no id.
                    dc.UpdateEAN(idArt, Syvoza.slCommun.Utils.BuildEAN(idArt.Value))
                Next
            Next
        End Using
    End Sub

End Class
