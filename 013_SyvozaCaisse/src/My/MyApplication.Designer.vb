Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.ApplicationServices
Imports Syvoza.slTools

Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = True
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Syvoza.Caisse.frmCaisse2
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.Syvoza.Caisse.SplashScreen
        End Sub

        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            Dim lang As String = ""
            Dim frCulture As System.Globalization.CultureInfo
            If My.Application.CommandLineArgs.Contains("-l") Then
                Dim i As Integer = My.Application.CommandLineArgs.IndexOf("-l")
                If My.Application.CommandLineArgs.Count - 1 > i Then
                    lang = My.Application.CommandLineArgs(i + 1)
                End If
            ElseIf Environment.GetEnvironmentVariable("SYVOZA_LANG", EnvironmentVariableTarget.User) IsNot Nothing Then
                lang = Environment.GetEnvironmentVariable("SYVOZA_LANG", EnvironmentVariableTarget.User)
            End If
            Select Case lang
                Case ""
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.Auto
                Case "fr"
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.French
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("fr-FR")
                Case "af"
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.Afrikaans
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("af")
                Case "sr"
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.Serbian
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("sr")
                Case "en"
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.English
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en")
                Case "it"
                    Syvoza.slBase.defs.gInterfaceLanguage = Syvoza.slBase.InterfaceLanguage.Italian
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("it")
                Case Else
                    SyvozaMessage.Show("Ligne de commande incorrecte:", String.Format("Langage {0} non supporté", lang), "Erreur de lancement")
            End Select
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            frCulture = New System.Globalization.CultureInfo("fr-FR")
            System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat = frCulture.DateTimeFormat
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            Syvoza.slConnect.defs.gTxMgr.Disconnect()
        End Sub

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            SyvozaMessage.Show(My.Resources.ErrorCeProgrammeEstDejaLance, My.Resources.TitleErreurDeLancement, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs) Handles Me.UnhandledException
            If cTools.ExceptionContains(e.Exception, "ConfigurationErrorsException") Then
                My.Computer.FileSystem.DeleteFile(Syvoza.Caisse.defs.CstConfigFile)
                If My.Computer.FileSystem.FileExists(Syvoza.Caisse.defs.CstBackupConfigFile) Then
                    My.Computer.FileSystem.MoveFile(Syvoza.Caisse.defs.CstBackupConfigFile, Syvoza.Caisse.defs.CstConfigFile)
                    SyvozaMessage.Show(My.Resources.LeFichierDeConfigurationDeSyvozaCaisseEstCorrompu, My.Resources.CeciEstDuEnGénéralÀUnArrêtBrutalDeLaMachine, My.Resources.VousDevezRelancerSyvozaCaisseUneTentativeDeRécupérationAutomatiqueVaÊtreEffectuée, My.Resources.TitleSyvozaCaisse)
                    Return
                End If
                SyvozaMessage.Show(My.Resources.LeFichierDeConfigurationDeSyvozaCaisseEstCorrompuEtNAPasPuÊtreRécupéré, My.Resources.CeciEstDuEnGénéralÀUnArrêtBrutalDeLaMachine, My.Resources.VousDevezRelancerSyvozaCaisseEtConfigurerLApplicationÀNouveau, My.Resources.TitleSyvozaCaisse)
                Return
            End If
            Dim handler As New cTools.GlobalExceptionHandler()
            Dim wrapped As cTools.SyvozaException
            If cTools.ExceptionContains(e.Exception, "A transport-level error has occurred") Then
                wrapped = New cTools.SyvozaException(My.Resources.ErrorTitleExceptionGeneraleCaisse & vbCrLf & My.Resources.CetteErreurEstProbablementDueÀUnProblèmeDeConnexionÀVotreServeur, e.Exception)
            Else
                wrapped = New cTools.SyvozaException(My.Resources.ErrorTitleExceptionGeneraleCaisse, e.Exception)
            End If
            handler.OnThreadException(New System.Threading.ThreadExceptionEventArgs(wrapped))
        End Sub

        Private Sub MyApplication_NetworkAvailabilityChanged(sender As Object, e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
        End Sub
    End Class
End Namespace
