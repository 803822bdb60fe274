' Handles the application lifecycle events: startup picks the interface language and cultures and
' can switch on restore mode, a second launch only shows an already-running notice, shutdown
' disconnects the global transaction manager and closes tracing, and unhandled exceptions are
' wrapped and sent to a shared handler. Every handler shares the one trace object and brackets its
' work with entry and exit traces. Startup sets the global interface language before it applies
' any culture, because the culture switch reads that value.
Imports Syvoza.slBase
Imports Syvoza.slTools

Namespace My
    Partial Friend Class MyApplication
        Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
        ''' <summary>
        ''' Public, so the same handler instance that receives wrapped unhandled exceptions can also
        ''' be reached from outside this class.
        ''' </summary>
        Public exceptionHandler As cTools.GlobalExceptionHandler = New cTools.GlobalExceptionHandler()

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance

            tr.TraceFunctionEntry(False)
            SyvozaMessage.Show(My.Resources.ErrorCeProgrammeEstDejaLance, My.Resources.TitleSyvozaAdministration, SyvozaMessageBoxButtons.OKOnly, MessageBoxIcon.Information)
            tr.TraceFunctionExit()
        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
            tr.TraceFunctionEntry(False)

            Syvoza.slConnect.defs.gTxMgr.Disconnect()

            tr.TraceFunctionExit()
            ' Closed after the exit trace so that this last trace record is still written.
            CBaseTrace.Close()
        End Sub
        Private Sub MyApplication_UnhandledException(ByVal sender As Object,
                                             ByVal e As _
                                             Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) _
                                         Handles Me.UnhandledException
            tr.TraceFunctionEntry(False)

            ' Wraps the original exception with the general admin error text; the original stays
            ' available as the inner exception.
            Dim exc As cTools.SyvozaException = New cTools.SyvozaException(My.Resources.ErrorExceptionGeneraleAdmin, e.Exception)
            ' Forwards through the thread-exception path, so unhandled application exceptions
            ' reach the same handling as thread exceptions.
            exceptionHandler.OnThreadException(New System.Threading.ThreadExceptionEventArgs(exc))

            tr.TraceFunctionExit()

        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup

            tr.TraceFunctionEntry(False)

            Dim loc As String = ""
            Dim pos As Integer

            gInterfaceLanguage = InterfaceLanguage.DefaultOS

            ' The command line wins; the user-level SYVOZA_LANG variable is read only when "-l"
            ' is absent.
            If My.Application.CommandLineArgs.Contains("-l") Then
                pos = My.Application.CommandLineArgs.IndexOf("-l")
                ' Guards against a trailing "-l" with no value: args {"-l"} gives 0 > 0, so loc
                ' stays empty; args {"-l","en"} gives 1 > 0 and loc becomes "en".
                If My.Application.CommandLineArgs.Count - 1 > pos Then
                    loc = My.Application.CommandLineArgs(pos + 1)
                End If
            Else
                If Environment.GetEnvironmentVariable("SYVOZA_LANG", EnvironmentVariableTarget.User) IsNot Nothing Then
                    loc = Environment.GetEnvironmentVariable("SYVOZA_LANG", EnvironmentVariableTarget.User)
                End If
            End If

            Try
                If loc <> "" Then
                    ' Matching is exact and case-sensitive; a value such as "FR" or "es" shows the
                    ' error and leaves the language at DefaultOS.
                    Select Case loc
                        Case "fr"
                            gInterfaceLanguage = InterfaceLanguage.fr
                        Case "af"
                            gInterfaceLanguage = InterfaceLanguage.af
                        Case "en"
                            gInterfaceLanguage = InterfaceLanguage.en
                        Case "de"
                            gInterfaceLanguage = InterfaceLanguage.de
                        Case Else
                            SyvozaMessage.Show("Ligne de commande incorrecte:",
                                       $"Langage {loc} non supporté", My.Resources.TitleSyvozaAdministration)

                    End Select

                End If

            Catch ex As Exception

            End Try

            ' DefaultOS leaves the UI culture as the OS set it.
            Select Case gInterfaceLanguage
                Case InterfaceLanguage.fr
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("fr")
                Case InterfaceLanguage.en
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en")
                Case InterfaceLanguage.de
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("de")
                Case InterfaceLanguage.af
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("af")
            End Select

            ' Rebuilds the current culture by name to get a writable instance, since assigning
            ' DateTimeFormat on a read-only culture throws.
            System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

            'Force the format of date to french
            Dim frCulture As System.Globalization.CultureInfo
            frCulture = New System.Globalization.CultureInfo("fr-FR")
            ' Only date and time formatting becomes French; numbers and other formats keep the
            ' current culture.
            System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat = frCulture.DateTimeFormat

            ' Matches whole arguments only, and "-d" wins: "-r -d" leaves restore mode off.
            If Not e.CommandLine.Contains("-d") AndAlso e.CommandLine.Contains("-r") Then
                Syvoza.Admin.defs.restoreMode = True
            End If

            tr.TraceFunctionExit()

        End Sub

    End Class
End Namespace
