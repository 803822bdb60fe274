' Customer order entry form that overrides two steps of frmCommande: invoice creation and
' printing. Saving creates an invoice from the id in the first row of rowsBon and reports failure
' when that call returns -1. Printing picks the detail form from typeDeBon and shows it once for
' each row that is not deleted. It stops at the first print the user cancels.
Imports System.Data.Linq
Imports Syvoza.slBase
Imports Syvoza.slBons
Imports Syvoza.slTools
Imports C1.Win.C1FlexGrid
Imports C1.Data


Partial Public Class frmSaisieBonClient
    Inherits frmCommande
    ''' <summary>
    ''' Holds the invoice id from the last save, or -1 when creation failed.
    ''' </summary>
    Private idFact As Integer
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    Protected Overrides Function ProcessSaveFactureClient() As Boolean
        ' Only the first row's id is passed, even when rowsBon holds several rows.
        idFact = cCreateFactClient.ProcessFactAvClient(CInt(rowsBon(0)("id")))
        Return idFact <> -1
    End Function

    Protected Overrides Sub PrintBon()
        Select Case typeDeBon
            Case TypeBon.BL, TypeBon.BR 'bon de Livraison
                Using frm As New frmDetailBLClient
                    For Each row As C1DataRow In rowsBon
                        If row.RowState <> DataRowStateEnum.Deleted Then
                            frm.ShowDialog(CInt(row("id")), Syvoza.slBaseGrid.defs.AutoPrintMode.Modification)
                            ' Exit Select leaves the loop and the Using block together, so the
                            ' form is disposed and the remaining bons are not printed.
                            If frm.PrintCanceled Then Exit Select
                        End If
                    Next
                End Using

            Case TypeBon.BC 'bon de commande
                Using frm As New frmDetailBCClient
                    For Each row As C1DataRow In rowsBon
                        If row.RowState <> DataRowStateEnum.Deleted Then
                            frm.ShowDialog(CInt(row("id")), Syvoza.slBaseGrid.defs.AutoPrintMode.Modification)
                            If frm.PrintCanceled Then Exit Select
                        End If
                    Next
                End Using

            Case TypeBon.FAc 'Facture: rien à imprimer ... en principe

            Case Else
                ' Any other bon type raises an error that includes its numeric value.
                Throw (New cTools.SyvozaException("Type de bon non pris en charge: " & CInt(typeDeBon)))
        End Select
    End Sub

End Class
