' Dialog that captures a gift card's barcode, amount and observation. Enter moves from the barcode
' to the amount and then to the observation, checking each field before moving on. F8 or the OK
' button runs both checks and sets the result to OK only if they pass. Callers read Montant,
' CodeBarre and Obs afterwards.
Imports System.ComponentModel
Imports System.Data
Imports System.Windows.Forms
Imports Syvoza.slBase
Imports Syvoza.slCommun.defs


Public Class frmCarteCadeau

    Public ReadOnly Property Montant() As Double
        Get
            Return tbMontant.Value
        End Get
    End Property

    Public ReadOnly Property CodeBarre() As Long
        Get
            Return tbCodeBarre.Text
        End Get
    End Property

    Public ReadOnly Property Obs() As String
        Get
            Dim res As String
            ' An empty observation comes back as DBNull, so callers get an empty string instead.
            If tbObs.Value Is System.DBNull.Value Then
                res = ""
            Else
                res = tbObs.Value
            End If
            Return res
        End Get
    End Property

    Private Sub frmCarteCadeau_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        SetIcon(My.Resources.Resources.Caisse_Cadeau_16)
        lblInvalidCode.Visible = False
    End Sub

    Private Sub ValidateForm()
        ' AndAlso stops at the first failure, so the amount is not checked when the code fails.
        ' DialogResult stays unset and the dialog stays open.
        If ValidateCodeCarte() AndAlso ValidateMontant() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Function ValidateMontant() As Boolean
        ' Empty or non-positive amounts such as 0 or -5 fail. The text is selected so that typing
        ' replaces it.
        If tbMontant.Value Is System.DBNull.Value OrElse _
            CDbl(tbMontant.Value) <= 0 Then
            Beep()
            tbMontant.Select()
            tbMontant.SelectAll()
            Return False
        Else
            Return True
        End If
    End Function

    Private Function ValidateCodeCarte() As Boolean
        lblInvalidCode.Visible = False
        ' With the EAN option off, any code passes.
        If gGlobalOptions.UseEANCarteCadeau Then
            ' An empty prefix skips this check. Otherwise a code without the prefix is rejected
            ' before the EAN check.
            If gGlobalOptions.IdEANCarteCadeau.Length <> 0 AndAlso _
            Not tbCodeBarre.Text.StartsWith(gGlobalOptions.IdEANCarteCadeau) Then
                lblInvalidCode.Visible = True
                tbCodeBarre.Select()
                tbCodeBarre.SelectAll()
                Return False
            End If
            If Not Syvoza.slTools.cTools.CheckEAN(tbCodeBarre.Text) Then
                lblInvalidCode.Visible = True
                tbCodeBarre.Select()
                tbCodeBarre.SelectAll()
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub frmCarteCadeau_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = vbCr Then
            If Me.ActiveControl Is tbCodeBarre Then
                If ValidateCodeCarte() Then tbMontant.Select()
                e.Handled = True
            ElseIf Me.ActiveControl Is tbMontant Then
                tbMontant.ValidateText()
                If ValidateMontant() Then tbObs.Select()
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub frmCarteCadeau_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            ' Focus moves to OK first, as it would with a click.
            Me.ActiveControl = btOK
            ValidateForm()
        End If
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub
End Class
