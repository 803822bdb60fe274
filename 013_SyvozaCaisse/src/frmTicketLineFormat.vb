' Edits a ticket line's format, held as an integer of TicketLineMode bit flags, through checkable
' command buttons. Init decodes the flags into button check states, the three alignment click
' handlers keep one alignment checked, and Result encodes the current check states back into
' flags.
Imports Syvoza.slBase
Imports C1.Win.C1Command


Public Class frmTicketLineFormat
    Inherits Syvoza.slBase.frmBaseDlg

    Public Sub Init(ByVal format As Integer)
        ' If both CENTER and RIGHT bits are set, center wins; with neither bit set, left is
        ' checked.
        If (format And slCommun.TicketLineMode.CENTER) <> 0 Then
            cmdCenter.Checked = True
        ElseIf (format And slCommun.TicketLineMode.RIGHT) <> 0 Then
            cmdRight.Checked = True
        Else
            cmdLeft.Checked = True
        End If
        ' The style flags are independent of each other and of alignment, so each is tested on its
        ' own.
        If (format And slCommun.TicketLineMode.EMPHASIZED) <> 0 Then cmdBold.Checked = True
        If (format And slCommun.TicketLineMode.UNDERLINE) <> 0 Then cmdUnderline.Checked = True
        If (format And slCommun.TicketLineMode.DBLWIDTH) <> 0 Then cmdDblWidth.Checked = True
        If (format And slCommun.TicketLineMode.DBLHEIGHT) <> 0 Then cmdDblHeight.Checked = True
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLeft.Click
        ' The three alignment handlers make the buttons act as a radio group by unchecking the
        ' other two.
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

    Public ReadOnly Property Result() As Integer
        Get
            ' Left has no flag of its own; it is encoded as neither CENTER nor RIGHT. For example,
            ' center plus bold returns CENTER Or EMPHASIZED.
            Dim format As Integer = 0
            If cmdCenter.Checked Then
                format = format Or slCommun.TicketLineMode.CENTER
            End If
            If cmdRight.Checked Then
                format = format Or slCommun.TicketLineMode.RIGHT
            End If
            If cmdUnderline.Checked Then
                format = format Or slCommun.TicketLineMode.UNDERLINE
            End If
            If cmdBold.Checked Then
                format = format Or slCommun.TicketLineMode.EMPHASIZED
            End If
            If cmdDblHeight.Checked Then
                format = format Or slCommun.TicketLineMode.DBLHEIGHT
            End If
            If cmdDblWidth.Checked Then
                format = format Or slCommun.TicketLineMode.DBLWIDTH
            End If
            Return format
        End Get
    End Property

End Class
