Public NotInheritable Class SplashScreen

    ''' <summary>
    ''' Version.Text is used as a format string; placeholders 0, 1 and 2 receive major, minor and
    ''' build, so the resource text must keep them.
    ''' </summary>
    Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ci-dessous sont définies des informations de version de l'application au moment opportun à l'aide des 
        '  Informations sur l'assembly définies dans Mon Projet.
        '  
        ' Le texte de l'application est défini sur le titre de l'assembly (Informations sur l'assembly). Si le titre
        '  de l'assembly de l'application n'est pas défini, le nom est défini avec celui de 
        '  l'application.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            'Si le titre de l'application est manquant, alors utiliser le nom de l'application sans l'extension
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' Format the version information using the text set into the Version control at design time as the
        '  formatting string.  This allows for effective localization if desired.

        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)


        Copyright.Text = My.Application.Info.Copyright
        ' The status line stays hidden until Connecting or SetLabel shows it.
        lblConnecting.Visible = False


    End Sub

    Sub Connecting(ByVal isConnecting As Boolean)
        lblConnecting.Visible = isConnecting
    End Sub

    ''' <summary>
    ''' Whatever its previous state, the status line ends up visible with the new text.
    ''' </summary>
    Sub SetLabel(ByVal lbl As String)
        lblConnecting.Visible = False
        lblConnecting.Text = lbl
        lblConnecting.Visible = True
    End Sub

End Class
