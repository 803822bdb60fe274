Partial Class frmConnectionError
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnectionError))
        Me.lblError = New System.Windows.Forms.Label
        Me.btDisconnected = New System.Windows.Forms.Button
        Me.btChangeCxParam = New System.Windows.Forms.Button
        Me.btQuit = New System.Windows.Forms.Button
        Me.lblHorsConnexion = New System.Windows.Forms.Label
        Me.lblMustExit = New System.Windows.Forms.Label
        Me.lblErrorType = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblError
        '
        resources.ApplyResources(Me.lblError, "lblError")
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Name = "lblError"
        '
        'btDisconnected
        '
        Me.btDisconnected.DialogResult = System.Windows.Forms.DialogResult.Ignore
        resources.ApplyResources(Me.btDisconnected, "btDisconnected")
        Me.btDisconnected.Name = "btDisconnected"
        '
        'btChangeCxParam
        '
        Me.btChangeCxParam.DialogResult = System.Windows.Forms.DialogResult.Retry
        resources.ApplyResources(Me.btChangeCxParam, "btChangeCxParam")
        Me.btChangeCxParam.Name = "btChangeCxParam"
        '
        'btQuit
        '
        Me.btQuit.DialogResult = System.Windows.Forms.DialogResult.Abort
        resources.ApplyResources(Me.btQuit, "btQuit")
        Me.btQuit.Name = "btQuit"
        '
        'lblHorsConnexion
        '
        resources.ApplyResources(Me.lblHorsConnexion, "lblHorsConnexion")
        Me.lblHorsConnexion.Name = "lblHorsConnexion"
        '
        'lblMustExit
        '
        resources.ApplyResources(Me.lblMustExit, "lblMustExit")
        Me.lblMustExit.Name = "lblMustExit"
        '
        'lblErrorType
        '
        resources.ApplyResources(Me.lblErrorType, "lblErrorType")
        Me.lblErrorType.Name = "lblErrorType"
        '
        'frmConnectionError
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.lblErrorType)
        Me.Controls.Add(Me.lblMustExit)
        Me.Controls.Add(Me.lblHorsConnexion)
        Me.Controls.Add(Me.btQuit)
        Me.Controls.Add(Me.btChangeCxParam)
        Me.Controls.Add(Me.btDisconnected)
        Me.Controls.Add(Me.lblError)
        Me.KeepDialogPosition = False
        Me.Name = "frmConnectionError"
        Me.ShowInTaskbar = True
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btDisconnected As System.Windows.Forms.Button
    Friend WithEvents btChangeCxParam As System.Windows.Forms.Button
    Friend WithEvents lblHorsConnexion As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents lblMustExit As System.Windows.Forms.Label
    Friend WithEvents lblErrorType As System.Windows.Forms.Label
    Friend WithEvents btQuit As System.Windows.Forms.Button
End Class
