' Modal dialog that lists every category except id 0 and, when confirmed with OK or F8, exposes
' the chosen category through RefCat, which holds -1 until a choice is confirmed.
Option Explicit On

Imports Syvoza.slCommun

Public Class frmCatCopySCat
    Private m_RefCat As Integer = -1
    Public ReadOnly Property RefCat() As Integer
        Get
            Return m_RefCat
        End Get
    End Property

    Private Sub frmCatCopySCat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SqlUtils.FillComboBox(cbCategories, "select id, nom from categorie where id <> 0 order by nom")
        ' With nothing to choose from, setting Abort closes the dialog so the caller can tell it
        ' apart from OK.
        If (cbCategories.Items.Count = 0) Then Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    Private Sub ValidateForm()
        m_RefCat = cbCategories.SelectedValue
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmCatCopySCat_KeyDown(sender As Object, e As Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F8 confirms the selection the same way as the OK button.
        If e.KeyCode = Keys.F8 Then
            ValidateForm()
        End If
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub
End Class
