Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect.defs

''' <summary>
''' Search of the supplier delivery and return notes (DSRechBL, view RechLivraison); zoom opens
''' the note, delete removes it with its stock moves.
''' </summary>
Public Class frmRechBL

    ''' <summary>
    ''' None lets cbEtat choose the listed types. SetModeSaisie(typeDeBL) fixes one type instead.
    ''' </summary>
    Protected typeBL As TypeBonLivraison = TypeBonLivraison.None
    ''' <summary>Extra condition on the listed notes (e.g. "type in (3,4)").</summary>
    Protected filterFact As String = ""

    ''' <summary>Columns of the result grid: the invoicing subclasses (002) read the note's id in column 2.</summary>
    Public Enum colDefBL
        ''' <summary>
        ''' Unlike colDefBC, the number comes before the id here. ColList, the FillFromView field
        ''' list and these indices must stay aligned.
        ''' </summary>
        selection = 0
        numero
        id
        type
        dateLivr
        nomMag
        nomFourn
        quantite
        montant
        obs
        idFact
        lastCol
    End Enum

    Public Sub New()
        InitializeComponent()
        colId = colDefBL.id
        colNumBon = colDefBL.numero
        soldeColPlus = colDefBL.montant
        selectionCol = colDefBL.selection
        totalLabelCol = colDefBL.nomMag
        ' TypeOf Me sees the subclass during this constructor, so frmRechBLInterne shows
        ' "Destinataire".
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc(" ", GetType(Boolean)) With {.AllowEdit = True},
            New cGridColDesc("Numéro", GetType(String)),
            New cGridColDesc("id", GetType(Integer)) With {.Visible = False},
            New cGridColDesc("Type", GetType(String)),
            New cGridColDesc("Date", GetType(Date)),
            New cGridColDesc("Magasin", GetType(String)),
            New cGridColDesc(If(TypeOf Me Is frmRechBLInterne, "Destinataire", "Fournisseur"), GetType(String)),
            New cGridColDesc("Quantité", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Montant", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Observations", GetType(String)),
            New cGridColDesc("Facturé", GetType(Boolean))}
        ' The amount panel stays hidden until chkDisplayCA is ticked.
        pnlCA.Visible = False
        cbEtat.Items.AddRange(New Object() {"Tous", "Livraisons", "Retours"})
        cbEtat.SelectedIndex = 0
        cbPointe.DisplayMember = "Value"
        cbPointe.ValueMember = "Key"
        ' Key 2 means no condition on pointe. Keys 1 and 0 filter on that value in FillGrid.
        cbPointe.DataSource = New List(Of KeyValuePair(Of Integer, String)) From {
            New KeyValuePair(Of Integer, String)(2, "Tous"), New KeyValuePair(Of Integer, String)(1, "Pointés"), New KeyValuePair(Of Integer, String)(0, "Non pointés")}
    End Sub

    Public Overloads Sub SetModeSaisie(ByVal typeDeBL As TypeBonLivraison)
        ' The base entry mode is set first, then the type. The type drives TypeFilter on the next
        ' fill.
        SetModeSaisie()
        typeBL = typeDeBL
    End Sub

    ''' <summary>Entry mode picks notes to act on: the buttons that make new notes are for the consultation.</summary>
    Public Overloads Overrides Sub SetModeSaisie()
        MyBase.SetModeSaisie()
        btSaisie.Visible = False
        btLoadFile.Visible = False
        btCreaStock.Visible = False
    End Sub

    ''' <summary>Types of note this search lists.</summary>
    Protected Overridable Function TypeFilter() As String
        ' Precedence: an explicit filterFact, then a fixed typeBL, then the combo. For example,
        ' with neither set and combo index 2, the result is "type = 2".
        If filterFact.Length <> 0 Then Return filterFact
        If typeBL <> TypeBonLivraison.None Then Return "type = " & CStr(CInt(typeBL))
        Select Case cbEtat.SelectedIndex
            Case 1 : Return "type = 1"
            Case 2 : Return "type = 2"
            Case Else : Return "type IN (1, 2)"
        End Select
    End Function

    Protected Overrides Function FillGrid() As Integer
        Dim conds = CommonConditions("dateLivr", "idMag", "idFourn")
        ' All control-dependent conditions are built inside OnUi. tempo = 0 is added after it.
        OnUi(Sub()
                      conds.Add(TypeFilter())
                      ' Unless "with invoiced" is ticked, only notes without an invoice (idFact IS
                      ' NULL) are listed.
                      If Not chkAvecFact.Checked Then conds.Add("idFact IS NULL")
                      Dim pointe = CInt(cbPointe.SelectedValue)
                      If pointe <> 2 Then conds.Add("pointe = " & CStr(pointe))
                  End Sub)
        conds.Add("tempo = 0")
        ' The isFact field lands in the colDefBL.idFact column ("Facturé"), which ProcessDeleteBon
        ' tests.
        Return FillFromView("DSRechBL", "RechLivraison", conds, {"", "numero", "id", "typeLib", "dateLivr", "nomMag", "nomFourn", "quantite", "montant", "obs", "isFact"})
    End Function

    Protected Overrides Function InitDetailForm() As frmDetailBon
        Return New frmDetailBL
    End Function

    Protected Overrides Function ProcessDeleteBon(ByVal row As Integer) As Boolean
        ' An invoiced note is refused with a message, and False is returned so it is not counted
        ' as deleted.
        If fgResult(row, colDefBL.idFact) IsNot Nothing AndAlso CBool(fgResult(row, colDefBL.idFact)) Then
            SyvozaMessage.Show(String.Format("Le bon N°{0} est facturé: il ne peut être supprimé.", fgResult(row, colDefBL.numero)), "Suppression")
            Return False
        End If
        Using cpe As New cProcExec("DeleteBL")
            cpe.AddParam("idBon", CInt(fgResult(row, colDefBL.id)))
            ' deleteStock True also removes the note's stock moves.
            cpe.AddParam("deleteStock", True)
            cpe.Exec()
        End Using
        Return True
    End Function

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        btDelete.Enabled = enable
        btMerge.Enabled = enable
    End Sub

    Private Sub chkDisplayCA_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisplayCA.CheckedChanged
        pnlCA.Visible = chkDisplayCA.Checked
        ' The amount is copied from lblSolde when the box is toggled, not when the grid refills.
        lblCA.Value = lblSolde.Value
    End Sub

    Private Sub btMerge_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btMerge.Click
        Dim ids As New List(Of Integer)
        ' Ticked rows are collected in grid order, so the topmost ticked note becomes the target.
        For r = fgResult.Rows.Fixed To fgResult.Rows.Count - 1
            If fgResult.GetCellCheck(r, selectionCol) = C1.Win.C1FlexGrid.CheckEnum.Checked Then ids.Add(CInt(fgResult(r, colDefBL.id)))
        Next
        If ids.Count < 2 Then
            SyvozaMessage.Show("Sélectionnez au moins deux bons à fusionner.", "Fusion de bons")
            Exit Sub
        End If
        ' Every other ticked note is merged into the first. With ids 12, 15 and 20, this calls
        ' MergeBL(12, 15) then MergeBL(12, 20).
        For i = 1 To ids.Count - 1
            cToolsBon.MergeBL(ids(0), ids(i), True)
        Next
        ProcessStartSearch()
    End Sub

    Private Sub btSaisie_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSaisie.Click
        Using frm As New frmCommande
            ' The internal search makes a transfer (Retro) note and the supplier search a delivery
            ' note. Both refresh afterwards.
            frm.ShowDialog(If(TypeOf Me Is frmRechBLInterne, TypeBon.Retro, TypeBon.Livraison))
        End Using
        ProcessStartSearch()
    End Sub

    Private Sub btLoadFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLoadFile.Click
        Using dlg As New OpenFileDialog
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            Using frm As New frmSaisieCB
                ' The chosen file is handed to frmSaisieCB, which builds the same kind of note as
                ' btSaisie.
                frm.CodeFileName = dlg.FileName
                frm.ShowDialog(If(TypeOf Me Is frmRechBLInterne, TypeBon.Retro, TypeBon.Livraison))
            End Using
        End Using
        ProcessStartSearch()
    End Sub

    Private Sub btCreaStock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCreaStock.Click
        Using frm As New frmCommande
            ' Stock creation is entered through frmCommande like a manual note.
            frm.ShowDialog(TypeBon.CreationStock)
        End Using
        ProcessStartSearch()
    End Sub

End Class

''' <summary>
''' Search of the internal transfer notes (type 3 and above); in entry mode (SetModeSaisie) the
''' zoom receives the chosen transfer in the destination store.
''' </summary>
Public Class frmRechBLInterne
    Inherits frmRechBL

    Public Sub New()
        MyBase.New()
        modeBon = ModeBon.Interne
        ' Merging is not offered for transfer notes.
        btMerge.Visible = False
        Me.Text = "Recherche des bons de rétrocession"
    End Sub

    Protected Overrides Function TypeFilter() As String
        If filterFact.Length <> 0 Then Return filterFact
        ' Only Retrocession notes are listed unless filterFact overrides it. The type combo is
        ' ignored.
        Return "type = " & CStr(CInt(TypeBonLivraison.Retrocession))
    End Function

    Protected Overrides Function InitDetailForm() As frmDetailBon
        Return New frmDetailBLInterne
    End Function

    ''' <summary>Entry mode works from one sender store, chosen in elemSel (002 frmRechBLFactInterne reads it there).</summary>
    Public Overloads Overrides Sub SetModeSaisie()
        MyBase.SetModeSaisie()
        ' Restricted to one sender store at a time.
        elemSel.SingleSelection = True
    End Sub

    ''' <summary>
    ''' Reception of transfers (cmd_SaisieLivrRetro): a transfer confirmed by OK on its detail screen is
    ''' marked as checked (pointé), which the automatic internal invoicing (002 frmAutoFactInterne) requires.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        ' Only entry mode for BLInterne receives the transfer. Any other case opens it normally.
        If Not modeSaisie OrElse typeBL <> TypeBonLivraison.BLInterne Then
            MyBase.ZoomGrid(gridRow)
            Exit Sub
        End If
        Dim idBLI = CInt(gridRow(colId))
        Using frm = InitDetailForm()
            ' Any answer but OK leaves the transfer unchecked and skips the refresh.
            If frm.ShowDialog(idBLI, AutoPrintMode.Disabled) <> DialogResult.OK Then Exit Sub
        End Using
        Using dc As New dcBonsDataContext(gDBConfigMgr.cxString)
            ' The id is passed as a command parameter through {0}.
            dc.ExecuteCommand("UPDATE dbo.LivraisonRetour SET pointe = 1 WHERE id = {0}", idBLI)
        End Using
        ' When Effitrace is in use, it is told of the checking as well.
        If cBaseEffitraceMgr.IsInUse Then gEffitraceMgr.PointageBLI(idBLI)
        ProcessStartSearch()
    End Sub

End Class
