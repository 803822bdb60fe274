''' <summary>
''' Date-range control that starts from the globally remembered range and accepts shortcut keys from
''' gDateShortcutMgr. It saves the range for the current user through the SetDateFilter procedure.
''' ProcessKey ignores invalid keys and lets the base class handle a key first; otherwise it sets
''' both dates from the shortcut. Store calls the procedure only when a date differs from the
''' remembered one, then updates the globals. InitStore pushes the remembered range with the end
''' moved one day later and swallows any error.
''' </summary>
Public Class ucDateRange : Inherits ucDateRangeBase

#Region "Constr"

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        InitValues(gLastStartDate, gLastEndDate)

    End Sub

#End Region

    Private Sub ucDateRange_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim msg As String = gDateShortcutMgr.ToolTipString
        tt.ToolTipTitle = My.Resources.TxtPlageDeDate
        MyBase.SetToolTip(msg)
    End Sub

#Region "Properties"

    Public Overrides Function ProcessKey(ByVal code As Char) As Boolean
        If Not gDateShortcutMgr.IsValid(code) Then Return False

        If Not MyBase.ProcessKey(code) Then
            StartDate(gDateShortcutMgr.GetStartDate(code))
            EndDate(gDateShortcutMgr.GetEndDate(code))
        End If

        Return True
    End Function

    Public Sub Store()
        If gLastStartDate <> StartDate() OrElse gLastEndDate <> EndDate() Then
            Using Proc As New cProcExec("SetDateFilter")
                Proc.AddParam("uid", gDBConfigMgr.userId)
                Proc.AddParam("fromD", StartDateStr)
                Proc.AddParam("toD", EndDateStr(True))
                Proc.Exec()
            End Using
            gLastStartDate = StartDate()
            gLastEndDate = EndDate()
        End If
    End Sub

    Public Sub InitStore()
        Try
            Using Proc As New cProcExec("SetDateFilter")
                Proc.AddParam("uid", gDBConfigMgr.userId)
                Proc.AddParam("fromD", gLastStartDate.ToShortDateString)
                Proc.AddParam("toD", gLastEndDate.AddDays(1).ToShortDateString)
                Proc.Exec()
            End Using
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
