Imports Syvoza.slBase.libTool
Imports Syvoza.slTools
Imports Syvoza.slConnect

''' <summary>
''' Search dialog for a loyalty client. The caller opens it through ShowDialog, optionally with a
''' preset client number, then reads the entered criteria from the read-only properties after it
''' closes. When gTxMgr reports no connection, only the number box stays usable. F2 or btCreate
''' opens frmClient, and a created client's id becomes the result. Closing with OK is refused while
''' every search box is empty.
''' </summary>
Public Class frmRechFidel
    Public ReadOnly Property idFidel As Long
        Get
            ' An empty number box holds DBNull, so 0 stands for "no number given".
            If tbNum.Value IsNot DBNull.Value Then
                Return CLng(tbNum.Value)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property LastName As String
        Get
            Return tbNom.Text.Trim
        End Get
    End Property
    Public ReadOnly Property FirstName As String
        Get
            Return tbPrenom.Text.Trim
        End Get
    End Property
    Public ReadOnly Property Mail As String
        Get
            Return tbMail.Text.Trim
        End Get
    End Property
    Public ReadOnly Property Mobile As String
        Get
            Return tbMobile.Text.Trim
        End Get
    End Property
    Public ReadOnly Property CodePostal As String
        Get
            Return tbCodePostal.Text.Trim
        End Get
    End Property

    Public Overloads Function ShowDialog(Optional numClient As Long = 0) As System.Windows.Forms.DialogResult
        SetIcon(My.Resources.FidelRechEtend_16)

        ' 0 is the default, so the number box is left as it was.
        If numClient <> 0 Then
            tbNum.Value = numClient

        End If
        ' Preselected so typing replaces any preset number.
        tbNum.SelectAll()

        If gTxMgr.isConnected = False Then
            tbNom.Enabled = False
            tbPrenom.Enabled = False
            tbMail.Enabled = False
            tbMobile.Enabled = False
            tbCodePostal.Enabled = False
            btCreate.Enabled = False
        End If
        Return MyBase.ShowDialog()
    End Function

    Private Sub CreateFidel()
        Using dlg As New frmClient()
            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                tbNum.Value = dlg.idClient
                ' Setting DialogResult closes the form, which still passes through the FormClosing
                ' check below.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        End Using
    End Sub

    Private Function IsEmptySearch() As Boolean
        ' True only when all six boxes hold no text. TextLength counts untrimmed text, so a box of
        ' spaces counts as filled even though its property returns "".
        Return (tbNum.TextLength = 0 AndAlso tbNom.TextLength = 0 AndAlso tbPrenom.TextLength = 0 AndAlso tbMail.TextLength = 0) And tbCodePostal.TextLength = 0 And tbMobile.TextLength = 0

    End Function


    Private Sub frmRechFidel_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Requiring btCreate.Enabled keeps F2 blocked in disconnected mode.
        If (e.KeyCode = Keys.F2 AndAlso btCreate.Enabled) Then
            CreateFidel()
            e.Handled = True
        End If
    End Sub

    Private Sub btCreate_Click(sender As Object, e As System.EventArgs) Handles btCreate.Click
        CreateFidel()
    End Sub

    Private Sub tbNum_ValidationError(sender As Object, e As C1.Win.C1Input.ValidationErrorEventArgs) Handles tbNum.ValidationError
        SyvozaMessage.Show(My.Resources.ErrorLeNombreEntreEstInvalide + ControlChars.CrLf + e.ErrorInfo.ErrorMessage, My.Resources.TitleErreurDeSaisie, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Private Sub frmRechFidel_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling keeps the dialog open. Any other DialogResult closes it without this check.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK And IsEmptySearch() Then
            Beep()
            e.Cancel = True
        End If

    End Sub

End Class
