''' <summary>
''' Asks for a date.
''' </summary>
Public Class frmEnterDate
    Inherits Form

    Protected WithEvents lblDesc As Label
    Protected WithEvents dtpDate As DateTimePicker
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    Public Sub New()
        lblDesc = New Label With {.Name = "lblDesc", .Text = "Date", .Location = New Point(12, 9), .Size = New Size(226, 20), .TabIndex = 0}
        ' The Short format shows the date only; Result also drops any time part.
        dtpDate = New DateTimePicker With {.Name = "dtpDate", .Format = DateTimePickerFormat.Short, .Location = New Point(12, 32), .Size = New Size(226, 20), .TabIndex = 1}
        ' btOK carries DialogResult.OK, so clicking it or pressing Enter (AcceptButton) closes the
        ' dialog with no check.
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .DialogResult = DialogResult.OK, .Location = New Point(82, 64), .Size = New Size(75, 25), .TabIndex = 2, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(163, 64), .Size = New Size(75, 25), .TabIndex = 3, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {lblDesc, dtpDate, btOK, btCancel})
        Me.Name = "frmEnterDate"
        Me.Text = "Saisie d'une date"
        Me.ClientSize = New Size(250, 101)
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
    ''' Text shown above the date.
    ''' </summary>
    Public Property Desc() As String
        Get
            Return lblDesc.Text
        End Get
        Set(ByVal value As String)
            lblDesc.Text = value
        End Set
    End Property

    Public ReadOnly Property Result() As Date
        Get
            ' .Date strips a time of day, e.g. one carried in by the initialDate given to
            ' ShowDialog.
            Return dtpDate.Value.Date
        End Get
    End Property

    Public Overloads Function ShowDialog(ByVal initialDate As Date) As DialogResult
        ' Setting Value outside MinDate..MaxDate throws, so an out-of-range initialDate (such as
        ' Date.MinValue) is skipped and the picker keeps its current value, today by default.
        If initialDate >= dtpDate.MinDate AndAlso initialDate <= dtpDate.MaxDate Then dtpDate.Value = initialDate
        Return MyBase.ShowDialog()
    End Function

End Class
