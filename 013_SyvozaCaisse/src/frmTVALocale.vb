' On load, the form checks whether slCaisse.Utils.GetTVALocale(-1) returns -1 and enables either
' the create button, or the delete button with the gbTVA group box.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List
Imports Syvoza.slCommun.PublicFunctions

Public Class frmTVALocale

    Private Sub frmTVALocale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'si la coordonnée n'existe pas
        If slCaisse.Utils.GetTVALocale(-1) = -1 Then
            'on affiche le bouton pour la créer
            Me.btCreateFile.Enabled = True
            Me.btDeleteFile.Enabled = False
            Me.gbTVA.Enabled = False
        Else
            ' Any result other than -1 counts as existing, so creation is blocked.
            Me.btCreateFile.Enabled = False
            Me.btDeleteFile.Enabled = True
            Me.gbTVA.Enabled = True
        End If

    End Sub

End Class
