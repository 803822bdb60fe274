''' <summary>
''' Asks for a time of day (hours and minutes).
''' </summary>
Public Class frmEnterTime
    Inherits Form

    Protected WithEvents lblDesc As Label
    Protected WithEvents dtpTime As DateTimePicker
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    Public Sub New()
        lblDesc = New Label With {.Name = "lblDesc", .Text = "Heure", .Location = New Point(12, 9), .Size = New Size(226, 20), .TabIndex = 0}
        ' The custom "HH:mm" format with ShowUpDown gives a spinner with no calendar, so only
        ' hours and minutes can be edited; the date part of the picker is never used by Result.
        dtpTime = New DateTimePicker With {.Name = "dtpTime", .Format = DateTimePickerFormat.Custom, .CustomFormat = "HH:mm", .ShowUpDown = True, .Location = New Point(12, 32), .Size = New Size(100, 20), .TabIndex = 1}
        ' Setting DialogResult on the button lets a click close the modal dialog with that result,
        ' with no Click handler.
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .DialogResult = DialogResult.OK, .Location = New Point(82, 64), .Size = New Size(75, 25), .TabIndex = 2, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(163, 64), .Size = New Size(75, 25), .TabIndex = 3, .UseVisualStyleBackColor = True}
        Controls.AddRange(New Control() {lblDesc, dtpTime, btOK, btCancel})
        Me.Name = "frmEnterTime"
        Me.Text = "Saisie d'une heure"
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
    ''' Time entered (today's date with the hours and minutes chosen).
    ''' </summary>
    Public ReadOnly Property Result() As Date
        Get
            ' The time is rebuilt on today's date so the picker's own date does not carry over,
            ' and seconds are dropped: 14:35:20 on any day gives today at 14:35:00.
            Return Today.AddHours(dtpTime.Value.Hour).AddMinutes(dtpTime.Value.Minute)
        End Get
    End Property

    ''' <summary>
    ''' Shows the dialog starting from a time (a date, a text, or nothing for now).
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal initialTime As Object) As DialogResult
        Dim d As Date
        ' Any object whose ToString parses as a date in the current culture is accepted, such as a
        ' Date, a "08:30" text or a database field. Nothing, DBNull or unparsable text falls back
        ' to the current time.
        If initialTime IsNot Nothing AndAlso Not IsDBNull(initialTime) AndAlso Date.TryParse(initialTime.ToString, d) Then
            ' Only the hour and minute of the parsed value are kept.
            dtpTime.Value = Today.AddHours(d.Hour).AddMinutes(d.Minute)
        Else
            ' Now carries seconds, but Result drops them.
            dtpTime.Value = Now
        End If
        Return MyBase.ShowDialog()
    End Function

End Class
