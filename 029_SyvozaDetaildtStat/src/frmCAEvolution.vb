''' <summary>
''' Turnover (StatMag) of the selected stores month by month over the period, against the same months of the year before.
''' </summary>
Public Class frmCAEvolution

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ucDateSel.InitValues(New Date(Today.Year, 1, 1), Today)
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Mois", cGridColDesc.gridColType.tString),
            Col("C.A.", cGridColDesc.gridColType.tMoney, True),
            Col("C.A. N-1", cGridColDesc.gridColType.tMoney, True),
            Col("Évolution", cGridColDesc.gridColType.tPercent)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_CAEvolution"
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
