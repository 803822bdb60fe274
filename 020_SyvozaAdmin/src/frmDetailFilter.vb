''' <summary>
''' Poste filter dialog limited to detail postes. Every fill of the poste dataset gets an "idMag is
''' NULL" condition, which leaves out postes linked to a store, and the form sets its own tooltip
''' text and icon.
''' </summary>
Public Class frmDetailFilter
    Inherits frmPosteFilter

    Public Sub New()
        Call Me.InitializeComponent()
        ttipString = My.Resources.TxtFormatCochezLaCasePourQueLePosteDetail0PuisseVoirLeMagasin
    End Sub

    Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult
        Me.SetIcon(My.Resources.Detail_16)
        Return MyBase.ShowDialog()
    End Function

    Private Sub DSPoste_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSPoste.BeforeFill

        e.Filter.Add(New C1.Data.FilterCondition(DSPoste, dvPoste.TableName, "idMag is NULL"))
    End Sub

End Class
