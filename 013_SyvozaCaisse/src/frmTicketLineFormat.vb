Imports Syvoza.slBase
Imports C1.Win.C1Command


Public Class frmTicketLineFormat
    Inherits Syvoza.slBase.frmBaseDlg

    Public Sub Init(ByVal format As Integer)
        ' Left has no bit of its own: it is the absence of 8 and 16. If both bits are set, centre
        ' wins.
        If (format And 8) <> 0 Then
            cmdCenter.Checked = True
        ElseIf (format And 16) <> 0 Then
            cmdRight.Checked = True
        Else
            cmdLeft.Checked = True
        End If
        ' Flags are only ever set here, never cleared, so calling Init twice keeps the earlier
        ' checks.
        If (format And 2) <> 0 Then cmdBold.Checked = True
        If (format And 1) <> 0 Then cmdUnderline.Checked = True
        If (format And 32) <> 0 Then cmdDblWidth.Checked = True
        If (format And 64) <> 0 Then cmdDblHeight.Checked = True
    End Sub

    ''' <summary>
    ''' Alignment commands do not auto-toggle, so these three handlers keep exactly one of them
    ''' checked.
    ''' </summary>
    Private Sub cmdLeft_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLeft.Click
        cmdLeft.Checked = True
        cmdCenter.Checked = False
        cmdRight.Checked = False
    End Sub

    Private Sub cmdCenter_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCenter.Click
        cmdLeft.Checked = False
        cmdCenter.Checked = True
        cmdRight.Checked = False
    End Sub

    Private Sub cmdRight_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRight.Click
        cmdLeft.Checked = False
        cmdCenter.Checked = False
        cmdRight.Checked = True
    End Sub

    ''' <summary>
    ''' Example: centred, bold, double width gives 8 Or 2 Or 32 = 42. Left alignment adds no bit.
    ''' </summary>
    Public ReadOnly Property Result() As Integer
        Get
            Dim format As Integer = 0
            If cmdCenter.Checked Then
                format = format Or 8
            End If
            If cmdRight.Checked Then
                format = format Or 16
            End If
            If cmdUnderline.Checked Then
                format = format Or 1
            End If
            If cmdBold.Checked Then
                format = format Or 2
            End If
            If cmdDblHeight.Checked Then
                format = format Or 64
            End If
            If cmdDblWidth.Checked Then
                format = format Or 32
            End If
            Return format
        End Get
    End Property

End Class
