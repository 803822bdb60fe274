Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs

''' <summary>
''' Print options of the stock search: the list alone (F5), each model's stock grid (F6), or each
''' model's grid per shop (F7), with the printer and the orientation.
''' </summary>
Public Class frmPrintStockOpt

    ''' <summary>
    ''' Options object passed to ShowDialog. ValidateForm writes the user's choices into it, so it
    ''' must be set before any button or key reaches ValidateForm.
    ''' </summary>
    Private printOpt As PrintStockOpt

    ''' <summary>
    ''' Shadows the base ShowDialog so that the options are stored before the modal loop starts and
    ''' the handlers below can fill them.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal opt As PrintStockOpt) As System.Windows.Forms.DialogResult
        printOpt = opt
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Setting DialogResult to OK closes the modal dialog. The flags, printer and orientation are
    ''' therefore all set before that last step.
    ''' </summary>
    Private Sub ValidateForm(ByVal expandModel As Boolean, ByVal expandMag As Boolean)
        printOpt.expandModel = expandModel
        printOpt.expandMag = expandMag
        UcPrinterList1.SetPrinter()
        printOpt.printOrientation = UcPrintOrientation.Orientation
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' F5, F6 and F7 give the same flag pairs as the three buttons. Handled stops them going
    ''' further, and other keys are left untouched.
    ''' </summary>
    Private Sub frmPrintStockOpt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F5
                ValidateForm(False, False)
                e.Handled = True
            Case Windows.Forms.Keys.F6
                ValidateForm(True, False)
                e.Handled = True
            Case Windows.Forms.Keys.F7
                ValidateForm(True, True)
                e.Handled = True
        End Select
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ValidateForm(False, False)
    End Sub

    Private Sub btPrintDetailMod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPrintDetailMod.Click
        ValidateForm(True, False)
    End Sub

    Private Sub btPrintDetailMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintDetailMag.Click
        ValidateForm(True, True)
    End Sub

End Class
