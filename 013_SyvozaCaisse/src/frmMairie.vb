' Dialog that creates a client record from a name, address and contact typed by the user.
' Validation, reached through the OK button or F8, checks the required fields, rejects a name
' already in use, then inserts a FournMag row and its linked Client in one submission and exposes
' the new id through IdMairie. Enter steps through the address fields, and leaving the postal code
' fills in the city.
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun

Public Class frmMairie

    ' Id du fournisseur dans FournMag
    Dim _idMairie As Integer = -1

    Private Sub ValidateForm()

        ' --- Champs obligatoires, qu'ils soient visibles ou non
        Dim obligatoires As New List(Of Control)(
             {tbNom, tbAdresse, tbCodePostal, tbContactMairie, tbTelOne, _
              tbVille})

        For Each c As Control In obligatoires
            If c.Text.Trim.Length = 0 Then
                SyvozaMessage.Show(My.Resources.ErrorTousLesChampsSontObligatoires, My.Resources.TitleErreurDeSaisie)
                c.Select()

                ' None keeps the dialog open so the user can fill in the field.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Next

        ' --- Vérifier que le fournisseur/client n'existe pas déjà
        Using db As New slCaisse.dcCaisseDataContext(gDBConfigMgr.cxString)
            ' Matches the untrimmed name exactly, and the first existing row with that
            ' raison_sociale stops the insert.
            Dim existe As slCaisse.ECaisse.FournMag = db.FournMags.FirstOrDefault( _
                Function(f) f.raison_sociale = Me.tbNom.Text)
            If existe IsNot Nothing Then
                SyvozaMessage.Show(My.Resources.CetteÉtablissementExisteDéjàVousPouvezLeSélectionnerDansLaListe, My.Resources.TitleErreurDeSaisie)
                Exit Sub
            End If

            ' --- Insérer le nouveau fournisseur / client dans la BDD
            Dim newFourn As New slCaisse.ECaisse.FournMag() With {
                .raison_sociale = tbNom.Text,
                .type = CInt(slBase.DestType.Client),
                .adresse = Me.tbAdresse.Text,
                .adresse2 = Me.tbAdresse2.Text,
                .code_postal = Me.tbCodePostal.Text,
                .ville = Me.tbVille.Text,
                .telephone1 = Me.tbTelOne.Text,
                .responsable = Me.tbContactMairie.Text,
                .type_arrondi = 0,
                .formule_arrondi = 0,
                .unite_arrondi = 0,
                .marge = 0,
                .remise = 0,
                .taxe_parafiscale = 0,
                .codeRevente = 0,
                .pEscompte = 0,
                .typeTVA = 0,
                .transportMontant = 0,
                .transportPTotal = 0,
                .transportMontantPiece = 0,
                .transportTVA = 0,
                .tauxChange = 0.0D,
                .idMentionFacture = 0
            }
            db.FournMags.InsertOnSubmit(newFourn)
            ' Créer aussi le client associé
            Dim monCli As New Client() With {.FournMag = newFourn}
            db.Clients.InsertOnSubmit(monCli)

            ' One submission writes both rows, and newFourn.id is read only after it.
            db.SubmitChanges()

            Me.IdMairie = newFourn.id
        End Using

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Public Property IdMairie As Integer
        Get
            Return Me._idMairie
        End Get
        Private Set(value As Integer)
            Me._idMairie = value
        End Set
    End Property

    Private Sub frmMairie_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Return pour changer le focus si on est dans le formulaire
        If e.KeyChar = vbCr Then
            ' Only controls whose tab order lies between the address field and the first phone
            ' field turn Enter into Tab; elsewhere Enter keeps its usual effect.
            If Me.ActiveControl.TabIndex >= tbAdresse.TabIndex AndAlso _
               Me.ActiveControl.TabIndex <= tbTelOne.TabIndex Then
                System.Windows.Forms.SendKeys.Send(vbTab)
                e.Handled = True
            End If
        End If
    End Sub
    Private Sub frmMairie_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            ' Moving the focus first makes the field being edited lose it, so that field's
            ' Validated handler, such as the city lookup, runs before the check.
            Me.ActiveControl = Me.btOK
            Me.ValidateForm()
            e.Handled = True
        End If
    End Sub
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Me.ValidateForm()
    End Sub

    Private Sub tbCodePostal_Validated(sender As Object, e As EventArgs) Handles tbCodePostal.Validated
        ' Runs each time the postal code is validated and replaces whatever city was typed.
        Me.tbVille.Text = Utils.GetCity(tbCodePostal.Text)
    End Sub

End Class
