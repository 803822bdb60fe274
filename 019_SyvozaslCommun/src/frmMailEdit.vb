' Edits one address-book entry in a C1DataView: it adds a row when pos is -1, or else updates the
' row at pos. ShowDialog stores the view and the position, fills the category combo and the
' fields, then shows the form. SaveChanges can be reached from the F8 button, the F8 key or Enter
' on the category combo. It checks the input, writes description, adresse and type to the row, and
' sets DialogResult. Each failed check sets DialogResult back to None so the dialog stays open.
Imports C1.Data
Imports Syvoza.slTools

Public Class frmMailEdit
    Inherits slBase.frmBaseDlg
    Dim dvMail As C1.Data.C1DataView
    Dim pos As Integer

    Public Overloads Function ShowDialog(ByVal dvMail As C1.Data.C1DataView, ByVal pos As Integer) As DialogResult
        Me.dvMail = dvMail
        Me.pos = pos
        ' Création des éléments de la combo box constituée des différentes catégories
        Dim ii As Integer
        ' The items are the names of TypeMail values 0 to 5 in order, so SelectedIndex and the
        ' stored type are the same number; for example, index 2 is saved as type 2.
        For ii = 0 To 5
            cbCategory.Items.Add(CType(ii, slBase.TypeMail).ToString())
        Next
        ' Création d'un nouveau contact
        If pos = -1 Then
            cbCategory.SelectedIndex = 0
        Else ' Modification d'un contact existant
            Dim row As C1DataRow
            row = dvMail(pos)
            tbDest.Text = CStr(row("description"))
            tbAddress.Text = CStr(row("adresse"))
            ' This assumes the stored type lies between 0 and 5, matching the combo order.
            cbCategory.SelectedIndex = CType(row("type"), Integer)
        End If
        Return MyBase.ShowDialog()
    End Function

    Public ReadOnly Property Result() As String
        Get
            Return tbAddress.Text
        End Get
    End Property

    Private Sub SaveChanges()
        If tbDest.Text Is Nothing OrElse tbDest.Text.Length = 0 OrElse tbAddress.Text Is Nothing OrElse tbAddress.Text.Length = 0 Then
            SyvozaMessage.Show(My.Resources.VousDevezEntrerToutesLesInformationsDuContact, My.Resources.TxtErreurDeSaisie)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Return
        End If

        ' SMS entries skip the e-mail format check; every other category must pass cTools.IsEmail.
        If CType(cbCategory.SelectedIndex, slBase.TypeMail) <> slBase.TypeMail.société_SMS AndAlso Not cTools.IsEmail(tbAddress.Text) Then
            SyvozaMessage.Show(My.Resources.LAdresseEMailNEstPasDansLeBonFormat, My.Resources.TxtErreurDeSaisie)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Return
        End If

        Dim row As C1.Data.C1DataRow
        If pos = -1 Then
            ' For a new entry, any match (an index of 0 or more) rejects the name as a duplicate.
            If dvMail.Find(tbDest.Text) >= 0 Then
                SyvozaMessage.Show(My.Resources.CeNomExisteDéjàDansLeCarnetDAdresse, My.Resources.TxtErreurDeSaisie)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Return
            End If
            row = dvMail.AddNew()
        Else
            ' When editing, a match at the entry's own position is allowed, so an unchanged name
            ' passes; a match at any other position is a duplicate.
            If dvMail.Find(tbDest.Text) >= 0 AndAlso dvMail.Find(tbDest.Text) <> pos Then
                SyvozaMessage.Show(My.Resources.CeNomExisteDéjàDansLeCarnetDAdresse, My.Resources.TxtErreurDeSaisie)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Return
            End If
            row = dvMail(pos)
        End If
        row("description") = tbDest.Text
        row("adresse") = tbAddress.Text
        row("type") = cbCategory.SelectedIndex
        ' EndEdit commits the three field changes to the row.
        row.EndEdit()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub


    Private Sub btValiderF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btValiderF8.Click
        SaveChanges()
    End Sub

    Private Sub frmMailEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            SaveChanges()
        End If
    End Sub

    Private Sub frmMailEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            ' Enter acts like Tab on fields from tbDest up to the category combo in tab order;
            ' Enter on the combo itself saves.
            If Me.ActiveControl.TabIndex >= tbDest.TabIndex And Me.ActiveControl.TabIndex < cbCategory.TabIndex Then
                System.Windows.Forms.SendKeys.Send(ControlChars.Tab)
                e.Handled = True
            ElseIf Me.ActiveControl Is cbCategory Then
                Me.SaveChanges()
                e.Handled = True
            End If
        End If
    End Sub
End Class
