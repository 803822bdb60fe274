Imports Syvoza.slConnect

''' <summary>
''' Entry of the turnover objectives (Objectif) of one store, month by month over the period,
''' beside the turnover of the same month of the year before; "Enregistrer" writes them.
''' </summary>
Public Class frmSaisieObj

    ''' <summary>
    ''' dateMois is a hidden column that holds the first day of each month; SaveObjectifs sends it
    ''' as the date of the objective.
    ''' </summary>
    Private Enum colDef
        mois = 0
        objectif
        caN1
        dateMois
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Only the store combo and the action button are shown; the grid is editable and has no
        ' total row.
        ShowOptions(False, True, False, True)
        lblFiltre.Text = "Magasin :"
        btAction.Text = "Enregistrer"
        fgAllowEdit = True
        hasTotalRow = False
        ' By default, the period is the whole current year.
        ucDateSel.InitValues(New Date(Today.Year, 1, 1), New Date(Today.Year, 12, 31))
    End Sub

    Protected Overrides Sub InitializeDialog()
        ' The list holds only type 2 entries linked to this workstation in magView, with no
        ' "(Tous)" entry, because objectives are written for one store at a time.
        SetList(cbFiltre, SqlUtils.GetListOfListItemFromDB("SELECT id, raison_sociale FROM FournMag WHERE [type] = 2 AND " &
                                                          "id IN (SELECT idMag FROM magView WHERE idPoste = @idPoste) ORDER BY raison_sociale",
                                                          "@idPoste", MyPoste.PosteId))
        MyBase.InitializeDialog()
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        ' Objectif is the only editable column.
        Dim obj As cGridColDesc = Col("Objectif", cGridColDesc.gridColType.tMoney)
        obj.AllowEdit = True
        Return New List(Of cGridColDesc) From {
            Col("Mois", cGridColDesc.gridColType.tString), obj, Col("C.A. N-1", cGridColDesc.gridColType.tMoney),
            New cGridColDesc("Date", cGridColDesc.gridColType.tShortDate) With {.Visible = False}}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_ListeObjectifs"
        End Get
    End Property

    Private debut As Date
    Private fin As Date

    Protected Overrides Sub AddParams(params As List(Of KeyValuePair(Of String, Object)))
        ' The period is kept here, when the search parameters are read, because FillGrid builds
        ' its months from these two fields.
        debut = ucDateSel.StartDate()
        fin = ucDateSel.EndDate()
        ' Only the store id is added; the user and the dates come from the base.
        params.Add(New KeyValuePair(Of String, Object)("idMag", SelectedId(cbFiltre)))
    End Sub

    ''' <summary>One row per month of the period, with its objective and the turnover a year before.</summary>
    Protected Overrides Function FillGrid() As Integer
        ' This fill does not copy rows as the base does; it walks the months, so a month with no
        ' data still gets a row with 0.
        BeginDatabaseSearch()
        Dim dt As DataTable = ReadProc(ProcName, searchParams)
        EndDatabaseSearch()
        Dim n As Integer = 0
        ' For example, a period from 15 March to 10 May starts at 1 March; 1 April and 1 May are
        ' still ≤ 10 May, and 1 June stops the loop, which gives 3 rows.
        Dim mois As New Date(debut.Year, debut.Month, 1)
        While mois <= fin
            Dim objectif As Decimal = 0D, caN1 As Decimal = 0D
            ' All procedure rows of the same year and month are summed; a month with none keeps 0
            ' for both amounts.
            For Each dr As DataRow In dt.Select(String.Format("annee = {0} AND mois = {1}", mois.Year, mois.Month))
                objectif += CDec(dr("objectif"))
                caN1 += CDec(dr("caN1"))
            Next
            Dim r As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add()
            ' The month name uses the current culture.
            r(colDef.mois) = mois.ToString("MMMM yyyy")
            r(colDef.objectif) = objectif
            r(colDef.caN1) = caN1
            r(colDef.dateMois) = mois
            mois = mois.AddMonths(1)
            n += 1
        End While
        Return n
    End Function

    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' A store change disables the button, so the store saved is the one that was searched.
        btAction.Enabled = enable
    End Sub

    ''' <summary>Writes the objective of each month shown (0 clears it).</summary>
    Public Sub SaveObjectifs()
        ' The store is read from the combo at save time.
        Dim idMag As Integer = SelectedId(cbFiltre)
        For r As Integer = fgResult.Rows.Fixed To fgResult.Rows.Count - 1
            If fgResult.Rows(r).IsNode OrElse fgResult(r, colDef.dateMois) Is Nothing Then Continue For
            ' An empty cell is saved as 0.
            Dim montant As Decimal = If(fgResult(r, colDef.objectif) Is Nothing, 0D, CDec(fgResult(r, colDef.objectif)))
            ' One procedure call is made per month row, including months left at 0.
            SqlUtils.ExecSimpleProc("dtStat_SaveObjectif", "idMag", idMag, "date", CDate(fgResult(r, colDef.dateMois)), "montant", montant)
        Next
    End Sub

    Private Sub btAction_Click(sender As Object, e As EventArgs) Handles btAction.Click
        SaveObjectifs()
        slTools.SyvozaMessage.Show("Les objectifs ont été enregistrés.", "Objectifs")
    End Sub

    Private Sub cbFiltre_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFiltre.SelectedIndexChanged
        EnableActionButtons(False)
    End Sub
End Class
