' Opens the client delivery-note or order detail form for the current document, chosen by the
' document type held in the base class, either as a view in card-entry mode or in automatic print
' mode.
Imports Syvoza.slBaseGrid
Imports Syvoza.slBase
Imports Syvoza.slBons
Imports Syvoza.slTools
Imports Syvoza.slCommun

Public Class frmSaisieBonClientCB
    Inherits frmSaisieCB

    ''' <summary>
    ''' Returns True only when the detail form closes with OK. A type other than BL, BLRendu or BC
    ''' matches no case and leaves the default False.
    ''' </summary>
    Protected Overrides Function DisplayBon() As Boolean
        Select Case MyBase.typeDeBon
            Case TypeBon.BL, TypeBon.BLRendu
                Using frmAffiche As New frmDetailBLClient
                    frmAffiche.SetSaisieCBMode()
                    DisplayBon = (frmAffiche.ShowDialog(MyBase.IdBon, slBaseGrid.defs.AutoPrintMode.None) = DialogResult.OK)
                End Using

            Case TypeBon.BC
                Using frmAffiche As New frmDetailBCClient
                    frmAffiche.SetSaisieCBMode()
                    DisplayBon = (frmAffiche.ShowDialog(MyBase.IdBon, slBaseGrid.defs.AutoPrintMode.None) = DialogResult.OK)
                End Using
        End Select
    End Function

    ''' <summary>
    ''' Picks the same form as DisplayBon but skips card-entry mode, opens it with Auto print and
    ''' ignores its result.
    ''' </summary>
    Protected Overrides Sub PrintBon()
        Select Case MyBase.typeDeBon
            Case TypeBon.BL, TypeBon.BLRendu
                Using frmAffiche As New frmDetailBLClient

                    frmAffiche.ShowDialog(MyBase.IdBon, slBaseGrid.defs.AutoPrintMode.Auto)
                End Using

            Case TypeBon.BC
                Using frmAffiche As New frmDetailBCClient
                    frmAffiche.ShowDialog(MyBase.IdBon, slBaseGrid.defs.AutoPrintMode.Auto)
                End Using
        End Select
    End Sub

End Class
