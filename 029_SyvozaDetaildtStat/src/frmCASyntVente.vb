''' <summary>
''' Turnover synthesis of the tills per store: visits (tickets), articles sold, turnover, average basket and articles per visit.
''' </summary>
Public Class frmCASyntVente

    ''' <summary>
    ''' Only the base constructor and the designer setup run, so the period stays the base default,
    ''' from the first day of the current month to today.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The procedure must return its columns in this order, because the base fill copies them into
    ''' the grid by position; only the counts and the turnover carry a total.
    ''' </summary>
    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Magasin", cGridColDesc.gridColType.tString),
            Col("Nbr passages", cGridColDesc.gridColType.tInteger, True),
            Col("Nbr articles", cGridColDesc.gridColType.tDecimal, True),
            Col("C.A. TTC", cGridColDesc.gridColType.tMoney, True),
            Col("Panier moyen", cGridColDesc.gridColType.tMoney),
            Col("Articles/passage", cGridColDesc.gridColType.tDecimal)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_CASyntVente"
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphLabelCol As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overrides ReadOnly Property GraphValueCol As Integer
        Get
            ' The chart has one bar per store, labelled from column 0, drawing column 3, the
            ' turnover incl. tax.
            Return 3
        End Get
    End Property
End Class
