''' <summary>
''' The best-selling (or most bought) models of the period in the selected stores, ranked by
''' quantity or by amount, the first N only.
''' </summary>
Public Class frmHitParade

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Only the option combo and the count box are shown.
        ShowOptions(True, False, True, False)
        lblOption.Text = "Classement :"
        ' The ids 1 and 2 go to the procedure as "tri" and also choose the chart column.
        SetList(cbOption, New List(Of ListItem) From {New ListItem("Par quantité", 1), New ListItem("Par montant", 2)})
        rankCol = 0
    End Sub

    Protected Overrides Sub InitializeDialog()
        ' typeStat is set by ShowDialog(mode) only before the form is shown, so the title is
        ' chosen here and not in the constructor.
        Me.Text = If(typeStat = slCommun.defs.TypeStatEnum.STAT_ACHAT, "Hit-parade des achats", "Hit-parade des ventes")
        MyBase.InitializeDialog()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Rang", cGridColDesc.gridColType.tInteger), Col("Modèle", cGridColDesc.gridColType.tString),
            Col("Fournisseur", cGridColDesc.gridColType.tString), Col("Quantité", cGridColDesc.gridColType.tDecimal, True),
            Col("Montant", cGridColDesc.gridColType.tMoney, True)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_HitParade"
        End Get
    End Property

    Protected Overrides Sub AddParams(params As List(Of KeyValuePair(Of String, Object)))
        ' Any mode other than STAT_ACHAT is sent as sales (2).
        params.Add(New KeyValuePair(Of String, Object)("typestat", If(typeStat = slCommun.defs.TypeStatEnum.STAT_ACHAT, 1, 2)))
        params.Add(New KeyValuePair(Of String, Object)("tri", SelectedId(cbOption)))
        ' The count box value is the number of ranked models asked of the procedure.
        params.Add(New KeyValuePair(Of String, Object)("nombre", CInt(nudNombre.Value)))
    End Sub

    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 1
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            ' The chart follows the ranking: by amount (id 2) it draws column 4, Montant;
            ' otherwise it draws column 3, Quantité.
            Return If(SelectedId(cbOption) = 2, 4, 3)
        End Get
    End Property
End Class
