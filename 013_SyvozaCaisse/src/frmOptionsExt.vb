' Lets a cashier edit register options: the loyalty formula, cash drawer password, maximum
' discount formula, miscellaneous seller and cash refund codes, recap printing flags and double
' ticket. ShowDialog checks access rights, then loads current values from MyPoste, gTicketOptMgr
' and gGlobalOptions into the controls. It hides the loyalty panel when the shop uses global
' loyalty settings, and hides the discount control when the register may not change it.
' ValidateForm, reached through OK or F8, writes the controls back and sets DialogResult to OK.
' The cleanFormule flag carries a "restore defaults" request from the default button into
' ValidateForm.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slFidele
Imports Syvoza.slTools

Public Class frmOptionsExt
    ''' <summary>
    ''' Set by btDefaultFidel_Click. It lets ValidateForm save an empty local formula when the
    ''' restored values equal the global ones, a case in which nothing else would be saved.
    ''' </summary>
    Dim cleanFormule As Boolean = False

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        RevertToOldLevel = True
    End Sub

    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        SetIcon(My.Resources.OptionsExt_16)
        HelpIndex = HelpPage.OptionExt
        RequiredAccess = UserAccess.DefaultCaisse

        ' Without the required rights the form is never shown and the caller gets Abort.
        If Not CheckRights(False) Then
            Return System.Windows.Forms.DialogResult.Abort
        End If

        If gGlobalOptions.UseGlobalFidel(MyPoste.IdMag) Then
            pnlFidel.Visible = False
        Else
            Me.chkUseFidel.Checked = slFidele.Utils.UseFidelite()
            Me.UcFormuleFidel1.Initialize(slFidele.Utils.GetFormuleFidelite)
        End If

        tbDrawerPass.Text = gTicketOptMgr.OpenDrawerPass
        Me.chkOpenDrawerOnCloture.Checked = gTicketOptMgr.OpenDrawerOnCloture

        If cMaxRemise.CaisseAllowMagChange() Then
            ' A nonzero length converts to True, so a non-empty register formula wins over the
            ' global one.
            If MyPoste.OptMaxRemise.Length Then
                ucMaxRemise1.Initialize(MyPoste.OptMaxRemise)
            Else
                ucMaxRemise1.Initialize(gGlobalOptions.OptMaxRemise)
            End If
        Else
            ucMaxRemise1.Visible = False
        End If

        tbCodeVendeurDivers.Text = MyPoste.CodeVendeurDivers
        tbCodeRembEspeces.Text = MyPoste.CodeRemboursementEspeces
        Me.chkAutoPrintRecap.Checked = MyPoste.AutoPrintRecap
        Me.chkNoPrintTicketInRecap.Checked = MyPoste.NoPrintTicketInRecap
        chkDouble.Checked = gTicketOptMgr.DoubleTicket
        Me.chkNoRecapPreviousDay.Checked = MyPoste.NoRecapPreviousDay

        Return MyBase.ShowDialog
    End Function

    Private Function ValidateData() As Boolean

        If Not ucMaxRemise1.isValid Then
            SyvozaMessage.Show(My.Resources.LeMontantDeLaRemise2DoitÊtreSupérieurOuÉgalAuMontantDeLaRemise1, My.Resources.TitleErreurDeSaisie)
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub ValidateForm()
        ' Discount validation only runs while the control is visible. On failure DialogResult
        ' stays unset, so the dialog remains open.
        If ucMaxRemise1.Visible AndAlso Not ValidateData() Then Exit Sub

        If Not gGlobalOptions.UseGlobalFidel(MyPoste.IdMag) Then
            ' Saves only when something differs from the global settings, as the flag text joined
            ' to the formula. For example, a checked box with formula X gives "True|X".
            If gGlobalOptions.FormuleFidel <> Me.UcFormuleFidel1.GetFormule OrElse gGlobalOptions.UseFidel <> Me.chkUseFidel.Checked Then
                SaveFormuleFidel(chkUseFidel.Checked & "|" & Me.UcFormuleFidel1.GetFormule)
            ElseIf cleanFormule Then
                SaveFormuleFidel("")
            End If
        End If

        If ucMaxRemise1.Visible Then
            MyPoste.OptMaxRemise = ucMaxRemise1.Formule
        End If

        MyPoste.CodeVendeurDivers = tbCodeVendeurDivers.Text
        MyPoste.CodeRemboursementEspeces = tbCodeRembEspeces.Text
        MyPoste.AutoPrintRecap = chkAutoPrintRecap.Checked
        MyPoste.NoPrintTicketInRecap = Me.chkNoPrintTicketInRecap.Checked

        MyPoste.NoRecapPreviousDay = chkNoRecapPreviousDay.Checked

        gTicketOptMgr.OpenDrawerPass = tbDrawerPass.Text
        gTicketOptMgr.OpenDrawerOnCloture = Me.chkOpenDrawerOnCloture.Checked
        gTicketOptMgr.DoubleTicket = Me.chkDouble.Checked
        ' Drawer and double-ticket values are persisted here, while the MyPoste fields above are
        ' only assigned.
        gTicketOptMgr.SaveOptions()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub SaveFormuleFidel(ByVal formule As String)
        MyPoste.FormuleFideliteLocale = formule
        ' Updates the in-memory copy and the database entry for this shop together.
        SqlUtils.ExecSimpleProc("SaveFormuleFidel", "idMag", MyPoste.IdMag, "formule", formule)
    End Sub

    Private Sub btDefaultFidel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDefaultFidel.Click
        MyPoste.FormuleFideliteLocale = ""
        UcFormuleFidel1.Initialize(gGlobalOptions.FormuleFidel)
        chkUseFidel.Checked = gGlobalOptions.UseFidel
        cleanFormule = True
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub frmOptionsExt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F8 acts as a keyboard shortcut for the OK button.
        If e.KeyCode = Keys.F8 Then
            ValidateForm()
        End If
    End Sub

End Class
