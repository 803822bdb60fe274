Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect.defs

''' <summary>
''' Search of the supplier orders (DSRechBC, view RechCommande). In entry mode (SetModeSaisie,
''' "Livraison de commande") the chosen order is received: a delivery note is made of what is
''' still to deliver and opened for validation; its validation raises the stock.
''' </summary>
Public Class frmRechBC

    ''' <summary>
    ''' The order must match ColList in the constructor and the field list passed to FillFromView.
    ''' Each value is used as a grid column index.
    ''' </summary>
    Public Enum colDefBC
        selection = 0
        id
        numero
        dateCom
        nomMag
        nomFourn
        quantite
        qttLivree
        montant
        etat
        obs
        lastCol
    End Enum

    Public Sub New()
        InitializeComponent()
        ' These tell the base search form which columns hold the id, the note number, the summed
        ' amount, the tick box and the total label.
        colId = colDefBC.id
        colNumBon = colDefBC.numero
        soldeColPlus = colDefBC.montant
        selectionCol = colDefBC.selection
        totalLabelCol = colDefBC.nomMag
        ' Inside the base constructor, TypeOf Me already sees the subclass, so frmRechBCInterne
        ' gets the "Dépôt" heading.
        ColList = New List(Of cGridColDesc) From {
            New cGridColDesc(" ", GetType(Boolean)) With {.AllowEdit = True},
            New cGridColDesc("id", GetType(Integer)) With {.Visible = False},
            New cGridColDesc("Numéro", GetType(String)),
            New cGridColDesc("Date", GetType(Date)),
            New cGridColDesc("Magasin", GetType(String)),
            New cGridColDesc(If(TypeOf Me Is frmRechBCInterne, "Dépôt", "Fournisseur"), GetType(String)),
            New cGridColDesc("Commandé", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Livré", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("Montant", GetType(Decimal), "N2") With {.HasTotal = True},
            New cGridColDesc("État", GetType(String)),
            New cGridColDesc("Observations", GetType(String))}
        ' FillGrid reads these indices: 1 adds the not-fully-delivered condition, 2 the
        ' fully-delivered one, and 0 adds nothing.
        cbEtatBC.Items.AddRange(New Object() {"Toutes", "À livrer", "Soldées"})
        cbEtatBC.SelectedIndex = 0
        ' Delivery is offered only in entry mode, where SetModeSaisie shows this button.
        btLivrer.Visible = False
    End Sub

    Public Overrides Sub SetModeSaisie()
        MyBase.SetModeSaisie()
        btLivrer.Visible = True
        ' Entry mode starts on "À livrer", listing only orders with something left to receive.
        cbEtatBC.SelectedIndex = 1
        Me.Text = "Livraison de commande - sélection de la commande"
    End Sub

    ''' <summary>Condition on the kind of order listed (supplier or internal).</summary>
    Protected Overridable Function TypeFilter() As String
        Return "interne = 0"
    End Function

    Protected Overrides Function FillGrid() As Integer
        Dim conds = CommonConditions("dateCom", "idMag", "idFourn")
        conds.Add(TypeFilter())
        ' Only rows with tempo = 0 are listed, in both the supplier and internal searches.
        conds.Add("tempo = 0")
        ' The state combo is read inside OnUi, like the other control reads of these searches.
        OnUi(Sub()
                      Select Case cbEtatBC.SelectedIndex
                          ' An order is "à livrer" while the delivered quantity is below the
                          ' ordered one. Ordered 10 with 10 delivered counts as soldée.
                          Case 1 : conds.Add("qttLivree < quantite")
                          Case 2 : conds.Add("qttLivree >= quantite")
                      End Select
                  End Sub)
        ' Fields are mapped in colDefBC order, and "" fills the tick column. etatLib feeds the
        ' "État" column.
        Return FillFromView("DSRechBC", "RechCommande", conds, {"", "id", "numero", "dateCom", "nomMag", "nomFourn", "quantite", "qttLivree", "montant", "etatLib", "obs"})
    End Function

    Protected Overrides Function InitDetailForm() As frmDetailBon
        Return New frmDetailBC
    End Function

    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        ' In entry mode a zoom receives the order instead of opening it. The refresh then drops an
        ' order that became fully delivered from the "À livrer" list.
        If modeSaisie Then
            LivrerCommande(CInt(gridRow(colDefBC.id)))
            ProcessStartSearch()
        Else
            MyBase.ZoomGrid(gridRow)
        End If
    End Sub

    ''' <summary>
    ''' Makes the delivery note of what order idCom still awaits and opens it; OK validates it
    ''' (stock and delivered quantities), any other answer deletes it.
    ''' </summary>
    Public Function LivrerCommande(ByVal idCom As Integer) As Boolean
        Dim idBL As Integer
        ' AddBLFromBC builds today's delivery note from what the order still awaits and returns
        ' its id through the output parameter.
        Using cpe As New cProcExec("AddBLFromBC")
            cpe.AddParam("idCom", idCom)
            cpe.AddParam("date", Today)
            cpe.AddParam("id", 0, ParameterDirection.Output)
            cpe.Exec()
            idBL = cpe.IntParamValue("id")
        End Using
        ' An id of 0 or less means no note was made because nothing is left to deliver.
        If idBL <= 0 Then
            SyvozaMessage.Show("Cette commande n'a plus rien à livrer.", Me.Text)
            Return False
        End If
        Dim ok As Boolean
        ' Overridable, so internal orders open their note in frmDetailBLInterne.
        Using frm = InitDetailBLForm()
            frm.SetSaisieCBMode()
            ok = (frm.ShowDialog(idBL, AutoPrintMode.Disabled) = DialogResult.OK)
        End Using
        ' Any answer but OK deletes the note. deleteStock is False here, unlike the delete in
        ' frmRechBL.
        If Not ok Then
            Using cpe As New cProcExec("DeleteBL")
                cpe.AddParam("idBon", idBL)
                cpe.AddParam("deleteStock", False)
                cpe.Exec()
            End Using
        End If
        Return ok
    End Function

    ''' <summary>Detail screen of the delivery note made from an order.</summary>
    Protected Overridable Function InitDetailBLForm() As frmDetailBaseBL
        Return New frmDetailBL
    End Function

    ''' <summary>
    ''' Deletion always reports success. Errors from DeleteBC are not caught here.
    ''' </summary>
    Protected Overrides Function ProcessDeleteBon(ByVal row As Integer) As Boolean
        Using cpe As New cProcExec("DeleteBC")
            cpe.AddParam("idBon", CInt(fgResult(row, colDefBC.id)))
            cpe.Exec()
        End Using
        Return True
    End Function

    Private Sub btLivrer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLivrer.Click
        ' Acts only on a data row: the current row must be past the fixed rows and not a tree
        ' group node.
        If fgResult.Row >= fgResult.Rows.Fixed AndAlso Not fgResult.Rows(fgResult.Row).IsNode Then ZoomGrid(fgResult.Rows(fgResult.Row))
    End Sub

End Class

''' <summary>Internal orders (store to depot); their delivery is an internal transfer note.</summary>
Public Class frmRechBCInterne
    Inherits frmRechBC

    Public Sub New()
        MyBase.New()
        ' Internal mode for the base search, alongside the "interne = 1" filter below.
        modeBon = ModeBon.Interne
        Me.Text = "Recherche des commandes internes"
    End Sub

    Protected Overrides Function TypeFilter() As String
        Return "interne = 1"
    End Function

    Protected Overrides Function InitDetailForm() As frmDetailBon
        Return New frmDetailBCInterne
    End Function

    Protected Overrides Function InitDetailBLForm() As frmDetailBaseBL
        Return New frmDetailBLInterne
    End Function

End Class

''' <summary>Internal orders grouped by article over the selected stores (what the depot has to send).</summary>
Public Class frmRechBCIG
    Inherits frmRechBCInterne

    Public Sub New()
        MyBase.New()
        Me.Text = "Commandes internes groupées"
        btDelete.Visible = False
    End Sub

    ''' <summary>
    ''' Rows are grouped under a tree on the store column and sorted by store after the normal fill.
    ''' The row count of the base fill is returned unchanged.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        Dim n = MyBase.FillGrid()
        OnUi(Sub()
                      fgResult.Tree.Column = colDefBC.nomMag
                      fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, colDefBC.nomMag)
                  End Sub)
        Return n
    End Function

End Class
