' Dialog that collects how a batch of item prices is to be changed: which price, the mode (reset,
' fixed price, percentage of sale price or margin on purchase price), a value, a rounding rule
' and, for average purchase price, the reference price. Callers open it through the ShowDialog
' overload with the selection flag and row count, then read the read-only properties once it
' closes. CheckedChanged handlers swap panels, relabel the value box and enable rounding as
' choices change. The OK handler validates and confirms, setting DialogResult back to None to keep
' the dialog open on any failure or refusal.
Imports Syvoza.slCommun
Imports Syvoza.slBase.defs
Imports Syvoza.slTools
Imports slBase

Partial Public Class frmModifPrix
    Inherits Syvoza.slBase.frmBaseDlg

#Region "Properties"
#Region "Appliquer"
    ''' <summary>
    ''' Reads the checkbox even when ShowDialog hid it because the caller had no selection.
    ''' </summary>
    Public ReadOnly Property ApplyToSelection() As Boolean
        Get
            Return chkOnlySelected.Checked
        End Get
    End Property
#End Region

#Region "A modifier"
    ''' <summary>
    ''' Obtient le prix à modifier
    ''' </summary>
    Friend ReadOnly Property PriceToChange() As PriceToChange
        Get
            ' Sale price wins, then clearance price; any other state, including the average
            ' purchase price option, falls to average purchase price.
            If rbPrixVente.Checked Then
                Return slStock.PriceToChange.PrixVente
            ElseIf rbPrixVenteSolde.Checked Then
                Return slStock.PriceToChange.PrixVenteSolde
            Else
                Return slStock.PriceToChange.PrixAchatMoyen
            End If
        End Get
    End Property

#End Region

#Region "Nouveau Prix"

    Public ReadOnly Property RAZ() As Boolean
        Get
            Return rbRAZ.Checked
        End Get
    End Property

    Public ReadOnly Property FixedPrice() As Boolean
        Get
            Return rbPrixFixe.Checked
        End Get
    End Property

    Public ReadOnly Property PercentPV() As Boolean
        Get
            Return rbPercentPV.Checked
        End Get
    End Property

    Public ReadOnly Property MargePA() As Boolean
        Get
            Return rbMargePA.Checked
        End Get
    End Property

    ''' <summary>
    ''' The OK check lets an empty box through in reset or average-price mode, and CDbl throws on
    ''' DBNull, so read this only in the other modes.
    ''' </summary>
    Public ReadOnly Property Value() As Double
        Get
            Return CDbl(tbPrice.Value)
        End Get
    End Property

    ''' <summary>
    ''' Obtient le pourcentage demandé lorsque le P.A.M. est une 
    ''' reférence pour le prix.
    ''' </summary>
    Public ReadOnly Property PercentPAM() As Double
        Get
            ' Checked for emptiness on OK only when the average-price option and its average-price
            ' reference are both selected.
            Return CDbl(tbPAMPercent.Value)
        End Get
    End Property

#End Region

