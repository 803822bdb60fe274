''' <summary>"A propos": the program, its version and the database it works on.</summary>
Public Class frmAbout
    Inherits Form

    ''' <summary>
    ''' Builds the whole dialog in code: four labels stacked 24 pixels apart and an OK button,
    ''' inside a fixed 384 by 163 client area.
    ''' </summary>
    Public Sub New()
        Dim asmInfo As New AssemblyInfo
        Dim lblTitle As New Label With {.Location = New Point(12, 12), .Size = New Size(360, 24), .TabIndex = 0,
            .Font = New Font(Font.FontFamily, 12, FontStyle.Bold), .Text = My.Application.Info.Title}
        Dim lblVersion As New Label With {.Location = New Point(12, 44), .Size = New Size(360, 20), .TabIndex = 1,
            .Text = "Version " & asmInfo.ShortVersion}
        Dim lblCopyright As New Label With {.Location = New Point(12, 68), .Size = New Size(360, 20), .TabIndex = 2,
            .Text = My.Application.Info.Copyright}
        ' The database line reads the connection settings in use when the form is created, so it
        ' names the database and server this session works on.
        Dim lblDatabase As New Label With {.Location = New Point(12, 92), .Size = New Size(360, 20), .TabIndex = 3,
            .Text = String.Format("Base de données : {0} sur {1}", Syvoza.slConnect.defs.gDBConfigMgr.database, Syvoza.slConnect.defs.gDBConfigMgr.server)}
        Dim btOK As New Button With {.Location = New Point(285, 124), .Size = New Size(87, 27), .TabIndex = 4,
            .Text = "OK", .DialogResult = DialogResult.OK}
        Controls.AddRange(New Control() {lblTitle, lblVersion, lblCopyright, lblDatabase, btOK})
        ' OK is both the accept and the cancel button, so Enter and Escape both close the dialog
        ' with DialogResult.OK.
        AcceptButton = btOK
        CancelButton = btOK
        ClientSize = New Size(384, 163)
        Text = "A propos de " & My.Application.Info.Title
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
    End Sub
End Class
