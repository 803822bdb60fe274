''' <summary>
''' Asks for a period (start and end dates), or with SetDaySelector for days of the year (day and
''' month only, e.g. for birthdays).
''' </summary>
Public Class frmEnterDates
    Inherits Form

    Protected WithEvents lblStart As Label
    Protected WithEvents lblEnd As Label
    Protected WithEvents lblError As Label
    Protected WithEvents dtpStart As DateTimePicker
    Protected WithEvents dtpEnd As DateTimePicker
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    Public Sub New()
        lblStart = New Label With {.Name = "lblStart", .Text = "Début de période", .Location = New Point(12, 12), .Size = New Size(110, 20), .TabIndex = 0}
        dtpStart = New DateTimePicker With {.Name = "dtpStart", .Format = DateTimePickerFormat.Short, .Location = New Point(128, 9), .Size = New Size(140, 20), .TabIndex = 1}
        lblEnd = New Label With {.Name = "lblEnd", .Text = My.Resources.TxtFinDePeriode, .Location = New Point(12, 40), .Size = New Size(110, 20), .TabIndex = 2}
        dtpEnd = New DateTimePicker With {.Name = "dtpEnd", .Format = DateTimePickerFormat.Short, .Location = New Point(128, 37), .Size = New Size(140, 20), .TabIndex = 3}
        lblError = New Label With {.Name = "lblError", .Location = New Point(12, 64), .Size = New Size(256, 30), .ForeColor = Color.Red, .TabIndex = 4}
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .Location = New Point(112, 98), .Size = New Size(75, 25), .TabIndex = 5, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(193, 98), .Size = New Size(75, 25), .TabIndex = 6, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {lblStart, dtpStart, lblEnd, dtpEnd, lblError, btOK, btCancel})
        Me.Name = "frmEnterDates"
        Me.Text = "Sélection de la période"
        Me.ClientSize = New Size(280, 135)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
        Me.BackColor = defs.gDialogsBackColor
        ' Defaults kept when ShowDialog gets dates not later than the pickers' MinDate.
        dtpStart.Value = cTools.FirstDayOfMonth(Today)
        dtpEnd.Value = Today
    End Sub

    Public Property StartDate() As Date
        Get
            ' .Date drops the time of day, so btOK_Click compares whole days only.
            Return dtpStart.Value.Date
        End Get
        Set(ByVal value As Date)
            dtpStart.Value = value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return dtpEnd.Value.Date
        End Get
        Set(ByVal value As Date)
            dtpEnd.Value = value
        End Set
    End Property

    Public ReadOnly Property StartDateStr() As String
        Get
            ' Formatted with the current culture's short date pattern, whatever format the picker
            ' shows.
            Return StartDate.ToShortDateString
        End Get
    End Property

    Public ReadOnly Property EndDateStr() As String
        Get
            Return EndDate.ToShortDateString
        End Get
    End Property

    ''' <summary>
    ''' Days of the year only: the year is neither shown nor compared.
    ''' </summary>
    Public Sub SetDaySelector()
        ' Only the display changes: the pickers still hold full dates, so StartDate and EndDate
        ' still carry a year; the year is only left out of the check in btOK_Click.
        dtpStart.Format = DateTimePickerFormat.Custom
        dtpStart.CustomFormat = My.Resources.TxtFormatddMMM
        dtpEnd.Format = DateTimePickerFormat.Custom
        dtpEnd.CustomFormat = My.Resources.TxtFormatddMMM
        lblEnd.Text = My.Resources.TxtFinDePeriode
        daySelector = True
    End Sub
    ''' <summary>
    ''' Read only by btOK_Click, to skip the end-before-start check.
    ''' </summary>
    Private daySelector As Boolean

    Public Overloads Function ShowDialog(ByVal startDate As Date, ByVal endDate As Date) As DialogResult
        ' The strict ">" skips Date.MinValue and dates equal to MinDate alike; this also avoids
        ' the exception a date below MinDate would raise, and leaves the constructor's defaults in
        ' place.
        If startDate > dtpStart.MinDate Then Me.StartDate = startDate
        If endDate > dtpEnd.MinDate Then Me.EndDate = endDate
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' btOK has no DialogResult, so the dialog closes only when this handler sets it. With full
    ''' dates, start 10/05 and end 02/05 shows the error and keeps the dialog open.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        ' A day selector may run over the new year (15/12 to 15/01), so only full dates are compared.
        If Not daySelector AndAlso EndDate < StartDate Then
            lblError.Text = My.Resources.TxtLaDateDeFinEstAnterieureALaDateDeDebut
            Exit Sub
        End If
        ' Equal start and end dates are accepted.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
