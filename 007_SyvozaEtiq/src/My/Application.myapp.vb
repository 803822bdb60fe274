Imports Syvoza.slTools.cTools
Imports Syvoza.slTools

Namespace My
    ' L'événement Startup est déclenché au démarrage de l'application avant 
    '  la création de la fenêtre de démarrage.
    ' L'événement Shutdown est déclenché après la fermeture de tous les formulaires de l'application.
    '  Cet événement n'est pas déclenché si l'application se termine de façon anormale.
    ' L'événement UnhandledException est déclenché si l'application rencontre une
    '  exception non gérée.
    ' L'événement StartupNextInstance est déclenché lorsqu'une application est démarrée dans 
    '  mode s'il s'agit d'une application à instance unique

    Partial Friend Class MyApplication
        Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
        Public exceptionHandler As New GlobalExceptionHandler

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            tr.TraceFunctionEntry(False)

            ' Disconnects while tracing is still open. Shutdown is not raised on abnormal
            ' termination, so the link may stay open then.
            Syvoza.slConnect.defs.gTxMgr.Disconnect()

            tr.TraceFunctionExit()
            ' Closes the trace last, after the exit of this handler has been traced.
            CBaseTrace.Close()
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            tr.TraceFunctionEntry(False)

            Dim cmdLineLang As String = ""

            'Détermination de la langue à utiliser selon la ligne de commande
            If My.Application.CommandLineArgs.Contains("-l") Then
                ' Only the first "-l" counts; any later one is ignored.
                Dim langIndex As Integer = My.Application.CommandLineArgs.IndexOf("-l")

                ' A trailing "-l" with no value leaves the language empty, which selects
                ' International. The environment variable is not consulted in that case.
                If (My.Application.CommandLineArgs.Count - 1) > langIndex Then    ' Vérifie que la langue est fournie
                    cmdLineLang = My.Application.CommandLineArgs(langIndex + 1)
                End If
                ' S'il n'y a pas de paramètre '-l' ou de langue, on regarde la variable d'environnement SYVOZA_LANG.
            ElseIf Not Environment.GetEnvironmentVariable("SYVOZA_LANG", EnvironmentVariableTarget.User) Is Nothing Then
                ' Only the user-level variable is read, and only when "-l" is absent.
                cmdLineLang = Environment.GetEnvironmentVariable("SYVOZA_LANG", EnvironmentVariableTarget.User)
            End If

            ' Matching is case-sensitive, so "FR" is rejected. After the error message, startup
            ' still goes on with the interface language and UI culture left unchanged.
            Select Case cmdLineLang
                Case ""
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.International
                Case "fr"
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.French
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("fr-FR")
                Case "en"
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.English
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en")
                Case Else
                    SyvozaMessage.Show("Ligne de commande incorrecte:", "Langage " & cmdLineLang & " non supporté", "Erreur de lancement")
            End Select

            ' Set current culture used for text formating
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            ' Primary culture
            Dim enCA As New System.Globalization.CultureInfo("fr-FR")
            ' Override the date formatting
            System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat = enCA.DateTimeFormat

            tr.TraceFunctionExit()
        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            tr.TraceFunctionEntry(False)

            ' This runs in the instance already running, not in the one just launched.
            SyvozaMessage.Show("Ce programme est déjà lancé!", "Erreur de lancement", SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            tr.TraceFunctionExit()
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            tr.TraceFunctionEntry(False)

            ' Wraps the exception with a fixed label and routes it through the handler used for
            ' thread exceptions.
            Dim sme As New SyvozaException("Exception Générale Etiquettes", e.Exception)
            Me.exceptionHandler.OnThreadException(New System.Threading.ThreadExceptionEventArgs(sme))

            tr.TraceFunctionExit()
        End Sub
    End Class
End Namespace
