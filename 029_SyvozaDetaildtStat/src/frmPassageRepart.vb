''' <summary>
''' Visits (tickets) of the selected stores in the period, spread over the ticket amount bands of the Bornes table.
''' </summary>
Public Class frmPassageRepart

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Tranche", cGridColDesc.gridColType.tString),
            Col("Nbr passages", cGridColDesc.gridColType.tInteger, True),
            Col("Part", cGridColDesc.gridColType.tPercent),
            Col("C.A.", cGridColDesc.gridColType.tMoney, True),
            Col("Panier moyen", cGridColDesc.gridColType.tMoney)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_PassageRepart"
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            Return 1
        End Get
    End Property
End Class
