' Collects print settings in a modal dialog. ShowDialog keeps the passed options in printOpt. Each
' of three buttons, or the F5, F6 and F7 keys, then sets the level and two expand flags and calls
' ValidateForm, which applies the printer and orientation and returns OK. The orientation choice
' is saved and restored between uses.
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Public Class frmPrintSeuilOpt

    Private printOpt As defs.PrintSeuilOpt

    ''' <summary>
    ''' printOpt must be assigned before MyBase.ShowDialog, since the handlers write into it while
    ''' the form is open; hasMag only controls whether btPrintDetailMag is shown.
    ''' </summary>
    Public Shadows Function ShowDialog(ByRef opt As defs.PrintSeuilOpt, ByVal hasMag As Boolean) As System.Windows.Forms.DialogResult
        printOpt = opt
        btPrintDetailMag.Visible = hasMag
        Return MyBase.ShowDialog()
    End Function

    Protected Sub ValidateForm()
        UcPrinterList1.SetPrinter()
        printOpt.printOrientation = UcPrintOrientation.Orientation
        ' DialogResult is set last so the printer and orientation are stored before the modal
        ' dialog returns OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmPrintSeuilOpt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Level is written on every key press, even for unhandled keys; F5, F6 and F7 set the same
        ' flags as btPrint, btPrintDetailMod and btPrintDetailMag.
        printOpt.level = Level
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F5
                printOpt.expandMag = False
                printOpt.expandModel = False
                ValidateForm()
                e.Handled = True

            Case Windows.Forms.Keys.F6
                printOpt.expandMag = False
                printOpt.expandModel = True
                ValidateForm()
                e.Handled = True

            Case Windows.Forms.Keys.F7
                printOpt.expandMag = True
                printOpt.expandModel = True
                ValidateForm()
                e.Handled = True
        End Select
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        printOpt.level = Level
        printOpt.expandMag = False
        printOpt.expandModel = False
        ValidateForm()
    End Sub

    Private Sub btPrintDetailMod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrintDetailMod.Click
        printOpt.level = Level
        printOpt.expandMag = False
        printOpt.expandModel = True
        ValidateForm()
    End Sub

    Private Sub btPrintDetailMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintDetailMag.Click
        printOpt.level = Level
        printOpt.expandMag = True
        printOpt.expandModel = True
        ValidateForm()
    End Sub

    Private ReadOnly Property Level() As Integer
        Get
            If rbNiveau1.Checked Then
                Return 1
            ElseIf rbNiveau2.Checked Then
                Return 2
            Else
                ' This is the result whenever neither of the first two radio buttons is checked.
                Return 3
            End If
        End Get
    End Property

    Protected Overrides Sub SaveDialogOptions()
        Syvoza.slBase.defs.gDialogOptMgr.SetOption(Me, "Orientation", CStr(CInt(UcPrintOrientation.Orientation)))
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        ' "2" is used when nothing is stored; the stored text is the integer of the EPrintMode
        ' written by SaveDialogOptions.
        UcPrintOrientation.Orientation = CType(CInt(Syvoza.slBase.defs.gDialogOptMgr.GetOption(Me, "Orientation", "2")), EPrintMode)
    End Sub

End Class
