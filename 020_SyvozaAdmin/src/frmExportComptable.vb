' Sets up a form where the user assigns an accounting account number to each pair of account type
' and store. The grid's row 0 and column 0 hold captions, hidden row 1 holds each store's id, and
' hidden column 1 holds each row's key. ShowDialog builds that layout first, then loads the stored
' numbers from a COptCompta into it. A copy helper fills neighbouring columns with incremented
' numbers. On OK, every cell is written back to the same COptCompta and saved, along with the
' global export options taken from the checkboxes and text boxes.
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmExportComptable

    ''' <summary>
    ''' Filled in PrepareGrid and read only by ShowTTip, which looks up the store under the mouse by
    ''' its column index.
    ''' </summary>
    Private ReadOnly _magNames As New Hashtable ' hashtable de nom de mags avec idx colonne en cle
    ''' <summary>
    ''' Tooltip format for a data cell: {0} gets the row caption from column 0 and {1} gets the
    ''' store name.
    ''' </summary>
    Private ReadOnly _tTipFormatStr As String = My.Resources.TxtFormatEntrezLeNumeroDeCompte0PourLeMagasin1
    ''' <summary>
    ''' Holds the account numbers keyed by store id and row key; FillGrid reads from it, and
    ''' SaveData writes every cell back before calling Save.
    ''' </summary>
    Private ReadOnly _opt As New COptCompta


    ''' <summary>
    ''' Affiche la boite de dialogue du résultat
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Function ShowDialog() As DialogResult
        ' PrepareGrid must run before FillGrid, which depends on the ids in row 1 and the keys in
        ' column 1 that PrepareGrid writes.
        PrepareGrid()
        FillGrid()
        chkUseMagCode.Checked = gGlobalOptions.ExportComptaUseMagCode
        chkAvoirInCA.Checked = gGlobalOptions.ExportComptaAvoirInCA
        chkHideRemiseEspBq.Checked = gGlobalOptions.ExportComptableHideEspBQ
        chkDeduireDepensesDesEspeces.Checked = gGlobalOptions.ExportComptableDeduireDepensesDesEspeces
        tbVTE.Text = gGlobalOptions.ExportComptableNomCompteVente
        tbVTEDedouble.Text = gGlobalOptions.ExportComptableNomCompteVenteDedouble
        chkJournauxDedoubles.Checked = gGlobalOptions.ExportComptableJournauxDedoubles

        ' The enabled states are set after the checkboxes are loaded; the CheckedChanged handlers
        ' only react to later changes.
        tbVTE.Enabled = Not chkUseMagCode.Checked
        tbVTEDedouble.Enabled = chkJournauxDedoubles.Checked
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Parametrage de la grille
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrepareGrid()

        Utils.SetGridVisualStyle(fgExport)

        ' Column 0 holds the captions, and hidden column 1 holds the key each row is stored under;
        ' store columns are appended from index 2.
        fgExport.Cols.Count = 2
        fgExport.Cols(1).Visible = False

        ' Rows 0 to 15 are fixed: the header, the hidden store-id row and fourteen account types.
        ' Card rows are appended after them.
        fgExport.Rows.Count = 16
        fgExport.Rows(1).Visible = False

        fgExport(1, 0) = "idMag"
        fgExport(2, 0) = "Chiffre d'affaire" : fgExport(2, 1) = "ca"
        fgExport(3, 0) = "Espèces" : fgExport(3, 1) = "esp"
        fgExport(4, 0) = "Chèques" : fgExport(4, 1) = "ch"
        fgExport(5, 0) = "Chèques différés" : fgExport(5, 1) = "di"
        fgExport(6, 0) = "Dépenses" : fgExport(6, 1) = "dep"
        fgExport(7, 0) = "99Dépenses" : fgExport(7, 1) = "99dep"
        fgExport(8, 0) = "Chiffre d'affaire H.T." : fgExport(8, 1) = "caht"
        fgExport(9, 0) = "Analytique" : fgExport(9, 1) = "anl"
        fgExport(10, 0) = "T.V.A." : fgExport(10, 1) = "tva"
        fgExport(11, 0) = "Avoir" : fgExport(11, 1) = "av"
        fgExport(12, 0) = "Acompte" : fgExport(12, 1) = "ac"
        fgExport(13, 0) = "Bon mairie" : fgExport(13, 1) = "bm"
        fgExport(14, 0) = "Banque" : fgExport(14, 1) = "bq"
        fgExport(15, 0) = "Vte. dédoublé" : fgExport(15, 1) = "vtded"

        ' Each card in the pipe-separated list gets a row whose caption and key are both the card
        ' name.
        For Each c As String In gGlobalOptions.CardList.Split("|"c)
            With fgExport.Rows.Add
                .Item(0) = c
                .Item(1) = c
            End With
        Next

        With gMagSelector.ElemList
            For i As Integer = 0 To .Count - 1

                Dim col = fgExport.Cols.Add

                ' A store with null or empty initials gets "??" as its header.
                If .Item(i)("initiales") Is DBNull.Value OrElse .Item(i)("initiales") = "" Then
                    col.Caption = "??"
                Else
                    col.Caption = .Item(i)("initiales")
                End If
                col.DataType = GetType(String)

                _magNames.Add(col.Index, CStr(.Item(i)("raison_sociale")))

                ' Row 1 of the new column holds the store id, which FillGrid and SaveData pass as
                ' the first argument to COptCompta.
                col.Item(1) = CInt(.Item(i)("id"))
            Next
        End With


    End Sub

    ''' <summary>
    ''' Rempli la grille avec les numeros de comptes connus
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillGrid()

        Dim numCompte As String

        ' Rows 0 and 1 and columns 0 and 1 are captions, ids and keys, so the loops start at 2 on
        ' both axes; cells with no known number keep their default.
        For l = 2 To fgExport.Rows.Count - 1
            For c = 2 To fgExport.Cols.Count - 1
                numCompte = _opt.GetNumCompte(fgExport.Item(1, c), fgExport.Item(l, 1))
                If numCompte IsNot Nothing Then
                    fgExport(l, c) = numCompte
                End If
            Next
        Next

        fgExport.AutoSizeCols()

    End Sub


    ''' <summary>
    ''' Permet de copier un numéro de compte sur les lignes suivantes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopySelection()
        ' The exit test below allows only a single-column selection that does not end on
        ' fgExport.RightCol.
        Dim sel = fgExport.Selection

        ' pas de copie sur la colonne des initiales
        ' ni pour les multiselection coté colonne
        If sel.c2 = fgExport.RightCol OrElse sel.c1 <> sel.c2 Then
            Exit Sub
        End If

        Using dlg As New frmExportComptable_CopyOpt
            ' A zero increment, or cancelling the dialog, leaves the grid unchanged.
            If dlg.ShowDialog = DialogResult.OK AndAlso dlg.Increment <> 0 Then
                With dlg
                    Dim c = sel.c1
                    ' Math.Max keeps the copy off the header row and the hidden id row, even if
                    ' the selection includes them.
                    For r As Integer = Math.Max(sel.r1, 2) To sel.r2
                        If .ExtendCopy Then
                            ' Each column reads the value just written to its left, so the numbers
                            ' chain: 411000 with increment 1 gives 411001, then 411002, and so on
                            ' up to RightCol. A non-integer cell breaks the chain for the column
                            ' after it.
                            For col As Integer = c + 1 To fgExport.RightCol
                                ' si  la cellule précédente contient un numéro de compte
                                If fgExport(r, col - 1) IsNot Nothing AndAlso cTools.IsInteger(fgExport(r, col - 1)) Then
                                    ' on incrémente l'incrément avant d'écrire le numéro de compte
                                    fgExport(r, col) = CStr(CInt(fgExport(r, col - 1)) + .Increment)
                                End If
                            Next
                        Else
                            ' Without ExtendCopy, only the one column to the right of the
                            ' selection is filled.
                            If fgExport(r, c) IsNot Nothing AndAlso cTools.IsInteger(fgExport(r, c)) Then
                                ' on incrémente l'incrément avant d'écrire le numéro de compte
                                fgExport(r, c + 1) = CInt(fgExport(r, c)) + .Increment
                            End If
                        End If
                    Next r
                    fgExport.AutoSizeCols()
                End With
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Enregistre les parametres
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveData()

        Dim numCompte As String

        ' récupération des données dans la grille
        For l = 2 To fgExport.Rows.Count - 1
            For c = 2 To fgExport.Cols.Count - 1
                ' An empty cell is passed as Nothing, so COptCompta receives "no number" for that
                ' store and key.
                If fgExport(l, c) Is Nothing Then numCompte = Nothing Else numCompte = CStr(fgExport(l, c))
                _opt.SetNumCompte(fgExport.Item(1, c), fgExport(l, 1), numCompte)
            Next
        Next

        ' enregistrement des données en DB
        _opt.Save()

        gGlobalOptions.ExportComptaUseMagCode = chkUseMagCode.Checked
        gGlobalOptions.ExportComptaAvoirInCA = chkAvoirInCA.Checked
        gGlobalOptions.ExportComptableHideEspBQ = chkHideRemiseEspBq.Checked
        gGlobalOptions.ExportComptableDeduireDepensesDesEspeces = chkDeduireDepensesDesEspeces.Checked
        gGlobalOptions.ExportComptableNomCompteVente = tbVTE.Text
        gGlobalOptions.ExportComptableNomCompteVenteDedouble = tbVTEDedouble.Text
        gGlobalOptions.ExportComptableJournauxDedoubles = chkJournauxDedoubles.Checked
        ' The account numbers are saved first, then the global options.
        gGlobalOptions.Save()

        ' Setting DialogResult closes the form opened by ShowDialog and returns OK to the caller.
        DialogResult = DialogResult.OK

    End Sub

    ''' <summary>
    ''' Affichage du tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowTTip()
        Dim r = fgExport.MouseRow
        Dim c = fgExport.MouseCol
        ' Over a store header, the tooltip shows the store's name from _magNames. Over a data cell
        ' (rows 0 and 1 excluded), it shows the format string. Anywhere else, the tooltip is
        ' cleared.
        If r = 0 AndAlso c > 1 Then
            tTip.SetToolTip(fgExport, CStr(_magNames(c)))
        ElseIf r > 1 AndAlso c > 1 Then
            tTip.SetToolTip(fgExport, String.Format(_tTipFormatStr, fgExport(r, 0), _magNames(c)))
        Else
            tTip.SetToolTip(fgExport, "")
        End If
    End Sub

