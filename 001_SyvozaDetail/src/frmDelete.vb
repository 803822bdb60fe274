' Lets an administrator purge old records for each store over a date range. FillGrid adds one grid
' row per selected store, then runs the stored procedure of each checked category in count-only
' mode, so the grid shows what would be removed. The delete button asks for confirmation and then
' runs the same procedures with doIt True. The real purge is refused when the start date is later
' than the last archive date. The coldef enum and myColList share positions, so each enum value is
' the grid column of one category.
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input


Public Class frmDelete
    Inherits Syvoza.slBaseGrid.frmBaseRech

#Region ""

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyBase.ColList = myColList
    End Sub
#End Region

    ''' <summary>
    ''' Column indices into fgResult. Each member's position must match the entry at the same
    ''' position in myColList, because cells and Cols are addressed by these values.
    ''' </summary>
    Private Enum coldef
        idMag
        mag
        nbrCaisses
        nbrVtAnnul
        nbrBC
        nbrBL
        nbrBI
        nbrBLCli
        nbrFact
        nbrFactInt
        nbrFactCli
        statA
        statV
        statMag
        statVend
        depenses
        fidel
        log
        lastCol
    End Enum

''' <summary>
''' Column layout handed to the base form in the constructor. Its order follows coldef: the store id
''' and name come first, then one count column per purge category.
''' </summary>
Private myColList As New List(Of cGridColDesc) From
{
New cGridColDesc("idMag", cGridColDesc.gridColType.transparent, 1),
New cGridColDesc(My.Resources.ButtonMagasin, cGridColDesc.gridColType.text),
New cGridColDesc(My.Resources.ButtonCaisses, cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("Vt. annul.", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("B.C.", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("B.L.", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("B.I.", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("B.L. Client", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("Fact.", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("Fact. Int.", cGridColDesc.gridColType.transparent, 3),
        New cGridColDesc("Fact. Client", cGridColDesc.gridColType.transparent, 3),
        New cGridColDesc("Achats", cGridColDesc.gridColType.transparent, 3),
        New cGridColDesc("Ventes", cGridColDesc.gridColType.transparent, 3),
        New cGridColDesc("C.A.", cGridColDesc.gridColType.transparent, 3),
        New cGridColDesc("Vendeurs", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("Dépenses", cGridColDesc.gridColType.transparent, 3),
New cGridColDesc(My.Resources.ButtonFidelite, cGridColDesc.gridColType.transparent, 3),
New cGridColDesc("Traces", cGridColDesc.gridColType.transparent, 3)
}


''' <summary>
''' Sets the required access level and the icon before the base dialog is shown.
''' </summary>
Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        MyBase.RequiredLevel = slBase.AccessLevel.AL_TotalAdmin
        MyBase.RevertToOldLevel = True
        MyBase.SetIcon(My.Resources.purge_16)
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ' Client delivery notes and client invoices are hidden when slCommun.Utils.CanUsePR is False.
        If Not slCommun.Utils.CanUsePR Then
            chkFactClient.Visible = False
            chkBLCli.Visible = False
        End If
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Keeps the delete button enabled or disabled together with the base form's action buttons.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        btDelete.Enabled = enable
    End Sub

    ''' <summary>
    ''' Stores picked in the shared store selector, captured again on each FillGrid.
    ''' </summary>
    Private dvMag As C1.Data.C1DataView

    ''' <summary>
    ''' Builds the rows from the selected stores, then fills the visible count columns with a dry
    ''' run. Returns the number of stores.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
dvMag = slCommun.defs.gMagSelector.SelectedElemList()
MyBase.BeginDatabaseSearch()

Dim i, id As Integer
For i = 0 To dvMag.Count - 1
Dim dr As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add
id = CInt(dvMag(i)("id"))
dr(coldef.idMag) = id
dr(coldef.mag) = dvMag(i)("raison_sociale")
Next
' Preview only: each checked category reports how many rows it would remove, and nothing is
' deleted.
ComputeSearchDelete(False)
MyBase.EndDatabaseSearch()
Return dvMag.Count
    End Function

    ''' <summary>
    ''' Two confirmations guard the deletion: a general warning, then a second prompt when the grid
    ''' holds more than three rows, naming Count - 2 stores (five rows give three). Answering No to
    ''' either leaves the data untouched.
    ''' </summary>
    Private Sub ProcessDelete()
        If SyvozaMessage.Show(
            My.Resources.TxtATTENTIONVousAllezEffacerDesElementsDeLaBaseDeDonnees,
            My.Resources.TxtIlNYAuraAucunMoyenDeRecupererCesElementsUlterieurement,
            My.Resources.TxtConfirmezVousLEffacement,
            My.Resources.TitleAttention, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
            If fgResult.Rows.Count > 3 Then
                If SyvozaMessage.Show(String.Format(My.Resources.TxtFormatMagasinsSontSelectionnes, fgResult.Rows.Count - 2), My.Resources.TxtConfirmezVousLEffacement, My.Resources.TitleAttention, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Return
                End If
            End If
            Me.Cursor = Cursors.WaitCursor

            ClearTotalRows()

            ' Runs the real purge, though the archive-date check inside may still refuse it. The
            ' base search is started again afterwards.
            ComputeSearchDelete(True)
MyBase.ProcessStartSearch()

            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' With doIt False only counts are computed. With doIt True the whole purge is first checked
    ''' against the archive date and stopped at once if it is not allowed. Logs are the only
    ''' category whose end date includes the time.
    ''' </summary>
    Private Sub ComputeSearchDelete(ByVal doIt As Boolean)
If doIt Then
' Vérifier si on peut purger les données antérieures à la date de début
            Dim dateMaxArchive As String = cMiscOpt.GetOption(cMiscOpt.MiscOpt.MOP_MaxArchiveDate)
            ' The purge is refused when no archive date is stored, or when the chosen start date
            ' is later than the last archive date.
            If dateMaxArchive Is Nothing OrElse CDate(dateMaxArchive) < UcDateSel.StartDate() Then
	slTools.SyvozaMessage.Show("Vous ne pouvez-pas faire de purge sur cette plage de dates.", "La date de début est postérieure au dernier archivage", "Purge")
	Return
End If
End If
        ItemsSearchDelete(doIt, chkCaisse, "PurgeCaisses", coldef.nbrCaisses, False)
        ItemsSearchDelete(doIt, chkBC, "PurgeBC", coldef.nbrBC, False)
        ItemsSearchDelete(doIt, chkBL, "PurgeBL", coldef.nbrBL, False)
        ItemsSearchDelete(doIt, chkBI, "PurgeBLI", coldef.nbrBI, False)
        ItemsSearchDelete(doIt, chkBLCli, "PurgeBLClient", coldef.nbrBLCli, False)
        ItemsSearchDelete(doIt, chkFact, "PurgeFact", coldef.nbrFact, False)
        ItemsSearchDelete(doIt, chkFactInt, "PurgeFactInt", coldef.nbrFactInt, False)
        ItemsSearchDelete(doIt, chkFactClient, "PurgeFactClient", coldef.nbrFactCli, False)
        ItemsSearchDelete(doIt, chkStatsAchats, "PurgeStatsAchats", coldef.statA, False)
        ItemsSearchDelete(doIt, chkStatsVentes, "PurgeStatsVentes", coldef.statV, False)
        ItemsSearchDelete(doIt, chkStatsMag, "PurgeStatsMags", coldef.statMag, False)
        ItemsSearchDelete(doIt, chkStatsVend, "PurgeStatsVendeurs", coldef.statVend, False)
        ItemsSearchDelete(doIt, chkDepenses, "PurgeDepenses", coldef.depenses, False)
        ItemsSearchDelete(doIt, chkFidel, "PurgeFidel", coldef.fidel, False)
        ItemsSearchDelete(doIt, chkLog, "PurgeLogs", coldef.log, True)
    End Sub

    ''' <summary>
    ''' For a checked box, shows its column and runs procName once per grid row with that row's
    ''' store id, writing the output count back into the row. An unchecked box only hides the
    ''' column.
    ''' </summary>
    Private Sub ItemsSearchDelete(ByVal doIt As Boolean, ByVal chk As CheckBox, ByVal procName As String, ByVal col As coldef, ByVal includeTime As Boolean)
        If chk.Checked Then
            fgResult.Cols(col).Visible = True
            Using prc As New cProcExec(procName, True)
                ' Set to 600 so that long purges are not cut short by the default timeout.
                prc.CommandTimeout = 600
                prc.AddParam("doIt", doIt)
                prc.AddParam("from", UcDateSel.StartDateStr, 10, ParameterDirection.Input)
                prc.AddParam("to", UcDateSel.EndDateStr(includeTime), 10, ParameterDirection.Input)
                prc.AddParam("idMag", 0)
                prc.AddParam("cnt", 0, ParameterDirection.Output)
                Dim i As Integer
                ' Starts at 1, skipping the first row. The same command object is reused for every
                ' row, and only idMag changes between calls.
                For i = 1 To fgResult.Rows.Count - 1
                    prc.ChangeParamValue("idMag", fgResult(i, coldef.idMag))
                    prc.Exec()
                    ' Before the cell is overwritten, a nonzero count from the preview is logged
                    ' as the amount purged for that store and range.
                    If doIt AndAlso CInt(fgResult(i, col)) <> 0 AndAlso col <> coldef.nbrVtAnnul Then
                        slCommun.Utils.LogOperation(CInt(fgResult(i, coldef.idMag)), $"{procName} ({UcDateSel.StartDateStr} -> {UcDateSel.EndDateStr})", 0, CDec(CInt(fgResult(i, col))), TypeOperation.TO_SuperAdmin, 0, False, False)
                    End If
                    ' After a dry run this is the count found. After a real purge it is the count
                    ' the procedure returns from the deletion.
                    fgResult(i, col) = prc.IntParamValue("cnt")
                Next
            End Using
        Else
            fgResult.Cols(col).Visible = False
        End If
    End Sub
#End Region

    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        ProcessDelete()
    End Sub

End Class
