' Builds a search screen that reports the discounts given on the tills of the chosen stores over a
' date range. FillGrid runs two queries over the same ticket lines: one for overall totals, kept
' in shared fields, and one grouped by discount type, which fills the grid. PostFillGrid then
' formats those fields into the summary labels, so it must run after FillGrid. PrepareHeaders
' copies the label texts into the print header, and CleanResults resets the labels when the dialog
' opens and before each search.
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun

Public Class frmRemises
    Inherits frmBaseRech

#Region "Constructeurs"

    ''' <summary>
    ''' Constructeur par défaut
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().


        ' Adapt after IC
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        ' The grid columns come from myColList, whose order must match colDef.
        ColList = myColList
        hasTotalRow = False

    End Sub

#End Region

#Region "Lancement"

    ''' <summary>
    ''' Sets the icon and the access needed, and clears the labels left from any earlier use, before
    ''' showing the dialog.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult

        SetIcon(My.Resources.Caisse_Remises_16)
        RequiredAccess = UserAccess.iCA
        CleanResults()

        Return MyBase.ShowDialog()

    End Function

#End Region

#Region "Recherche"

    ''' <summary>
    ''' Values are grid column indexes, so the order must match myColList; lastCol equals the column
    ''' count.
    ''' </summary>
    Private Enum colDef
        idTypeRemise = 0
        typeRemise
        prixVendu
        remise
        pRemise
        poidsRemise
        qtt
        lastCol
    End Enum

    Dim myColList As New List(Of cGridColDesc) From {
        New cGridColDesc("idTypeRemise", cGridColDesc.gridColType.Number, 1),
        New cGridColDesc("Type", cGridColDesc.gridColType.String),
        New cGridColDesc("Prix vendu", cGridColDesc.gridColType.Money),
        New cGridColDesc("Remise", cGridColDesc.gridColType.Money),
        New cGridColDesc("% remise", cGridColDesc.gridColType.Pourc),
        New cGridColDesc("Poids remise", cGridColDesc.gridColType.Pourc),
        New cGridColDesc("Quantité", cGridColDesc.gridColType.Number)
    }

    Private Sub CleanResults()
        lblTotCA.Text = "0"
        lblTotRemises.Text = "0"
        lblNbrArtVendus.Text = "0"
        lblNbrArtRemises.Text = "0"
        lblTotRatio.Text = "0 %"
        lblArtRatio.Text = "0 %"
    End Sub

    ''' <summary>
    ''' Filled by FillGrid and read by PostFillGrid.
    ''' </summary>
    Private totCA, totRemises, nbrVendus, nbrRemises As Decimal

    ''' <summary>
    ''' For each kind of discount given on the tills of the chosen stores over the period: the
    ''' amount sold, the discount, its share of the price before discount, its share of all
    ''' discounts, and the quantity; cancelled tickets are left out. The totals go to the labels.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        ' Shared FROM/WHERE clause for both queries. The bit test drops tickets flagged as
        ' cancelled, and a null option counts as no flags.
        Const lignes As String = "FROM TicketLigne l INNER JOIN Ticket t ON l.idTicket = t.id INNER JOIN Caisse c ON t.idCaisse = c.id " &
                                 "WHERE c.idMag IN (@mags) AND t.heure >= @d1 AND t.heure < @d2 AND (ISNULL(t.optionTicket, 0) & @annule) = 0"
        ' The end bound is the day after the end date and is exclusive, so the whole last day is
        ' included: an end date of 31 March gives t.heure < 1 April 00:00.
        Dim args() As Object = {"@mags", SelectedMagList(), "@d1", ucDateSel.StartDate.Date, "@d2", ucDateSel.EndDate.Date.AddDays(1), "@annule", CInt(TicketOptions.Annule)}
        ' ISNULL around each SUM makes an empty period return zeros instead of DBNull, so the CDec
        ' calls below succeed. The fourth sum counts only the quantity of lines that carry a
        ' discount.
        Dim tot = QueryTable("SELECT ISNULL(SUM(l.pVente), 0), ISNULL(SUM(l.remise), 0), ISNULL(SUM(l.quantite), 0), " &
                             "ISNULL(SUM(CASE WHEN l.remise <> 0 THEN l.quantite ELSE 0 END), 0) " & lignes, args)
        totCA = CDec(tot.Rows(0)(0)) : totRemises = CDec(tot.Rows(0)(1))
        nbrVendus = CDec(tot.Rows(0)(2)) : nbrRemises = CDec(tot.Rows(0)(3))
        ' Replace puts the LEFT JOIN before the only WHERE in lignes. Lines with no discount type
        ' are grouped under 0 and ''. Only discounted lines are kept, and the largest discount
        ' total comes first.
        Dim dt = QueryTable("SELECT ISNULL(l.idTypeRemise, 0), ISNULL(tr.nom, ''), SUM(l.pVente), SUM(l.remise), SUM(l.quantite) " &
                            lignes.Replace("WHERE", "LEFT JOIN TypeRemise tr ON tr.id = l.idTypeRemise WHERE") &
                            " AND l.remise <> 0 GROUP BY ISNULL(l.idTypeRemise, 0), ISNULL(tr.nom, '') ORDER BY SUM(l.remise) DESC", args)
        For Each r As DataRow In dt.Rows
            Dim vendu = CDec(r(2)), remise = CDec(r(3))
            With fgResult.Rows.Add
                .Item(colDef.idTypeRemise) = r(0)
                .Item(colDef.typeRemise) = r(1)
                .Item(colDef.prixVendu) = vendu
                .Item(colDef.remise) = remise
                ' pVente is the amount sold, so vendu + remise is the price before discount: with
                ' vendu 80 and remise 20 this gives 20 / 100 = 0.2.
                .Item(colDef.pRemise) = If(vendu + remise = 0, 0, remise / (vendu + remise))
                ' Share of this type in all discounts of the period; the zero guard avoids a
                ' division by zero.
                .Item(colDef.poidsRemise) = If(totRemises = 0, 0, remise / totRemises)
                .Item(colDef.qtt) = r(4)
            End With
        Next
        Return dt.Rows.Count
    End Function

    Protected Overrides Sub PostFillGrid()
        lblTotCA.Text = totCA.ToString("C")
        lblTotRemises.Text = totRemises.ToString("C")
        lblNbrArtVendus.Text = nbrVendus.ToString("0.##")
        lblNbrArtRemises.Text = nbrRemises.ToString("0.##")
        ' Same ratio as the grid's % remise, taken over the totals.
        lblTotRatio.Text = If(totCA + totRemises = 0, 0, totRemises / (totCA + totRemises)).ToString("P1")
        ' Share of sold quantity that was discounted; zero when nothing was sold.
        lblArtRatio.Text = If(nbrVendus = 0, 0, nbrRemises / nbrVendus).ToString("P1")
    End Sub

    Protected Overrides Function PreProcessSearch() As Boolean

        Call CleanResults()

        Return MyBase.PreProcessSearch()

    End Function


