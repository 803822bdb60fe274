' Manages carriers and their tariff grids through the shared gTransportManager. The carrier combo
' box drives the grid combo box: each change of carrier reloads the grids for the new selection.
' Add, rename and delete actions call the manager, turn its error codes into French messages, and
' then refresh only the lists they affect. Adding a grid creates it before opening the tariff
' editor, and deletes it again if the editor is cancelled.
Imports Syvoza.slTools

Public Class frmTransporteurs

#Region "Form"
    Private Sub frmTransporteurs_Load(sender As Object, e As EventArgs) _
    Handles Me.Load
        RefreshData()
        SetIcon(My.Resources.Transport_16)
    End Sub

    ''' <summary>
    ''' Returns the "key" member bound in RefreshTransporteurData, implicitly converted to Integer.
    ''' </summary>
    Private ReadOnly Property SelectedTransport As Integer
        Get
            Return cbTransporteur.SelectedValue
        End Get
    End Property

#End Region

#Region "User Interface"
    Private Sub RefreshData()
        ' Carriers are loaded first so that SelectedTransport reflects the new list before its
        ' grids are fetched.
        RefreshTransporteurData()
        RefreshGridData()
    End Sub

    'List of transporteurs
    Private Sub RefreshTransporteurData()
        If gTransportManager.IsEmpty Then
            cbTransporteur.DataSource = Nothing
        Else
            ' The members are set before DataSource so the binding uses the key/value pairs.
            ' ToList materializes the sequence because a ComboBox DataSource must be a list.
            cbTransporteur.DisplayMember = "value"
            cbTransporteur.ValueMember = "key"
            cbTransporteur.DataSource = _
                gTransportManager.GetTransporteurList().ToList()
        End If
        ' These buttons need an existing carrier. btTrAdd is never disabled, so the first carrier
        ' can still be created.
        btGrAdd.Enabled = Not gTransportManager.IsEmpty
        btGrChange.Enabled = Not gTransportManager.IsEmpty
        btGrDelete.Enabled = Not gTransportManager.IsEmpty
        btTrChange.Enabled = Not gTransportManager.IsEmpty
        btTrDelete.Enabled = Not gTransportManager.IsEmpty
    End Sub

    'List of tarif grids for selected transporteur
    Private Sub RefreshGridData()
        If gTransportManager.IsEmpty Then
            cbGrille.DataSource = Nothing
        Else
            cbGrille.DisplayMember = "nom"
            cbGrille.ValueMember = "id"
            cbGrille.DataSource = _
                gTransportManager.GetTarifsTransporteur(SelectedTransport)
        End If
    End Sub
#End Region

#Region "teransporteur management"
    Private Sub btTrAdd_Click(sender As Object, e As EventArgs) _
    Handles btTrAdd.Click
        ' GetInput returns Nothing on cancel, which ends the action with no change.
        Dim nom As String = cTools.GetInput("Nom du transporteur", 50)
        If nom Is Nothing Then Exit Sub
        ' A carrier is created together with its first grid. Both names are asked for before the
        ' manager call, so cancelling either prompt creates nothing.
        Dim grille As String = cTools.GetInput("Nom de la grille de tarif", 50)
        If grille Is Nothing Then Exit Sub
        ' Only a duplicate name is reported. Any other result reloads both lists.
        If gTransportManager.AddTransporteur(nom, grille) = _
        Transport.TransportError.DuplicateTransporteur Then
            SyvozaMessage.Show("Ce transporteur existe déjà", "Transporteur")
        Else
            RefreshData()
        End If
    End Sub

    Private Sub btTrChange_Click(sender As Object, e As EventArgs) _
    Handles btTrChange.Click
        Dim nom As String = cTools.GetInput("Nom du transporteur", 50, _
                                            cbTransporteur.Text)
        ' Thanks to AndAlso, a cancelled prompt skips the rename and falls into Else, which still
        ' reloads the carrier list. Grids are left alone because a rename does not change them.
        If nom IsNot Nothing AndAlso _
        gTransportManager.RenameTransporteur(SelectedTransport, nom) = _
        Transport.TransportError.DuplicateTransporteur Then
            SyvozaMessage.Show("Ce transporteur existe déjà", "Transporteur")
        Else
            RefreshTransporteurData()
        End If
    End Sub

    Private Sub btTrDelete_Click(sender As Object, e As EventArgs) _
    Handles btTrDelete.Click
        If SyvozaMessage.Show("Confirmez-vous l'effacement du transporteur " & _
                              cbTransporteur.Text & _
                              " et toutes les grilles associés ?", _
                              "Transporteur", _
                              SyvozaMessageBoxButtons.YesNo, _
                              MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Deletion is refused while customers use the carrier. Otherwise both lists are
            ' reloaded, since the carrier's grids go with it.
            If gTransportManager.DeleteTransporteur(SelectedTransport) = _
            Transport.TransportError.CannotDeleteTransporteur Then
                SyvozaMessage.Show("Des clients utilisent ce transporteur.", _
                                   "Il ne peut pas être effacé", _
                                   "Transporteur")
            Else
                RefreshData()
            End If
        End If
    End Sub
#End Region

#Region "Grilles de tarif"
    Private Sub btGrAdd_Click(sender As Object, e As EventArgs) _
    Handles btGrAdd.Click
        Dim nom As String = cTools.GetInput("Nom de la grille de tarif", 50)
        If nom Is Nothing Then Exit Sub
        ' A negative id means this carrier already has a grid with that name.
        Dim newid As Integer = gTransportManager.AddTarif(nom, SelectedTransport)
        If newid < 0 Then
            SyvozaMessage.Show("Une grille de tarif de même nom existe déjà " & _
                               "pour ce transporteur", "Transporteur")
            Exit Sub
        End If
        Using f As New frmTarifTransport
            ' The grid already exists while it is being edited. Cancel removes it again, calling
            ' DeleteTarif with True, whereas the user-requested deletion below passes False.
            If f.ShowDialog(newid) = DialogResult.Cancel Then
                gTransportManager.DeleteTarif(newid, True)
                Exit Sub
            End If
        End Using
        ' Reached on any editor result other than Cancel.
        RefreshGridData()
    End Sub

    Private Sub btGrChange_Click(sender As Object, e As EventArgs) _
    Handles btGrChange.Click
        Using f As New frmTarifTransport
            ' The id comes from the "id" member bound in RefreshGridData.
            Dim gid As Integer = cbGrille.SelectedValue
            If f.ShowDialog(gid) = DialogResult.OK Then
                RefreshGridData()
            End If
        End Using
    End Sub

    Private Sub btGrDelete_Click(sender As Object, e As EventArgs) _
    Handles btGrDelete.Click
        If SyvozaMessage.Show("Confirmez-vous l'effacement de la grille " & _
                              cbGrille.Text & " ?", _
                              "Transporteur", _
                              SyvozaMessageBoxButtons.YesNo, _
                              MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim ret As Transport.TransportError = _
                gTransportManager.DeleteTarif(cbGrille.SelectedValue, False)
            ' The two named errors get specific messages. Any other error returns silently, so
            ' only NoError reaches the refresh.
            Select Case ret
                Case Transport.TransportError.CannotDeleteGrille
                    SyvozaMessage.Show("Des clients utilisent cette grille de " & _
                                       "tarif.", "Elle ne peut pas être effacé", _
                                       "Transporteur")
                    Exit Sub
                Case Transport.TransportError.LastGrilleTransporteur
                    SyvozaMessage.Show("Cette grille de tarif est la seul " & _
                                       "existant pour ce transporteur, elle " & _
                                       "ne peut être effacée.", "Transporteur")
                    Exit Sub
                Case Is <> Transport.TransportError.NoError
                    Exit Sub
            End Select
            RefreshGridData()
        End If
    End Sub
#End Region

    Private Sub cbTransporteur_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles cbTransporteur.SelectedIndexChanged
        ' Keeps the grid list in step with the chosen carrier.
        RefreshGridData()
    End Sub
End Class