#Region " Evenements "

    Private Sub fgExport_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgExport.AfterEdit
        ' Resizes columns after an edit so that longer account numbers stay fully visible.
        fgExport.AutoSizeCols()
    End Sub

    Private Sub fgExport_MouseEnterCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgExport.MouseEnterCell
        ShowTTip()
    End Sub

    Private Sub fgExport_MouseLeaveCell(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgExport.MouseLeaveCell
        tTip.SetToolTip(fgExport, "")
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        SaveData()
    End Sub

    Private Sub frmExportComptable_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F8 acts as a shortcut for OK, but only while the OK button is enabled and visible. It
        ' moves focus to the button before saving.
        If e.KeyCode = Keys.F8 AndAlso btOK.Enabled AndAlso btOK.Visible Then
            ActiveControl = btOK
            SaveData()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Runs the incremental copy on the current grid selection.
        CopySelection()
    End Sub

    Private Sub chkUseMagCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseMagCode.CheckedChanged
        ' The sales account name field is editable only when the store code is not used.
        tbVTE.Enabled = Not chkUseMagCode.Checked
    End Sub


#End Region

    Private Sub chkJournauxDedoubles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJournauxDedoubles.CheckedChanged
        ' The split sales account name applies only when split journals are checked.
        tbVTEDedouble.Enabled = chkJournauxDedoubles.Checked
    End Sub

End Class
