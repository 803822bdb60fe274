Option Strict On
Option Explicit On


Namespace My

    Partial Friend Class MyApplication

        Private tr As Syvoza.slTools.CBaseTrace = Syvoza.slTools.CBaseTrace.GetTracePtr()
        Public exceptionHandler As New Syvoza.slTools.cTools.GlobalExceptionHandler

        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)

            Me.IsSingleInstance = True
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutDownStyle = ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            tr.TraceFunctionEntry(False)

            tr.TraceFunctionExit()
            Syvoza.slTools.CBaseTrace.Close()
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            tr.TraceFunctionEntry(False)

            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

            Dim customCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("fr-FR")
            System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat = customCulture.DateTimeFormat
            tr.TraceFunctionExit()
        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            tr.TraceFunctionEntry(False)
            MessageBox.Show("Ce programme est déjà lancé!", "Erreur de lancement", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            tr.TraceFunctionExit()
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            tr.TraceFunctionEntry(False)
            ' gestion des erreurs globales
            Dim ex As New Syvoza.slTools.cTools.SyvozaException("Exception Générale Import", e.Exception)
            exceptionHandler.OnThreadException(New System.Threading.ThreadExceptionEventArgs(ex))
            tr.TraceFunctionExit()
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Syvoza.Import.frmMain
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.Syvoza.Import.SplashScreen
        End Sub
    End Class
End Namespace
