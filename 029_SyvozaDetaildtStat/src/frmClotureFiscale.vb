''' <summary>
''' Fiscal closing: for each selected store, the till data of the exercise chosen (by default the
''' previous one) and whether it is closed; "Clôturer" closes the stores not yet closed through
''' ClotureMgr.
''' </summary>
Public Class frmClotureFiscale

    ''' <summary>
    ''' These are the grid column indexes, in the order Columns declares them; Cloturer reads cells
    ''' through them, so both must change together.
    ''' </summary>
    Private Enum colDef
        idMag = 0
        magasin
        nbrCaisses
        nbrTickets
        montant
        cloturee
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Only the action button is shown, and no total row is added, so the data rows are the
        ' stores.
        ShowOptions(False, False, False, True)
        btAction.Text = "Clôturer"
        hasTotalRow = False
        ' The default period is the exercise before the one FinExercice ends: if FinExercice is
        ' the last day of year Y, fin is the last day of Y−1 and the start is that day one year
        ' earlier plus one day, 1 January Y−1.
        Dim fin As Date = ClotureMgr.FinExercice.AddYears(-1)
        ucDateSel.InitValues(fin.AddYears(-1).AddDays(1), fin)
    End Sub

    Protected Overrides Function Columns() As List(Of cGridColDesc)
        ' The hidden first column receives the store id from the procedure's first column;
        ' Cloturer needs it to close that store.
        Return New List(Of cGridColDesc) From {
            New cGridColDesc("id", cGridColDesc.gridColType.tInteger) With {.Visible = False},
            Col("Magasin", cGridColDesc.gridColType.tString), Col("Nbr caisses", cGridColDesc.gridColType.tInteger),
            Col("Nbr tickets", cGridColDesc.gridColType.tInteger), Col("C.A. TTC", cGridColDesc.gridColType.tMoney),
            Col("Clôturée", cGridColDesc.gridColType.tBoolean)}
    End Function

    Protected Overrides ReadOnly Property ProcName As String
        Get
            Return "dtStat_ClotureAPreparer"
        End Get
    End Property

    Protected Overrides Sub EnableActionButtons(enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' The close button follows the base enabling, and a period change disables it until a new
        ' search fills the grid.
        btAction.Enabled = enable
    End Sub

    ''' <summary>Closes the period for each store shown that is not closed yet; returns how many.</summary>
    Public Function Cloturer() As Integer
        Dim n As Integer = 0
        For r As Integer = fgResult.Rows.Fixed To fgResult.Rows.Count - 1
            ' Node rows and rows without a store id are skipped.
            If fgResult.Rows(r).IsNode OrElse fgResult(r, colDef.idMag) Is Nothing Then Continue For
            ' Stores already marked as closed are left alone.
            If CBool(fgResult(r, colDef.cloturee)) Then Continue For
            ' The period comes from the selector, which matches the searched one because changing
            ' it disables the button.
            ClotureMgr.Cloture(CInt(fgResult(r, colDef.idMag)), ucDateSel.StartDate(), ucDateSel.EndDate())
            ' Marking the row lets a second click on the same results skip this store.
            fgResult(r, colDef.cloturee) = True
            n += 1
        Next
        Return n
    End Function

    Private Sub btAction_Click(sender As Object, e As EventArgs) Handles btAction.Click
        ' The closing is definitive, so nothing is closed unless the user answers Yes.
        If slTools.SyvozaMessage.Show(String.Format("Confirmez-vous la clôture fiscale de la période du {0} au {1} ? Elle est définitive.",
                                                    ucDateSel.StartDateStr(), ucDateSel.EndDateStr()), "Clôture fiscale",
                                      slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim n As Integer = Cloturer()
            slTools.SyvozaMessage.Show(String.Format("{0} magasin(s) clôturé(s).", n), "Clôture fiscale")
        End If
    End Sub
End Class
