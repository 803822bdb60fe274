' Dialog that collects either a code with a quantity or a file of codes, depending on which of two
' radio buttons is checked. Clicking OK, pressing F8, or pressing Enter in the quantity box runs
' ValidateForm, which calls CheckResult. The dialog closes with OK only when CheckResult passes.
' Otherwise DialogResult is set to None, so the form stays open with focus on the faulty field.
' After the dialog closes, callers read idColis and Quantite, which return the current values of
' the two boxes.
Imports System.Windows.Forms

Public Class frmEtiqColisSelection
    Inherits slBase.frmBaseDlg


    ReadOnly Property idColis() As Long
        Get
            Return tbColis.Value
        End Get
    End Property
    ReadOnly Property Quantite() As Integer
        Get
            Return tbQuantite.Value
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base ShowDialog so that the code box has focus when the dialog opens.
    ''' </summary>
    Overloads Function ShowDialog() As DialogResult
        tbColis.Select()
        Return MyBase.ShowDialog()
    End Function

    Private Sub ValidateForm()
        If CheckResult() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            ' Setting None cancels the close that the OK button would otherwise trigger.
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

    ''' <summary>
    ''' In code mode this checks, in order: the code is present, is an integer, is positive and is
    ''' found by CheckCodeColis, then the quantity is present and positive. In file mode it only
    ''' requires a file name. The first failure shows a message and returns False.
    ''' </summary>
    Private Function CheckResult() As Boolean
        Dim ArtResult As Long

        btOK.Select()
        If rbCode.Checked Then
            If tbColis.Value Is DBNull.Value OrElse Not Syvoza.slTools.cTools.IsInteger(CStr(tbColis.Value)) Then
                Syvoza.slTools.SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUnNumeroDArticleValide, My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                tbColis.Select()
                Return False
            End If
            If tbColis.Value <= 0 Then
                tbColis.Select()
                Syvoza.slTools.SyvozaMessage.Show(My.Resources.ErrorLeNumeroDArticleDoitEtrePositif, My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Dim ColisResult As String = String.Empty
            If Not slCommun.Utils.CheckCodeColis(tbColis.Value, ArtResult, ColisResult) Then
                tbColis.Select()
                Syvoza.slTools.SyvozaMessage.Show(My.Resources.LeCodeEntréEstIntrouvable, My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                ' When the lookup yields an article other than -1, it replaces the typed code, so
                ' idColis returns the resolved value.
                If ArtResult <> -1 Then tbColis.Value = ArtResult
            End If
            If tbQuantite.Value Is DBNull.Value Then
                Syvoza.slTools.SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUneValeurValideDeQuantite, My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                tbQuantite.Select()
                Return False
            End If
            If tbQuantite.Value <= 0 Then
                Syvoza.slTools.SyvozaMessage.Show(My.Resources.ErrorLaQuantiteDoitEtrePositive, My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                tbQuantite.Select()
                Return False
            End If
        Else
            If String.IsNullOrEmpty(UcFileSelector1.FileName) Then
                Syvoza.slTools.SyvozaMessage.Show(My.Resources.VousDevezSélectionnerUnFichierDeCodes, My.Resources.TitleErreurDeSaisie, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                UcFileSelector1.Select()
                Return False
            End If

        End If

        Return True
    End Function

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub frmEtiqColisSelection_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F8 Then
            Me.ActiveControl = btOK
            ValidateForm()
        End If
    End Sub

    Private Sub frmEtiqColisSelection_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter validates only from the quantity box. In any other control it is turned into Tab
        ' to move to the next field.
        If e.KeyChar = vbCr Then
            If Me.ActiveControl Is tbQuantite Then
                ValidateForm()
                e.Handled = True
            Else
                SendKeys.Send(vbTab)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Only the inputs of the selected mode stay enabled, matching what CheckResult checks.
    ''' </summary>
    Private Sub ChangeImportType()
        tbColis.Enabled = rbCode.Checked
        tbQuantite.Enabled = rbCode.Checked
        UcFileSelector1.Enabled = rbPCL.Checked
    End Sub


    Private Sub rbCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCode.CheckedChanged
        ChangeImportType()
    End Sub

    Private Sub rbPCL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPCL.CheckedChanged
        ChangeImportType()
    End Sub
End Class
