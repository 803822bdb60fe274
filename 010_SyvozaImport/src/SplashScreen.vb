Option Strict On
Option Explicit On

Imports System.IO

Public NotInheritable Class SplashScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Version.Text comes from the resources and is used as a format string, so it must hold
    ''' placeholders {0} to {2} for major, minor and build.
    ''' </summary>
    Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the application title at run time
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ' When the title is empty, the assembly name without its extension is shown instead.
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' Sets the version number label at run time
        Version.Text = String.Format(Version.Text, _
                                     My.Application.Info.Version.Major, _
                                     My.Application.Info.Version.Minor, _
                                     My.Application.Info.Version.Build)

        ' Sets the copyright label at run time
        Copyright.Text = My.Application.Info.Copyright
        ' The connecting label starts hidden, and Connecting shows or hides it later.
        lblConnecting.Visible = False
    End Sub

    Public Sub Connecting(ByVal isConnecting As Boolean)
        lblConnecting.Visible = isConnecting
    End Sub
End Class
