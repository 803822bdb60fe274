''' <summary>
''' Turnover per seller (StatVendeur) in the selected stores and the period: articles, turnover, share of the total and average price.
''' </summary>
Public Class frmSyntCAVendeur

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Vendeur", cGridColDesc.gridColType.tString),
            Col("Nbr articles", cGridColDesc.gridColType.tInteger, True),
            Col("C.A.", cGridColDesc.gridColType.tMoney, True),
            Col("Part", cGridColDesc.gridColType.tPercent),
            Col("Prix moyen", cGridColDesc.gridColType.tMoney)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_SyntCAVendeur"
        End Get
    End Property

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
