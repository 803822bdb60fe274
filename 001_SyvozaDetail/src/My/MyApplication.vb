Imports Syvoza.slTools

Namespace My
    ''' <summary>
    ''' The back office starts on frmDetail, which shows its own login. Exceptions no handler
    ''' catches go to exceptionHandler, which frmDetail also hands the UI thread's exceptions to.
    ''' </summary>
    Partial Friend Class MyApplication
        Public exceptionHandler As cTools.GlobalExceptionHandler = New cTools.GlobalExceptionHandler()

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            exceptionHandler.OnThreadException(New System.Threading.ThreadExceptionEventArgs(e.Exception))
        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
            Syvoza.slConnect.defs.gTxMgr.Disconnect()
            CBaseTrace.Close()
        End Sub
    End Class
End Namespace
