''' <summary>
''' Purchase or sales statistics (StatAchat/StatVente) of the period and the selected stores,
''' grouped by model, supplier, category, sub-category or store, for one supplier or all. The two
''' comparison modes put the same period of the year before beside it.
''' </summary>
Public Class frmStatRecherche

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ShowOptions(True, True, False, False)
        lblFiltre.Text = "Fournisseur :"
        ' Groupes is called from this constructor, so an override runs before the derived class's
        ' own constructor body and must not use fields that body sets.
        SetList(cbOption, Groupes())
    End Sub

    Protected Overridable Function Groupes() As List(Of ListItem)
        ' These ids go to the procedure as "groupe"; a derived screen may append more, as the
        ' reference grouping does with 6.
        Return New List(Of ListItem) From {New ListItem("Modèle", 1), New ListItem("Fournisseur", 2), New ListItem("Catégorie", 3),
                                           New ListItem("Sous-catégorie", 4), New ListItem("Magasin", 5)}
    End Function

    Protected ReadOnly Property CompareMode As Boolean
        Get
            ' Both comparison modes, on turnover and on purchases, count as compare mode.
            Return typeStat = slCommun.defs.TypeStatEnum.ComparaisonCa OrElse typeStat = slCommun.defs.TypeStatEnum.ComparaisonAchats
        End Get
    End Property

    ''' <summary>1 purchases, 2 sales, as the statistic lines store them.</summary>
    Protected ReadOnly Property StatLigneType As Integer
        Get
            ' STAT_ACHAT and ComparaisonAchats give 1; every other mode, including STAT_VENTE and
            ' ComparaisonCa, gives 2.
            Select Case typeStat
                Case slCommun.defs.TypeStatEnum.STAT_ACHAT, slCommun.defs.TypeStatEnum.ComparaisonAchats : Return 1
                Case Else : Return 2
            End Select
        End Get
    End Property

    Protected Overrides Sub InitializeDialog()
        ' typeStat is set by ShowDialog(mode) before the form is shown, so the title is chosen
        ' here.
        If CompareMode Then
            Me.Text = If(StatLigneType = 1, "Comparaison des achats avec l'année précédente", "Comparaison du C.A. avec l'année précédente")
        Else
            Me.Text = If(StatLigneType = 1, "Consultation des statistiques d'achats", "Consultation des statistiques de ventes")
        End If
        SetList(cbFiltre, ListWithAll("SELECT id, raison_sociale FROM FournMag WHERE [type] = 1 ORDER BY raison_sociale"))
        MyBase.InitializeDialog()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        ' In compare mode the procedure, called with compare=1, must return these six columns in
        ' this order, since the base fill copies by position.
        If CompareMode Then
            Return New List(Of cGridColDesc) From {
                Col("Libellé", cGridColDesc.gridColType.tString), Col("Quantité", cGridColDesc.gridColType.tDecimal, True),
                Col("Montant", cGridColDesc.gridColType.tMoney, True), Col("Quantité N-1", cGridColDesc.gridColType.tDecimal, True),
                Col("Montant N-1", cGridColDesc.gridColType.tMoney, True), Col("Évolution", cGridColDesc.gridColType.tPercent)}
        End If
        ' In both layouts Montant is column 2, so the chart column is valid whichever is used.
        Return New List(Of cGridColDesc) From {
            Col("Libellé", cGridColDesc.gridColType.tString), Col("Quantité", cGridColDesc.gridColType.tDecimal, True),
            Col("Montant", cGridColDesc.gridColType.tMoney, True), Col("Prix d'achat", cGridColDesc.gridColType.tMoney, True),
            Col("Prix de vente", cGridColDesc.gridColType.tMoney, True), Col("Coef.", cGridColDesc.gridColType.tDecimal)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_Recherche"
        End Get
    End Property

    Protected Overrides Sub AddParams(params As List(Of KeyValuePair(Of String, Object)))
        params.Add(New KeyValuePair(Of String, Object)("typestat", StatLigneType))
        params.Add(New KeyValuePair(Of String, Object)("groupe", SelectedId(cbOption)))
        params.Add(New KeyValuePair(Of String, Object)("idFourn", SelectedId(cbFiltre)))
        ' The compare flag tells the procedure which column layout to return.
        params.Add(New KeyValuePair(Of String, Object)("compare", If(CompareMode, 1, 0)))
    End Sub

    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            ' The chart draws column 2, Montant, in both layouts.
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' A change of grouping or supplier disables the action buttons, as a period change does in the
    ''' base, since the shown results no longer match.
    ''' </summary>
    Private Sub cbOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOption.SelectedIndexChanged, cbFiltre.SelectedIndexChanged
        EnableActionButtons(False)
    End Sub
End Class
