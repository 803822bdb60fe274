''' <summary>
''' Discounts given at the tills of the selected stores in the period, per discount type: lines, quantity, amount sold, discount and its share.
''' </summary>
Public Class frmStatRemises

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Type de remise", cGridColDesc.gridColType.tString),
            Col("Nbr lignes", cGridColDesc.gridColType.tInteger, True),
            Col("Quantité", cGridColDesc.gridColType.tDecimal, True),
            Col("Prix vendu", cGridColDesc.gridColType.tMoney, True),
            Col("Remise", cGridColDesc.gridColType.tMoney, True),
            Col("% remise", cGridColDesc.gridColType.tPercent)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_Remises"
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            Return 4
        End Get
    End Property
End Class
