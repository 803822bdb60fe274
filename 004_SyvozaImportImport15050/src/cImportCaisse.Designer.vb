Partial Class cImportCaisse
    Inherits ImpObj.cBaseImportCaisse

    Private components As System.ComponentModel.IContainer

#Region " Dispose "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Component Designer generated code "
    'Required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        CType(DSImportCaisse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(dvCaisse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DSImportCaisse
        '
        DSImportCaisse.EnforceConstraints = False
        '
        'Me
        '
        Me.Name = "cImportCaisse"
        CType(DSImportCaisse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(dvCaisse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