#End Region

#Region "Edition"

    Protected Overrides Sub PrepareHeaders()

        SetDefaultHeaderTable(ucDateSel)

        ' ajoute les lignes de détail
        Me.filterTable = cp.PrepareHeaderTable

        ' Four equal columns: quantities on the left pair and amounts on the right, taken from the
        ' labels so they show the last search.
        With Me.filterTable

            ' 4 colonnes
            .Cols.Count = 4
            .Cols(0).Width = New C1.C1Preview.Unit("25%parent")
            .Cols(2).Width = New C1.C1Preview.Unit("25%parent")
            .Cols(1).Width = New C1.C1Preview.Unit("25%parent")
            .Cols(3).Width = New C1.C1Preview.Unit("25%parent")

            .Cells(1, 0).Text = "Nbr articles vendus: "
            .Cells(1, 1).Text = lblNbrArtVendus.Text
            .Cells(2, 0).Text = "Nbr articles remisés: "
            .Cells(2, 1).Text = lblNbrArtRemises.Text
            .Cells(3, 0).Text = "Ratio: "
            .Cells(3, 1).Text = lblArtRatio.Text
            .Cells(1, 2).Text = "C.A. Total: "
            .Cells(1, 3).Text = lblTotCA.Text
            .Cells(2, 2).Text = "Remises incluses: "
            .Cells(2, 3).Text = lblTotRemises.Text
            .Cells(3, 2).Text = "Ratio: "
            .Cells(3, 3).Text = lblTotRatio.Text


        End With

    End Sub

#End Region

    Private Sub ucDateSel_ValueChanged(sender As Object, e As EventArgs) Handles ucDateSel.ValueChanged
        ' The labels and grid still hold results for the previous range, so the action buttons are
        ' turned off.
        EnableActionButtons(False)
    End Sub
End Class
