' Loads one client record by matching idFournMag, then has a ucClientModeRegl control turn its
' payment mode into a due date and display text. GetClientInfo reads the record that the
' constructor loaded.
Imports Syvoza.Detail.dtCateg
Imports Syvoza.Detail.dtBons2.EClient
Imports Syvoza.slConnect.defs

Public Class cClientFactInfo
  Implements IDisposable
  Private cli As EClient.Client
  Private disposedValue As Boolean
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then
    End If
    Me.disposedValue = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  Public Sub New(idClient As Integer)
    cli = New EClient.Client
    Using dc As New dcClientDataContext(gDBConfigMgr.cxString)
      ' First throws when no client has idFournMag equal to idClient, so an unknown id fails
      ' construction.
      cli = dc.Clients.First(Function(c) c.idFournMag = idClient)
    End Using
  End Sub


  Public Sub GetClientInfo(ByRef dateEch As Date, ByRef modeReglStr As String)
    Using ucmr As New ucClientModeRegl
      ucmr.ModeRegl = cli.modeRegl
      ' The due date is computed from the current time.
      dateEch = ucmr.DateRegl(Now)
      modeReglStr = ucmr.ModeReglStr
    End Using
  End Sub
End Class
