' Releases the dialog's resources and prepares it for display: disposal clears the option
' references and db before base cleanup, and showing sets the icon and panel visibility first.
Imports Syvoza.slCommun
Imports Syvoza.slConnect.defs

Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

    'Requise par le Concepteur Windows Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            caisseOpt = Nothing
            posteOpt = Nothing
            db.Dispose()
        Finally
            ' Runs even if db.Dispose throws, so base cleanup still happens.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        MyBase.SetIcon(My.Resources.Options_16)
        pnlTotoInventaireInstantane.Visible = gDBConfigMgr.IsToto
        Return MyBase.ShowDialog()
    End Function
End Class
