' Restricts the poste-by-magasin visibility editor to postes that have a magasin, with its own
' tooltip format and icon, and calls InitMagView after saving.
Imports Syvoza.slCommun.SqlUtils
Imports C1.Data

Public Class frmCaisseFilter
    Inherits frmPosteFilter

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ttipString = My.Resources.TxtFormatCochezLaCasePourQueLePosteDeCaisse0PuisseVoirLeMagasin
    End Sub
    Public Overloads Function ShowDialog() As DialogResult
        SetIcon(My.Resources.Caisse_16)
        Return MyBase.ShowDialog()
    End Function
    Protected Overrides Sub ValidateForm()
        MyBase.ValidateForm()
        ' Runs only after the base has written every cell and saved the visibility.
        ExecSimpleProc("InitMagView")
    End Sub
    Private Sub DSPoste_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSPoste.BeforeFill
        ' Added before DSPoste.Fill in the base ShowDialog, so rows without idMag never reach the
        ' grid.
        e.Filter.Add(New FilterCondition(DSPoste, dvPoste.TableName, "idMag is not NULL"))
    End Sub
End Class
