''' <summary>
''' Main window that opens the trace configuration and activation dialogs modally and disposes each
''' once it closes. For listening, it hides itself while the listener window is shown modally and
''' reappears once that window closes.
''' </summary>
Public Class frmMain

    Private Sub btConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfig.Click
        Using aForm As New frmTraceCfg
            aForm.ShowDialog()
        End Using
    End Sub

    Private Sub btActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btActivate.Click
        Using aForm As New frmTraceActivation
            aForm.ShowDialog()
        End Using
    End Sub

    Private Sub btListen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btListen.Click
        Me.Hide()
        Using aForm As New frmListener
            aForm.ShowDialog()
        End Using
        Me.Show()
    End Sub

End Class
