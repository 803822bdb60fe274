Partial Class frmFileTransfer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If cancelEvent IsNot Nothing Then
                cancelEvent.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileTransfer))
        Me.pbTotal = New Syvoza.slTools.ucProgressBar()
        Me.btStop = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.pbFile = New Syvoza.slTools.ucProgressBar()
        Me.SuspendLayout()
        '
        'pbTotal
        '
        resources.ApplyResources(Me.pbTotal, "pbTotal")
        Me.pbTotal.Maximum = 100
        Me.pbTotal.Minimum = 0
        Me.pbTotal.Name = "pbTotal"
        Me.pbTotal.ProgressBarColor = System.Drawing.Color.Blue
        Me.pbTotal.ProgressBarFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pbTotal.Value = 0
        '
        'btStop
        '
        resources.ApplyResources(Me.btStop, "btStop")
        Me.btStop.Name = "btStop"
        '
        'lblFileName
        '
        Me.lblFileName.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.lblFileName, "lblFileName")
        Me.lblFileName.Name = "lblFileName"
        '
        'pbFile
        '
        resources.ApplyResources(Me.pbFile, "pbFile")
        Me.pbFile.Maximum = 100
        Me.pbFile.Minimum = 0
        Me.pbFile.Name = "pbFile"
        Me.pbFile.ProgressBarColor = System.Drawing.Color.Blue
        Me.pbFile.ProgressBarFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.pbFile.Value = 0
        '
        'frmFileTransfer
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.ControlBox = False
        Me.Controls.Add(Me.pbTotal)
        Me.Controls.Add(Me.btStop)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.pbFile)
        Me.Name = "frmFileTransfer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbTotal As Syvoza.slTools.ucProgressBar
    Friend WithEvents btStop As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents pbFile As Syvoza.slTools.ucProgressBar
End Class
