''' <summary>
''' Asks for a text of several lines.
''' </summary>
Public Class frmEnterMultiline
    Inherits Form

    Protected WithEvents lblDesc As Label
    Protected WithEvents tbText As TextBox
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    ''' <summary>
    ''' Stays "" unless OK is clicked; btOK_Click is the only place that fills it.
    ''' </summary>
    Private _result As String = ""

    Public Sub New()
        lblDesc = New Label With {.Name = "lblDesc", .Location = New Point(12, 9), .Size = New Size(396, 20), .TabIndex = 0}
        ' AcceptsReturn lets Enter insert a new line, which is why the form sets no AcceptButton.
        tbText = New TextBox With {.Name = "tbText", .Multiline = True, .AcceptsReturn = True, .ScrollBars = ScrollBars.Vertical, .Location = New Point(12, 32), .Size = New Size(396, 150), .TabIndex = 1, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        ' btOK carries DialogResult.OK, so a click closes the dialog right after btOK_Click copies
        ' the text; an empty text is accepted.
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .DialogResult = DialogResult.OK, .Location = New Point(252, 192), .Size = New Size(75, 25), .TabIndex = 2, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(333, 192), .Size = New Size(75, 25), .TabIndex = 3, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .UseVisualStyleBackColor = True}
        Me.ClientSize = New Size(420, 229)
        Controls.AddRange(New Control() {lblDesc, tbText, btOK, btCancel})
        Me.Name = "frmEnterMultiline"
        Me.Text = "Saisie"
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = btCancel
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    Public Property MaxLength() As Integer
        Get
            Return tbText.MaxLength
        End Get
        Set(ByVal value As Integer)
            ' Limits what the user types; text given as defaultValue to ShowDialog is not cut to
            ' this length.
            tbText.MaxLength = value
        End Set
    End Property

    Public ReadOnly Property Result() As String
        Get
            Return _result
        End Get
    End Property

    Public Overloads Function ShowDialog(ByVal title As String, ByVal desc As String, ByVal defaultValue As String) As DialogResult
        Me.Text = title
        lblDesc.Text = desc
        ' A Nothing default is shown as an empty box.
        tbText.Text = If(defaultValue, "")
        Return MyBase.ShowDialog()
    End Function

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        ' The text is taken as typed, line breaks included; Cancel leaves the previous Result
        ' unchanged.
        _result = tbText.Text
    End Sub

End Class
