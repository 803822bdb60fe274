''' <summary>
''' Sales (StatVente) of each selected store in the period against the same period of the year before.
''' </summary>
Public Class frmVentesEvolutionMag

    ''' <summary>
    ''' This form shares dtStat_VentesEvolution with frmVentesEvolutionClient; the value of the
    ''' added parameter selects which of the two groupings comes back.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Magasin", cGridColDesc.gridColType.tString),
            Col("Quantité", cGridColDesc.gridColType.tDecimal, True),
            Col("C.A.", cGridColDesc.gridColType.tMoney, True),
            Col("Quantité N-1", cGridColDesc.gridColType.tDecimal, True),
            Col("C.A. N-1", cGridColDesc.gridColType.tMoney, True),
            Col("Évolution", cGridColDesc.gridColType.tPercent)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_VentesEvolution"
        End Get
    End Property

    ''' <summary>
    ''' clients = 0 here gives one row per store, as the first column (Magasin) expects;
    ''' frmVentesEvolutionClient sends 1 for rows per customer.
    ''' </summary>
    Protected Overrides Sub AddParams(params As List(Of KeyValuePair(Of String, Object)))
        params.Add(New KeyValuePair(Of String, Object)("clients", 0))
    End Sub

    ''' <summary>
    ''' The graph labels come from column 0 (Magasin) and its values from column 2 (C.A.) of the
    ''' period, never from the N-1 columns.
    ''' </summary>
    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            Return 2
        End Get
    End Property
End Class
