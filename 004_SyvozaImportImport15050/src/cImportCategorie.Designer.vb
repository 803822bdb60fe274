Partial Class cImportCategorie
  Inherits Syvoza.Import.ImpObj.cBaseImportCat

  Private components As System.ComponentModel.IContainer

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    CType(Me.DSImportCat2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvImportCat, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvImportCoul, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvImportSCat, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvImportGam, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvImportGri, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvTail, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvImportTail, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvGriTail, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvGamCoul, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'DSImportCat2
    '
    Me.DSImportCat2.EnforceConstraints = False
    '
    'cImportCategorie
    '
    Me.Name = "cImportCategorie"
    Me.Size = New System.Drawing.Size(172, 148)
    CType(Me.DSImportCat2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvImportCat, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvImportCoul, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvImportSCat, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvImportGam, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvImportGri, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvTail, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvImportTail, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvGriTail, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvGamCoul, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