#Region "Référence du calcul"
    Public ReadOnly Property PAMRef() As Integer
        Get
            ' Returns 0 for purchase price, 6 for average purchase price, else the number (1 to 5)
            ' of the checked resale-price button; if none is checked the getter ends with the
            ' Integer default 0.
            If rbPA.Checked Then
                Return 0
            ElseIf rbPAMPAM.Checked Then
                Return 6
            Else
                Dim i As Integer
                For i = 1 To 5
                    If rbList(i).Checked Then
                        Return i
                    End If
                Next
            End If
        End Get
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Row count shown in the confirmation message when the change applies to all displayed rows.
    ''' </summary>
    Private cnt As Integer

    ''' <summary>
    ''' Declared with bounds 0 to 5; slot 0 stays empty so the index equals the resale-price number
    ''' used by PAMRef and ShowDialog.
    ''' </summary>
    Dim rbList(5) As RadioButton

    Public Overloads Function ShowDialog(ByVal hasSel As Boolean, ByVal cnt As Integer) As DialogResult
        Me.cnt = cnt
        ' With a selection, default to the selection only and hide the "applies to all" label;
        ' without one, hiding the checkbox makes OK always ask for confirmation.
        If hasSel Then
            chkOnlySelected.Checked = True
            lblRemiseTout.Visible = False
        Else
            chkOnlySelected.Visible = False
        End If
        ' Access levels above 1 cannot change the average purchase price.
        If Syvoza.slBase.defs.gAccessRights.GetLevel > 1 Then
            rbPAM.Visible = False
        End If

        pnlPAM.Visible = False
        rbList(1) = rbPrixDeRevente1
        rbList(2) = rbPrixDeRevente2
        rbList(3) = rbPrixDeRevente3
        rbList(4) = rbPrixDeRevente4
        rbList(5) = rbPrixDeRevente5
        rbMargePA.Visible = slCommun.Utils.CanViewPA()
        For i As Integer = 1 To 5
            ' Resale price i stays usable only if the user may use resale prices and formula i
            ' depends on the unit.
            If Not slCommun.Utils.CanUsePR() OrElse Syvoza.slCommun.defs.gPrixReventeMgr.FormuleRevente(i).Dependency <> TypePrixRevente.Unite Then
                rbList(i).Enabled = False
            End If
        Next
        ' rbList is filled before the dialog opens, so PAMRef can index it once shown.
        Return MyBase.ShowDialog()
    End Function

    Private Sub frmPVSolde_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UcArrondi1.InitControl()
        UcArrondi1.Title = My.Resources.TxtArrondi
    End Sub

    Public Function ComputeArrondi(ByVal val As Double) As Double
        Return UcArrondi1.ComputeValue(val)
    End Function

    ''' <summary>
    ''' In reset mode no branch matches, so the label and format keep their last values while the
    ''' group box is disabled; rounding applies only to percentage and margin modes.
    ''' </summary>
    Private Sub SetRemiseParam()
        If FixedPrice Then
            gbPrix.Text = My.Resources.TxtPrixDeVente
            tbPrice.FormatType = C1.Win.C1Input.FormatTypeEnum.Currency
        ElseIf PercentPV Then
            gbPrix.Text = My.Resources.TxtPourcentage
            tbPrice.FormatType = C1.Win.C1Input.FormatTypeEnum.Percent
        ElseIf MargePA() Then
            gbPrix.Text = My.Resources.ButtonMarge
            tbPrice.FormatType = C1.Win.C1Input.FormatTypeEnum.GeneralNumber
        End If
        gbPrix.Enabled = Not RAZ
        UcArrondi1.Enabled = rbPercentPV.Checked Or rbMargePA.Checked
    End Sub

    Private Sub rbPercentPV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPercentPV.CheckedChanged
        SetRemiseParam()
    End Sub

    Private Sub rbPercentPA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMargePA.CheckedChanged
        SetRemiseParam()
    End Sub

    Private Sub rbPV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPrixFixe.CheckedChanged
        SetRemiseParam()
    End Sub

    Private Sub rbRAZ_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRAZ.CheckedChanged
        SetRemiseParam()
    End Sub

    Private Sub rbPAMPAM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPAMPAM.CheckedChanged
        ' The percentage box only matters when the average purchase price is its own reference.
        tbPAMPercent.Enabled = rbPAMPAM.Checked
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' Checks run in order: empty value, then confirmation for all rows (for example "120
        ' lines" with a title picked from the chosen price), then the average-price percentage.
        If tbPrice.Value Is DBNull.Value AndAlso Not RAZ AndAlso Not rbPAM.Checked Then
            SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUneValeurDeRemise, My.Resources.TitleModificationDesPrix, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
            Return
        End If
        If Not chkOnlySelected.Visible OrElse Not chkOnlySelected.Checked Then
            If SyvozaMessage.Show(String.Format(My.Resources.TxtFormatModificationDe0Lignes, cnt), My.Resources.TxtLaModificationEnCoursSAppliqueraATousLesArticlesAffiches, My.Resources.TxtCetteOperationEstIrreversible & vbCrLf & vbCrLf & My.Resources.TxtConfirmezVousLOperation, If(PriceToChange = slStock.PriceToChange.PrixVente, My.Resources.TitleModificationPrixDeVente, If(PriceToChange = slStock.PriceToChange.PrixVenteSolde, My.Resources.TitleModificationPrixDeVenteSolde, My.Resources.TitleModificationDesPrix)), SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Me.DialogResult = Windows.Forms.DialogResult.None
                Return
            End If
        End If
        ' Comes after the confirmation, so a user may confirm and still get this error.
        If rbPAM.Checked AndAlso rbPAMPAM.Checked AndAlso tbPAMPercent.Value Is DBNull.Value Then
            SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUneValeurDeRemise, My.Resources.TitleModificationDesPrix, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If

    End Sub

    ''' <summary>
    ''' Reset is not offered for the sale price: a checked reset switches to percentage first, which
    ''' raises SetRemiseParam through its handler, before being disabled.
    ''' </summary>
    Private Sub SetPrixRemise()
        Me.pnlPV_PVS.Visible = True
        pnlPAM.Visible = False
        If PriceToChange = slStock.PriceToChange.PrixVente Then
            If rbRAZ.Checked Then rbPercentPV.Checked = True
            rbRAZ.Enabled = False
            rbPercentPV.Text = My.Resources.TxtPourcentPV
        Else
            rbRAZ.Enabled = True ' pour l'instant
            rbPercentPV.Text = My.Resources.TxtPourcentRemisePV
        End If
    End Sub

    Private Sub SetPAM()
        Me.pnlPV_PVS.Visible = False
        pnlPAM.Visible = True
    End Sub

    Private Sub rbPrixVenteSolde_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPrixVenteSolde.CheckedChanged
        SetPrixRemise()
    End Sub

    Private Sub rbPrixVente_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPrixVente.CheckedChanged
        SetPrixRemise()
    End Sub

    ''' <summary>
    ''' Fires on leaving this option too; the newly checked price's handler then restores the
    ''' sale-price panel.
    ''' </summary>
    Private Sub rbPAM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPAM.CheckedChanged
        SetPAM()
    End Sub
End Class
