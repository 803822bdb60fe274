' Shows a modal editor for one page layout. ShowDialog loads the given page into the layout
' control before displaying it, and OK writes it back through SaveEtiq.
Imports Syvoza.slEtiq

Public Class frmLayoutEditor
    Inherits Syvoza.slBase.frmBaseDlg

    Private myPageLayout As cEtiqPage

    Public Overloads Function ShowDialog(ByRef etiqPage As cEtiqPage) As DialogResult
        myPageLayout = etiqPage
        UcPageLayout1.LoadEtiq(myPageLayout)
        Return Me.ShowDialog
    End Function

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' Resetting DialogResult to None keeps the dialog open when SaveEtiq returns False.
        If Not UcPageLayout1.SaveEtiq(myPageLayout) Then Me.DialogResult = Windows.Forms.DialogResult.None
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        If UcPageLayout1.HasChanged Then
        End If
    End Sub
End Class
