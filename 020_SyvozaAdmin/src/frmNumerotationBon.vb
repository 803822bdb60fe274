' Shows the last delivery-note and return-note numbers for each supplier or store in a grid, lets
' the user edit them, and saves them back. On load, the grid is filled from a join of NumBons with
' FournMags, with the source id and raw type kept in hidden columns. ValidateEdit checks each edit
' and may query issued documents through GetMaxNum. SaveData runs from the OK button or F8, writes
' every row and closes the dialog.
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun

Public Class frmNumerotationBon
    Inherits Syvoza.slBase.frmBaseDlg

    Private Sub frmNumerotationBon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        slCommun.Utils.SetGridVisualStyle(fgNumBons)
        ' These hidden columns still matter: SaveData and ValidateEdit read them as the key of
        ' each row.
        fgNumBons.Cols(3).Visible = False
        fgNumBons.Cols(4).Visible = False

        Using DcAdmin As New dcAdminDataContext(gDBConfigMgr.cxString)
            Dim rows = From n In DcAdmin.NumBons _
                       Join p In DcAdmin.FournMags On n.idSrc Equals p.id _
                       Where n.type = CInt(TypeNumerotationBon.DernierBLLivraison) _
                            Or n.type = CInt(TypeNumerotationBon.DernierBRLivraison) _
                            Or n.type = CInt(TypeNumerotationBon.DernierBRVente) _
                       Order By p.raison_sociale, n.type _
                       Select New With {n.numero, n.type, p.raison_sociale, n.idSrc}

            For Each rowsrc In rows
                Dim rowdest = fgNumBons.Rows.Add
                rowdest(0) = rowsrc.raison_sociale
                ' Column 1 shows the enum value for display, while column 4 keeps the raw integer
                ' that SaveData converts to a byte.
                rowdest(1) = CType(rowsrc.type, TypeNumerotationBon)
                rowdest(2) = rowsrc.numero
                rowdest(3) = rowsrc.idSrc
                rowdest(4) = rowsrc.type
            Next
            fgNumBons.AutoSizeCols()
        End Using
    End Sub

    Private Sub SaveData()
        Using dcAdmin As New dcAdminDataContext(gDBConfigMgr.cxString)
            ' The loop starts at 1 to skip the grid's fixed header row. Every row is written,
            ' including rows that were not edited.
            For lig = 1 To fgNumBons.Rows.Count - 1
                dcAdmin.SetNumBon(CByte(fgNumBons(lig, 4)), CInt(fgNumBons(lig, 3)), 0, CInt(fgNumBons(lig, 2)))
            Next
        End Using
        ' Setting DialogResult closes the modal dialog with OK, and only after all rows were
        ' written.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        SaveData()
    End Sub

    Private Sub frmNumerotationBon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 AndAlso btOK.Enabled AndAlso btOK.Visible Then
            ' Focus moves to OK first, the same as it would on a click, before saving.
            ActiveControl = Me.btOK
            SaveData()
        End If
    End Sub

    Private Sub fgNumBons_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgNumBons.ValidateEdit
        ' This checks the value already stored in the cell, not the text in the editor.
        If fgNumBons(e.Row, e.Col) Is Nothing Then
            ' Le numéro doit être renseigné
            SyvozaMessage.Show("Tous les numéros doivent être entrés", "Erreur de saisie")
            e.Cancel = True
            Exit Sub
        End If
        Dim newVal As String = fgNumBons.Editor.Text
        If Not cTools.IsInteger(newVal) Then
            ' Le numéro doit être un entier
            SyvozaMessage.Show("Vous devez entrer des chiffres", "Erreur de saisie")
            e.Cancel = True
            Exit Sub
        End If
        ' Le numéro de bon doit être supérieur ou égal à la valeur précédente
        If CInt(fgNumBons(e.Row, e.Col)) > CInt(newVal) AndAlso GetMaxNum(CInt(fgNumBons(e.Row, 3)), CType(CInt(fgNumBons(e.Row, 4)), TypeNumerotationBon)) > CInt(newVal) Then
            SyvozaMessage.Show("Vous devez entrer une valeur supérieure ou égale à l'ancienne", "Erreur de saisie")
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Function GetMaxNum(ByVal idMag As Integer, ByVal typeBon As TypeNumerotationBon) As Integer
        Try
            Dim rows As List(Of String)

            Using DcAdmin As New dcAdminDataContext(gDBConfigMgr.cxString)
                Select Case typeBon
                    Case TypeNumerotationBon.DernierBLLivraison
                        ' Each case collects the numbers of existing documents for this store:
                        ' supplier orders, return notes, or credit notes linked to returns.
                        rows = (From c In DcAdmin.Commandes _
                        Join f In DcAdmin.FournMags On c.idFourn Equals f.id _
                        Where c.idMag = idMag And f.type = CInt(slBase.TypeFournMag.Fournisseur) _
                        Select c.numero).ToList

                    Case TypeNumerotationBon.DernierBRLivraison
                        rows = (From l In DcAdmin.LivraisonRetours _
                                Where l.idMag = idMag And l.type = CInt(TypeBonLivraison.Retour) _
                                ).Select(Function(l) l.numero).ToList

                    Case TypeNumerotationBon.DernierBRVente
                        rows = (From f In DcAdmin.FactureAvoirs _
                                Join l In DcAdmin.LivraisonRetours On f.id Equals l.idFact _
                                Where l.idMag = idMag And f.type = CInt(TypeFact.Avoir) _
                                Select f.numero).ToList

                    ' This exception is also caught below, and lowering is then refused.
                    Case Else
                        Throw New cTools.SyvozaException("Type de numérotation de bon non supporté: " & typeBon)
                End Select

                ' Numbers are strings; non-numeric ones are skipped. If none remain, the function
                ' returns 0, so any value is accepted.
                Return rows.Where(Function(f) cTools.IsInteger(f)).Select(Function(f) CInt(f)).DefaultIfEmpty(0).Max()
            End Using
        Catch ex As Exception
            ' Any failure returns Integer.MaxValue, including an unsupported type. Because of
            ' this, ValidateEdit refuses every lowering for that row.
            Return Integer.MaxValue
        End Try
    End Function
End Class
