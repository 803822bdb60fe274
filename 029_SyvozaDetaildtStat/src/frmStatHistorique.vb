''' <summary>
''' Month by month history of the purchases or sales of the period in the selected stores, for
''' one supplier or all.
''' </summary>
Public Class frmStatHistorique

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Only the supplier combo is shown.
        ShowOptions(False, True, False, False)
        lblFiltre.Text = "Fournisseur :"
        ' By default, the period runs from 1 January of the current year to today.
        ucDateSel.InitValues(New Date(Today.Year, 1, 1), Today)
    End Sub

    Protected Overrides Sub InitializeDialog()
        ' typeStat is set by ShowDialog(mode) before the form is shown, so the title is chosen
        ' here.
        Me.Text = If(typeStat = slCommun.defs.TypeStatEnum.STAT_ACHAT, "Historique des achats", "Historique des ventes")
        ' Type 1 entries of FournMag are listed after "(Tous)", whose id 0 is sent as idFourn for
        ' all suppliers.
        SetList(cbFiltre, ListWithAll("SELECT id, raison_sociale FROM FournMag WHERE [type] = 1 ORDER BY raison_sociale"))
        MyBase.InitializeDialog()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Mois", cGridColDesc.gridColType.tString), Col("Quantité", cGridColDesc.gridColType.tDecimal, True),
            Col("Montant", cGridColDesc.gridColType.tMoney, True)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_Historique"
        End Get
    End Property

    Protected Overrides Sub AddParams(params As List(Of KeyValuePair(Of String, Object)))
        ' Any mode other than STAT_ACHAT is sent as sales (2).
        params.Add(New KeyValuePair(Of String, Object)("typestat", If(typeStat = slCommun.defs.TypeStatEnum.STAT_ACHAT, 1, 2)))
        params.Add(New KeyValuePair(Of String, Object)("idFourn", SelectedId(cbFiltre)))
    End Sub

    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            ' The chart shows one bar per month with the amount in column 2.
            Return 2
        End Get
    End Property
End Class
