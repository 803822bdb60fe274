' Builds and tears down the detail form, showing a password form before its controls are created
' and routing unhandled UI-thread exceptions to the application's exception handler. Fields hold
' per-form state: panel handlers keyed by position, info data keyed by info kind, and a refresh
' timeout. On dispose, the designer components and background workers are released before the base
' form, and the splash screen is then hidden.
Imports System.ComponentModel
Imports System.Threading
Imports Syvoza.slBase
Imports Syvoza.slTools


Partial Public Class frmDetail
    Inherits Syvoza.slCommun.frmMain

    'Requise par le Concepteur Windows Form

    Private lastCxFile As String = Application.StartupPath + "\lastRun.tmp"
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
    Private WithEvents backupBackgroundWorker As New BackgroundWorker
    Private panelList As New Dictionary(Of PanelPosition, cPanelHandler)
    Private displayInfoList As New ArrayList
    Private infoList As New Dictionary(Of SupportedInfos, cInfoData)
    Private lastPanelError As String = ""
    Private refreshTimout As Integer = 300

    Sub New()
        ' The password form is shown before InitializeComponent, so it is visible while the
        ' controls are built.
        Me.frmPass = New frmPassword
        Me.frmPass.Show()
        Me.InitializeComponent()
        AddHandler Application.ThreadException, New System.Threading.ThreadExceptionEventHandler(AddressOf OnThreadException)
        tbNotifier.SetBackgroundBitmap(My.Resources.TaskBarSkinDetail, Color.FromArgb(255, 0, 255))
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Workers are disposed only when the designer container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
                workerPanelRight.Dispose()
                workerPanelLeft.Dispose()
                workerTraces.Dispose()
                workerInfo.Dispose()
                backupBackgroundWorker.Dispose()
            End If
        Finally
            ' Runs even if a worker's Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub OnThreadException(sender As Object, t As ThreadExceptionEventArgs)
        My.Application.exceptionHandler.OnThreadException(t)
    End Sub

    Private Sub frmDetail_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        HideSplashScreen()
    End Sub
End Class
