' Lets the user pick a retrocession type for a client or prospect recipient and, for the margin
' type, enter a margin. ModeUtilisation should be set before InitializeControl, which builds the
' combo list for that mode. Each change of selection runs ChangeTypeRetro, which shows the margin
' field only for MargeDuClient, and then raises TypeRetroChanged.
Imports Syvoza.slAzureInterface
Imports Syvoza.slConnect
Imports Syvoza.slConnect.slc_Enums
Imports Syvoza.slTools
Imports Syvoza.slBase

Public Class ucModeRetrocession

    Public Enum ModeUtilisationRetro
        None = 0
        Configuration = 1
        SaisieBon = 2
        ' Names used by the store and client files (Admin, dtCateg) for the configuration mode.
        Modification = Configuration
        TypeDestComp = Configuration
    End Enum

    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr

    Private _ModeUtilisation As ModeUtilisationRetro

    <ComponentModel.Browsable(True), ComponentModel.Category("Syvoza"), ComponentModel.Description("Mode de présentation de la liste des modes disponibles")> _
    Public Property ModeUtilisation() As ModeUtilisationRetro
        Get
            Return _ModeUtilisation
        End Get
        Set(ByVal value As ModeUtilisationRetro)
            _ModeUtilisation = value
            ' Configuration mode shrinks the control to the combo's height and hides the margin,
            ' so only the combo shows. Other modes use a fixed height of 50, which leaves room for
            ' the margin row.
            If _ModeUtilisation = ModeUtilisationRetro.Configuration Then
                Me.Height = cbTypeRetro.Height
                lblMarge.Visible = False
                tbMarge.Visible = False
            Else
                Me.Height = 50
                lblMarge.Visible = True
                tbMarge.Visible = True
            End If
        End Set
    End Property

    Public Event TypeRetroChanged As EventHandler(Of EventArgs)

    <ComponentModel.Browsable(True), ComponentModel.Category("Syvoza"), ComponentModel.Description("Type de rétrocession sélectionné")> _
    Public Property SelectedTypeRetro() As TypeRetro
        Get
            ' With an empty list the getter falls through without a Return, so it yields the zero
            ' value of TypeRetro.
            If (Me.cbTypeRetro.Items.Count > 0) Then
                Return CType(Me.cbTypeRetro.SelectedValue, slBase.TypeRetro)
            End If
        End Get
        Set(ByVal value As TypeRetro)
            If (Me.cbTypeRetro.Items.Count > 0) Then
                ' The list items use integer IDs as ValueMember, so the enum is converted to
                ' Integer for the match.
                Me.cbTypeRetro.SelectedValue = CType(value, Integer)
            End If
        End Set
    End Property

    Public Sub InitializeControl(ByVal type As DestType)
        tr.TraceFunctionEntry(False)

        ' Only Client and Prospect are accepted; any other recipient type throws before the list
        ' is built.
        If (type <> DestType.Client) AndAlso (type <> DestType.Prospect) Then
            Throw New cTools.SyvozaException("Type de destinataire non supporté par ce controle: " & type)
        End If

        tr.TraceVar("ModeUtilisation", ModeUtilisation, TraceLevel.Verbose)

        Dim typeRetroList As New List(Of ListItem)

        ' Configuration offers no margin type. SaisieBon adds MargeDuClient and, when resale
        ' prices are allowed, PrixReventeClient. PaDuDestinataire appears only for a Client. The
        ' five numbered prices map to consecutive values, e.g. i = 3 gives PrixDeRevente1 + 2.
        Select Case (ModeUtilisation)
            Case ModeUtilisationRetro.Configuration
                With typeRetroList
                    .Add(New ListItem(My.Resources.TxtClassiquePADeLExpediteur, TypeRetro.PaDeLExpediteur))
                    If (type = DestType.Client) Then
                        .Add(New ListItem(My.Resources.TxtSansModifDuPAMDuDestinataire, TypeRetro.PaDuDestinataire))
                    End If
                    If (gGlobalOptions.CanUsePR) Then
                        For i As Integer = 1 To 5
                            .Add(New ListItem(String.Format(My.Resources.FormatingPrixDeRevente01, i, gPrixReventeMgr(i)(True)), TypeRetro.PrixDeRevente1 + i - 1))
                        Next
                    End If
                End With
                With cbTypeRetro
                    .DisplayMember = "Value"
                    .ValueMember = "ID"
                    .DataSource = typeRetroList
                End With
            Case ModeUtilisationRetro.SaisieBon
                With typeRetroList
                    .Add(New ListItem(My.Resources.TxtClassiquePADeLExpediteur, TypeRetro.PaDeLExpediteur))
                    .Add(New ListItem(My.Resources.TxtAvecMargeSurLePADeLExpediteur, TypeRetro.MargeDuClient))
                    If (type = DestType.Client) Then
                        .Add(New ListItem(My.Resources.TxtSansModifDuPAMDuDestinataire, TypeRetro.PaDuDestinataire))
                    End If
                    If (Utils.CanUsePR) Then
                        .Add(New ListItem(My.Resources.PrixDeReventeConfigurePourLeDestinataire, TypeRetro.PrixReventeClient))
                        For i As Integer = 1 To 5
                            .Add(New ListItem(String.Format(My.Resources.FormatingPrixDeRevente01, i, gPrixReventeMgr(i)(True)), TypeRetro.PrixDeRevente1 + i - 1))
                        Next
                    End If
                End With
                With cbTypeRetro
                    .DisplayMember = "Value"
                    .ValueMember = "ID"
                    .DataSource = typeRetroList
                    ' The default selection is PrixReventeClient when resale prices are allowed,
                    ' otherwise PaDeLExpediteur. Setting SelectedValue raises SelectedIndexChanged
                    ' when the index changes, which refreshes the margin field.
                    If Utils.CanUsePR Then
                        .SelectedValue = CInt(TypeRetro.PrixReventeClient)
                    Else
                        .SelectedValue = CInt(TypeRetro.PaDeLExpediteur)
                    End If
                End With
            Case ModeUtilisationRetro.None
                tr.TraceFunctionExit()
                Exit Sub
        End Select
        tr.TraceFunctionExit()
    End Sub

    Public Function GetMarge() As Double
        ' An empty margin box holds DBNull, which is read here as a margin of 0.
        If (tbMarge.Value Is System.DBNull.Value) Then
            Return 0
        End If

        Return CType(tbMarge.Value, Double)
    End Function

    Public Sub SetMarge(ByVal value As Double)
        tbMarge.Value = value
    End Sub

    Public ReadOnly Property IsMargeVisible() As Boolean
        Get
            Return lblMarge.Visible
        End Get
    End Property

    Private Sub ChangeTypeRetro()
        ' SelectedValue is Nothing when no item is selected, for example before the list is bound.
        If cbTypeRetro.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Dim SelectedRetro As TypeRetro = CType(cbTypeRetro.SelectedValue, TypeRetro)
        If SelectedRetro = TypeRetro.MargeDuClient Then
            lblMarge.Visible = True
            tbMarge.Visible = True
            ' Focus moves to the margin so it can be typed at once.
            tbMarge.Select()
        Else
            lblMarge.Visible = False
            tbMarge.Visible = False
        End If
    End Sub

    Private Sub cbTypeRetro_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTypeRetro.SelectedIndexChanged
        ChangeTypeRetro()
        ' ChangeTypeRetro runs first, so listeners see the margin visibility already updated. The
        ' combo, not this control, is passed as sender.
        RaiseEvent TypeRetroChanged(sender, e)
    End Sub
End Class
