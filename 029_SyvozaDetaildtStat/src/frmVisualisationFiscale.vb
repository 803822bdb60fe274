''' <summary>
''' The fiscal closings (ClotureFiscale) of the selected stores ending in the period, with the check of their fingerprint chain.
''' </summary>
Public Class frmVisualisationFiscale

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ucDateSel.InitValues(New Date(Today.Year - 5, 1, 1), New Date(Today.Year, 12, 31))
        hasTotalRow = False
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        Return New List(Of cGridColDesc) From {
            Col("Magasin", cGridColDesc.gridColType.tString),
            Col("Du", cGridColDesc.gridColType.tShortDate),
            Col("Au", cGridColDesc.gridColType.tShortDate),
            Col("Clôturée le", cGridColDesc.gridColType.tShortDate),
            Col("Nbr tickets", cGridColDesc.gridColType.tInteger),
            Col("C.A. TTC", cGridColDesc.gridColType.tMoney),
            Col("Cumul perpétuel", cGridColDesc.gridColType.tMoney),
            Col("Empreinte", cGridColDesc.gridColType.tString),
            Col("Intègre", cGridColDesc.gridColType.tBoolean)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_VisualisationFiscale"
        End Get
    End Property

    ''' <summary>The closings, each with the check of its fingerprint against its figures and the previous one.</summary>
    Protected Overrides Function FillGrid() As Integer
        BeginDatabaseSearch()
        Dim dt As DataTable = ReadProc(ProcName, searchParams)
        EndDatabaseSearch()
        For Each dr As DataRow In dt.Rows
            Dim r As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add()
            For c As Integer = 0 To fgResult.Cols.Count - 2
                r(c) = dr(c)
            Next
            r(fgResult.Cols.Count - 1) = (ClotureMgr.Empreinte(dr, CStr(dr("empreintePrec"))) = CStr(dr("empreinte")))
        Next
        Return dt.Rows.Count
    End Function
End Class
