' Collects a selection of articles in a modal dialog: one article number or a range, plus a
' quantity, or else a code file picked through a file selector. Radio buttons enable only the
' inputs of the chosen mode. The OK button, F8, or Enter in the quantity box run CheckResult, and
' the dialog closes with OK only when every check passes. Callers read Quantite, FirstArt and
' LastArt after ShowDialog returns OK.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Syvoza.slTools
Imports Syvoza.slCommun.Utils

Public Class frmEtiqArtSelection
    Inherits Syvoza.slBase.frmBaseDlg

#Region " Propriétés "
    ''' <summary>
    ''' Read this only after CheckResult has accepted the form, because an empty box holds DBNull
    ''' and CInt cannot convert it.
    ''' </summary>
    Public ReadOnly Property Quantite() As Integer
        Get
            Return CInt(tbQuantite.Value)
        End Get
    End Property

    ''' <summary>
    ''' In single-article mode FirstArt and LastArt return the same box, so entering 42 yields the
    ''' range 42 to 42.
    ''' </summary>
    Public ReadOnly Property FirstArt() As Long
        Get
            If rbArt.Checked Then
                Return CLng(tbArt.Value)
            Else
                Return CLng(tbArtFrom.Value)
            End If
        End Get
    End Property

    Public ReadOnly Property LastArt() As Long
        Get
            If rbArt.Checked Then
                Return CLng(tbArt.Value)
            Else
                Return CLng(tbArtTo.Value)
            End If
        End Get
    End Property
#End Region

#Region " Methodes "
    ''' <summary>
    ''' Shadows hides the base method, so a caller holding a frmBaseDlg reference skips the initial
    ''' focus on tbArt.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        tbArt.Select()
        Return MyBase.ShowDialog()
    End Function
#End Region

    ''' <summary>
    ''' Only the boxes of the checked mode stay enabled, so the user cannot edit inputs that
    ''' CheckResult ignores.
    ''' </summary>
    Private Sub ChangeSelection()
        tbArt.Enabled = rbArt.Checked
        tbArtFrom.Enabled = rbRange.Checked
        tbArtTo.Enabled = rbRange.Checked
    End Sub

    ' Validation de la sélection
    Private Sub ValidateForm()

        ' Setting None keeps the modal dialog open after a failed check, while OK closes it.
        If CheckResult() Then
            DialogResult = DialogResult.OK
        Else
            DialogResult = DialogResult.None
        End If
    End Sub

    Private Function CheckResult() As Boolean
        ' Focus moves to OK first, and each failed check then selects the box at fault before
        ' returning False.
        btOK.Select()
        If Me.rbCode.Checked Then
            If rbArt.Checked Then
                ' OrElse tests DBNull first, so CStr is never applied to an empty box.
                If tbArt.Value Is DBNull.Value OrElse Not cTools.IsInteger(CStr(tbArt.Value)) Then
                    SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUnNumeroDArticleValide, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    tbArt.Select()
                    Return False
                End If

                If CLng(tbArt.Value) <= 0 Then
                    tbArt.Select()
                    SyvozaMessage.Show(My.Resources.ErrorLeNumeroDArticleDoitEtrePositif, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    Return False
                End If

                Dim Newcode As Long
                Dim err As String = ""
                ' When CheckCode succeeds and Newcode is not -1, the box is overwritten with
                ' Newcode. FirstArt and LastArt then return that value rather than the typed one.
                If Not CheckCode(CStr(tbArt.Value), Newcode, err) Then
                    tbArt.Select()
                    SyvozaMessage.Show(My.Resources.LeCodeEntréEstIntrouvable, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    Return False
                Else
                    If Newcode <> -1 Then tbArt.Value = Newcode
                End If
            Else
                If tbArtFrom.Value Is DBNull.Value Then
                    SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerDeuxNumerosDArticleValides, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    tbArtFrom.Select()
                    Return False
                End If

                If tbArtTo.Value Is DBNull.Value Then
                    SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerDeuxNumerosDArticleValides, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    tbArtTo.Select()
                    Return False
                End If

                ' The range checks run in order: presence, sign, then order.
                If CLng(tbArtFrom.Value) <= 0 Then
                    SyvozaMessage.Show(My.Resources.ErrorLesNumerosDArticlesDoiventEtrePositifs, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    tbArtFrom.Select()
                    Return False
                End If

                If CLng(tbArtTo.Value) <= 0 Then
                    SyvozaMessage.Show(My.Resources.ErrorLesNumerosDArticlesDoiventEtrePositifs, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    tbArtTo.Select()
                    Return False
                End If

                ' Equal ends pass, so 5 to 5 is accepted, while 7 to 5 fails with focus on the
                ' start box.
                If CLng(tbArtFrom.Value) > CLng(tbArtTo.Value) Then
                    SyvozaMessage.Show(My.Resources.ErrorLeNumeroDArticleFinalDoitEtreSuperieurAuNumeroDArticle, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                    tbArtFrom.Select()
                    Return False
                End If
            End If

            ' The quantity is checked in both article modes, but not in file mode.
            If tbQuantite.Value Is DBNull.Value Then
                SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUneValeurValideDeQuantite, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                tbQuantite.Select()
                Return False
            End If

            If CInt(tbQuantite.Value) <= 0 Then
                SyvozaMessage.Show(My.Resources.ErrorLaQuantiteDoitEtrePositive, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                tbQuantite.Select()
                Return False
            End If
        Else
            ' Outside code mode, the only requirement is a non-empty file name.
            If String.IsNullOrEmpty(UcFileSelector1.FileName) Then
                SyvozaMessage.Show(My.Resources.VousDevezSélectionnerUnFichierDeCodes, My.Resources.TitleErreurDeSaisie, , MessageBoxIcon.Error)
                UcFileSelector1.Select()
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub rbArt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbArt.CheckedChanged
        ChangeSelection()
    End Sub

    Private Sub rbRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRange.CheckedChanged
        ChangeSelection()
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub frmEtiqArtSelection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F8 makes OK the active control before validating, as a click on it would.
        If e.KeyCode = Keys.F8 Then
            ActiveControl = btOK
            ValidateForm()
        End If

    End Sub

    Private Sub frmEtiqArtSelection_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Enter in the quantity box validates, and Handled stops further processing of the key.
        ' Anywhere else, Enter is sent on as Tab, which moves to the next control.
        If e.KeyChar = vbCr Then
            If ActiveControl Is tbQuantite Then
                ValidateForm()
                e.Handled = True
            Else
                SendKeys.Send(vbTab)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The code group and the file selector are enabled by separate radio buttons, and both
    ''' handlers below call this to switch between them.
    ''' </summary>
    Private Sub ChangeImportType()
        gbCode.Enabled = rbCode.Checked
        UcFileSelector1.Enabled = rbPCL.Checked
    End Sub
    Private Sub rbCode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbCode.CheckedChanged
        ChangeImportType()
    End Sub

    Private Sub rbPCL_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbPCL.CheckedChanged
        ChangeImportType()
    End Sub
End Class
