''' <summary>
''' Asks for one line of text (a name, a code or a password).
''' </summary>
Public Class frmEnterName
    Inherits Form

    Protected WithEvents lblDesc As Label
    Protected WithEvents lblError As Label
    Protected WithEvents tbName As TextBox
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    ''' <summary>
    ''' Set only when btOK_Click accepts the entry, so it stays "" after Cancel.
    ''' </summary>
    Private _result As String = ""

    Public Sub New()
        lblDesc = New Label With {.Name = "lblDesc", .Location = New Point(12, 9), .Size = New Size(336, 20), .TabIndex = 0}
        tbName = New TextBox With {.Name = "tbName", .Location = New Point(12, 32), .Size = New Size(336, 20), .TabIndex = 1}
        lblError = New Label With {.Name = "lblError", .Location = New Point(12, 58), .Size = New Size(336, 20), .ForeColor = Color.Red, .TabIndex = 2}
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .Location = New Point(192, 84), .Size = New Size(75, 25), .TabIndex = 3, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(273, 84), .Size = New Size(75, 25), .TabIndex = 4, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {lblDesc, tbName, lblError, btOK, btCancel})
        Me.Name = "frmEnterName"
        Me.Text = "Saisie"
        Me.ClientSize = New Size(360, 121)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    ''' <summary>
    ''' Maximum length of the entry (0: no limit).
    ''' </summary>
    Public Property MaxSize() As Integer
        Get
            Return tbName.MaxLength
        End Get
        Set(ByVal value As Integer)
            ' Zero or a negative value maps to 32767, the TextBox default, so "no limit" means
            ' that default length.
            tbName.MaxLength = If(value > 0, value, 32767)
        End Set
    End Property

    ''' <summary>
    ''' Hides the characters typed (passwords).
    ''' </summary>
    Public Property HideEntry() As Boolean
        Get
            Return tbName.UseSystemPasswordChar
        End Get
        Set(ByVal value As Boolean)
            tbName.UseSystemPasswordChar = value
        End Set
    End Property

    Public ReadOnly Property Result() As String
        Get
            Return _result
        End Get
    End Property

    Public Sub SetDescription(ByVal desc As String)
        lblDesc.Text = desc
    End Sub

    ''' <summary>
    ''' Shows the dialog; the title is also its prompt when no description was set; errorMsg (the
    ''' reason a previous entry was refused) is shown in red.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal title As String, Optional ByVal errorMsg As String = "", Optional ByVal defaultValue As String = "") As DialogResult
        Me.Text = title
        ' The prompt is filled from the title only while it is empty, so SetDescription must be
        ' called before ShowDialog to take effect; on a later ShowDialog the first title stays as
        ' prompt.
        If lblDesc.Text = "" Then lblDesc.Text = title
        ' An empty errorMsg clears any message left from a previous showing, so a caller can check
        ' Result and show the dialog again with the reason for refusal.
        lblError.Text = errorMsg
        tbName.Text = If(defaultValue, "")
        ' The whole default is selected, so typing replaces it.
        tbName.SelectAll()
        Return MyBase.ShowDialog()
    End Function

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        ' An entry of spaces only is refused, yet an accepted Result keeps its spaces: " abc " is
        ' returned as typed.
        If tbName.Text.Trim.Length = 0 Then
            lblError.Text = My.Resources.LaSaisieEstObligatoire
            tbName.Focus()
            Exit Sub
        End If
        _result = tbName.Text
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
