''' <summary>
''' Objectives (Objectif) of each selected store over the period compared with its turnover (StatMag).
''' </summary>
Public Class frmCompareObjCA

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The procedure's columns map to these by position; objective, turnover and gap get totals,
    ''' while the achieved percentage has none.
    ''' </summary>
    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Magasin", cGridColDesc.gridColType.tString),
            Col("Objectif", cGridColDesc.gridColType.tMoney, True),
            Col("C.A.", cGridColDesc.gridColType.tMoney, True),
            Col("Écart", cGridColDesc.gridColType.tMoney, True),
            Col("Réalisé", cGridColDesc.gridColType.tPercent)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_CompareObjCA"
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            ' The chart shows one bar per store, labelled from column 0, drawing the turnover in
            ' column 2.
            Return 2
        End Get
    End Property
End Class
