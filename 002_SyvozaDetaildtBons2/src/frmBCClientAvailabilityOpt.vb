' Collects cumulative-delivery, only-checked and stock date-range choices and exposes them to the
' caller through read-only properties. The two CheckedChanged handlers enable a dependent control
' only while its parent checkbox is checked. LoadDialogOptions and SaveDialogOptions restore and
' store the three checkbox states and the two range dates, using the keys "du" and "au", through
' gDialogOptMgr.
Imports Syvoza.slBase.defs

Public Class frmBCClientAvailabilityOpt
    Public ReadOnly Property Cumul As Boolean
        Get
            Return chkCumulLivr.Checked
        End Get
    End Property

    Public ReadOnly Property DateStockComStart As Date
        Get
            If chkIncludeStockCom.Checked Then
                Return UcDateRange1.StartDate
            Else
                ' Nothing in a Date property yields the default Date (MinValue), which callers get
                ' whenever stock dates are excluded.
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property DateStockComEnd As Date
        Get
            If chkIncludeStockCom.Checked Then
                Return UcDateRange1.EndDate
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property OnlyChecked As Boolean
        Get
            ' A stale check is ignored while chkCumulLivr is off, because its handler disables
            ' this box.
            Return chkOnlyChecked.Checked AndAlso chkOnlyChecked.Enabled
        End Get
    End Property

    Private Sub chkIncludeStockCom_CheckedChanged(sender As Object, e As EventArgs) Handles chkIncludeStockCom.CheckedChanged
        UcDateRange1.Enabled = chkIncludeStockCom.Checked
    End Sub

    Private Sub chkCumulLivr_CheckedChanged(sender As Object, e As EventArgs) Handles chkCumulLivr.CheckedChanged
        chkOnlyChecked.Enabled = chkCumulLivr.Checked
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, Me.chkCumulLivr)
        gDialogOptMgr.SetOption(Me, Me.chkOnlyChecked)
        gDialogOptMgr.SetOption(Me, Me.chkIncludeStockCom)
        gDialogOptMgr.SetOption(Me, "du", Me.UcDateRange1.StartDateStr)
        gDialogOptMgr.SetOption(Me, "au", Me.UcDateRange1.EndDateStr)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, Me.chkCumulLivr, False)
        gDialogOptMgr.GetOption(Me, Me.chkOnlyChecked, False)
        gDialogOptMgr.GetOption(Me, Me.chkIncludeStockCom, False)
        ' A missing stored date falls back to today's short date string, which CDate parses back
        ' using the current culture.
        UcDateRange1.StartDate(CDate(gDialogOptMgr.GetOption(Me, "du", Now.ToShortDateString)))
        UcDateRange1.EndDate(CDate(gDialogOptMgr.GetOption(Me, "au", Now.ToShortDateString)))
    End Sub

End Class
