' Manages client records in a modal dialog. It loads the client rows of one destination type into
' DSClient/dvClient, lists them in a searchable list, and edits the selected row through bound
' controls spread over several tabs. Several user controls are kept in step with hidden bound lbl*
' controls by paired handlers: each pair shares a _changing flag that blocks the echo event, and
' each write-back commits the current row with EndCurrentEdit. Saving runs through
' ValidateChanges, which updates the data set first and then writes the Client columns of each
' added or changed row with its own SQL command. The form can also add countries and agents,
' print, and export the list to CSV.
Imports Syvoza.slBase
Imports Syvoza.slCommun.defs
Imports System.Text
Imports System.IO
Imports Syvoza.slTools
Imports C1.Data
Public Class FrmClient
    Inherits frmBaseDlg

    'utilisés pour éviter les evt de changement chez les controles qui sont utilisés en bind 
    Private _changingRetro As Boolean = True
    Private _changingModeRegl As Boolean = True
    ''' <summary>
    ''' Transport sync is enabled only when transporters are in use: ShowDialog and AddClient clear
    ''' this flag only under UseTransporteur, so otherwise the transport handlers stay inert.
    ''' </summary>
    Private _changingTransport As Boolean = True
    Private _changingMention As Boolean = True
    Private _changingTypeMandat As Boolean = True
    Private _changingTva As Boolean = True

#Region "Affichage du dialogue"
    ''' <summary>
    ''' Shadows hides rather than overrides the base method, so this setup runs only when ShowDialog
    ''' is called through a FrmClient reference.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult

        Me.SetIcon(My.Resources.client_base_16)
        Me.ucMentionFacture1.InitData()
        Me.UcClientModeRegl1.InitData()
        If gGlobalOptions.UseTransporteur Then Me.UcTransporteur1.InitData()

        ' Starts the mention control at 0, the same value the mention handler uses for a DBNull
        ' column.
        ucMentionFacture1.idMentionFacture = 0
        UcModeRetrocession1.InitializeControl(DestType.TypeDestComp)

        ' Fill raises DSClient_BeforeFill, which restricts the load to rows of type TypeDestComp.
        Me.DSClient.Fill()
        ' BeginUpdate/EndUpdate wrap the member and source assignments so the list redraws once.
        Me.lstClient.BeginUpdate()
        lstClient.ValueMember = "id"
        lstClient.DisplayMember = "raison_sociale"
        lstClient.DataSource = Me.dvClient
        Me.lstClient.EndUpdate()
        Me.lstClient.BringToFront()
        ' With no rows, the _changing flags stay True, so events from the bound controls are
        ' ignored until AddClient creates a first row and clears them.
        If dvClient.Count = 0 Then
            btRename.Enabled = False
            dTabClient.Enabled = False
        Else
            _changingRetro = False
            _changingModeRegl = False
            _changingMention = False
            If gGlobalOptions.UseTransporteur Then _changingTransport = False
            _changingTva = False
            _changingTypeMandat = False
        End If
        ' Exactly one of the transporter control and the plain transport group box is shown.
        UcTransporteur1.Visible = gGlobalOptions.UseTransporteur
        gbTransport.Visible = Not gGlobalOptions.UseTransporteur
        ' With automatic numbering, the number is filled by AddClient and cannot be typed.
        tbNumCli.Enabled = Not gGlobalOptions.AutoNumClient

        slCommun.Utils.SetTabVisualStyle(dTabClient)

        Return MyBase.ShowDialog()
    End Function
#End Region

#Region "Commun"
    Private Sub ValidateChanges()
        ' Pushes pending edits from the bound controls into the current row before RowState is
        ' read; without this, the last edit would be neither saved nor counted.
        Me.BindingContext(dvClient).EndCurrentEdit()
        ' CTClient joins FournMag and Client, and the data set writes back FournMag only: the rows
        ' added or changed are kept here so that their Client columns are written after it.
        Dim filter As String = Me.dvClient.RowFilter
        Me.dvClient.RowFilter = ""
        Dim changed As New List(Of C1.Data.C1DataRow)
        For i As Integer = 0 To Me.dvClient.Count - 1
            Dim row As C1.Data.C1DataRow = Me.dvClient.Item(i)
            If row.RowState = DataRowStateEnum.Added OrElse row.RowState = DataRowStateEnum.Modified Then changed.Add(row)
        Next
        Me.dvClient.RowFilter = filter
        Try
            ' Client columns are written only after the data set update succeeds, so a failed
            ' update leaves the Client table untouched.
            Me.DSClient.Update()
        Catch c1dCex As C1.Data.OperationFailureException
            SyvozaMessage.Show(My.Resources.ErrorImpossibleDeMettreAJour, My.Resources.TxtUnDesNomsDeClientCorrespondProbablementAUnNomDeMagasin, My.Resources.TxtRenommezCeClient, My.Resources.TitleGestionDesClients, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
            ' DialogResult None keeps the dialog open so the user can rename the conflicting
            ' client and save again.
            Me.DialogResult = DialogResult.None
            Return
        End Try
        ' A new row has its FournMag id only now.
        For Each row As C1.Data.C1DataRow In changed
            SaveClientColumns(row)
        Next
        ' Closes the modal dialog, whether the save came from btOK or from F8.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Shared ReadOnly ClientColumns() As String = {"idPays", "idAgent", "devise", "modeRegl", "encours", "livrAdresse", "livrAdresse2", "livrCodePostal", "livrVille", "livrPays", "numClient", "priorite", "idZone", "dateMandat", "typeMandat"}

    ''' <summary>
    ''' Writes the Client columns of one CTClient row into its Client row, made if it is missing.
    ''' </summary>
    Private Sub SaveClientColumns(ByVal row As C1.Data.C1DataRow)
        ' typeMandat is NOT NULL: a client read without a Client row has none yet.
        Dim sql As String = String.Format("IF EXISTS (SELECT 1 FROM Client WHERE idFournMag = @id) UPDATE Client SET {0} WHERE idFournMag = @id " &
                                          "ELSE INSERT INTO Client (idFournMag, {1}) VALUES (@id, {2})",
                                          String.Join(", ", ClientColumns.Select(Function(c) c & " = " & If(c = "typeMandat", "ISNULL(@typeMandat, 0)", "@" & c))),
                                          String.Join(", ", ClientColumns),
                                          String.Join(", ", ClientColumns.Select(Function(c) If(c = "typeMandat", "ISNULL(@typeMandat, 0)", "@" & c))))
        ' Runs on the shared gTxMgr.cx connection. As an example of the generated text, idPays
        ' gives "idPays = @idPays" in the UPDATE part, and typeMandat gives "typeMandat =
        ' ISNULL(@typeMandat, 0)" in both parts.
        Using cmd As New SqlClient.SqlCommand(sql, slConnect.defs.gTxMgr.cx)
            ' @id is the row's id, which the preceding DSClient.Update has already given to new
            ' rows.
            cmd.Parameters.AddWithValue("@id", row.Item("id"))
            For Each c As String In ClientColumns
                ' Values come straight from the row, so a DBNull column is sent as SQL NULL; only
                ' typeMandat is then replaced by 0.
                cmd.Parameters.AddWithValue("@" & c, row.Item(c))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub AddClient()
        ' Asks for a name of up to 32 characters checked against dvClient; a Nothing result means
        ' no row is added.
        Dim nc As String = slCommun.Utils.GetInputCheck(My.Resources.TxtNomDuClient, 32, dvClient)
        If nc IsNot Nothing Then
            ' The defaults below give a new client zero amounts, national VAT, no retrocession, an
            ' RCUR mandate dated today and an exchange rate of 1.
            Dim nr As C1.Data.C1DataRow = Me.dvClient.AddNew
            nr.BeginEdit()
            nr.Item("raison_sociale") = nc
            nr.Item("type") = DestType.TypeDestComp
            nr.Item("marge") = 0
            nr.Item("remise") = 0
            nr.Item("encours") = 0
            nr.Item("pEscompte") = 0
            nr.Item("typeTVA") = TypeTVA.National
            nr.Item("transportMontant") = 0
            nr.Item("transportMontantPiece") = 0
            nr.Item("transportPTotal") = 0
            nr.Item("codeRevente") = TypeRetro.None
            ' Stored as the string that UcClientModeRegl1 reads and writes through its ModeRegl
            ' property.
            nr.Item("modeRegl") = "1|0|1"
            nr.Item("taxe_parafiscale") = 0
            ' The base VAT is scaled by 100, so a base of 0.2 gives 20 here.
            nr.Item("transportTVA") = gTVAMgr.GetBaseTVA * 100
            nr.Item("tauxChange") = 1
            nr.Item("typeMandat") = TypeMandatPrelevement.RCUR
            nr.Item("dateMandat") = Now.Date
            If gGlobalOptions.AutoNumClient Then
                ' The number is zero-padded to six digits, so 42 becomes "000042".
                nr.Item("numClient") = slCommun.Utils.CalculateNumBon(TypeNumerotationBon.TypeNumerotationClient, 0).ToString("000000")
            End If
            nr.EndEdit()
            ' Refresh makes the list show the new row before it is selected by id below.
            Me.dvClient.Refresh()

            ' Needed because the dialog may have opened with no rows, in which case ShowDialog
            ' left every flag set.
            _changingRetro = False
            _changingModeRegl = False
            _changingMention = False
            If gGlobalOptions.UseTransporteur Then _changingTransport = False
            _changingTva = False
            _changingTypeMandat = False

            Me.lstClient.SelectedValue = nr.Item("id")
            btRename.Enabled = True
            Me.dTabClient.Enabled = True
        End If
    End Sub

    Private Sub RenameClient()
        ' The current list text is passed to the prompt as its starting value.
        Dim nc As String = slCommun.Utils.GetInputCheck(My.Resources.TxtRenommageClient, 32, dvClient, Me.lstClient.Text)
        If nc IsNot Nothing Then
            ' The list is bound to dvClient, so its SelectedIndex is also the row's index in the
            ' filtered view.
            Dim nr As C1.Data.C1DataRow = Me.dvClient.Item(Me.lstClient.SelectedIndex)
            nr.Item("raison_sociale") = nc
            Me.dvClient.Refresh()
            ' Selecting by id again keeps the renamed client selected after the view refresh.
            Me.lstClient.SelectedValue = nr.Item("id")
        End If
    End Sub

    Private Sub FilterClientList()
        If Me.tbClientFilter.Text.Length = 0 Then
            Me.dvClient.RowFilter = ""
        Else
            ' Matches names that begin with the typed text; an empty box removes the filter.
            Me.dvClient.RowFilter = slTools.cTools.PrepareDataviewLikeSearch("raison_sociale", cTools.SearchMode.Begin, Me.tbClientFilter.Text)
        End If

        ' Rename and the tabs are enabled only while the filtered list still shows at least one
        ' client.
        If Me.lstClient.Items.Count > 0 Then
            btRename.Enabled = True
            Me.dTabClient.Enabled = True
        Else
            btRename.Enabled = False
            Me.dTabClient.Enabled = False
        End If
    End Sub

#Region "Changement des controles en bind"
    Private Sub lblTypeRetro_ValueChanged(sender As System.Object, e As System.EventArgs) Handles lblTypeRetro.ValueChanged
        ' When the bound label changes because another row is selected, its value is copied into
        ' the user control; the flag stops the control's change event from writing it back.
        If _changingRetro Then Return
        ' A DBNull type leaves the control on its previous selection.
        If lblTypeRetro.Value Is DBNull.Value Then Return
        _changingRetro = True
        UcModeRetrocession1.SelectedTypeRetro = lblTypeRetro.Value
        _changingRetro = False
    End Sub

    Private Sub UcModeRetrocession1_TypeRetroChanged(sender As System.Object, e As System.EventArgs) Handles UcModeRetrocession1.TypeRetroChanged
        If _changingRetro Then Return
        _changingRetro = True
        lblTypeRetro.Value = CInt(UcModeRetrocession1.SelectedTypeRetro)
        ' Commits the value to the row at once, so HasChanges and ValidateChanges see it.
        Me.BindingContext(dvClient).EndCurrentEdit()
        _changingRetro = False
    End Sub

    Private Sub lblModeRegl_ValueChanged(sender As System.Object, e As System.EventArgs) Handles lblModeRegl.ValueChanged
        If _changingModeRegl Then Return
        _changingModeRegl = True
        ' A null payment mode clears the control with an empty string.
        If lblModeRegl.Value Is DBNull.Value Then
            UcClientModeRegl1.ModeRegl = ""
        Else
            UcClientModeRegl1.ModeRegl = lblModeRegl.Value
        End If
        _changingModeRegl = False
    End Sub

    Private Sub UcClientModeRegl1_ModeReglChanged(sender As System.Object, e As System.EventArgs) Handles UcClientModeRegl1.ModeReglChanged
        If _changingModeRegl Then Return
        _changingModeRegl = True
        lblModeRegl.Value = UcClientModeRegl1.ModeRegl
        Me.BindingContext(dvClient).EndCurrentEdit()
        _changingModeRegl = False
    End Sub

    Private Sub lblIdZoneTransport_ValueChanged(sender As Object, e As EventArgs) Handles lblIdZoneTransport.ValueChanged
        If _changingTransport Then Return
        _changingTransport = True
        If lblIdZoneTransport.Value Is DBNull.Value Then
            ' A null zone clears the transporter selection with Nothing.
            UcTransporteur1.idZone = Nothing
        Else
            UcTransporteur1.idZone = CInt(lblIdZoneTransport.Value)
        End If
        _changingTransport = False
    End Sub

    Private Sub UcTransporteur1_TransportChanged(sender As Object, e As EventArgs) Handles UcTransporteur1.TransportChanged
        If _changingTransport Then Return
        _changingTransport = True
        lblIdZoneTransport.Value = UcTransporteur1.idZone
        Me.BindingContext(dvClient).EndCurrentEdit()
        _changingTransport = False
    End Sub

    Private Sub lblMentionFacture_ValueChanged(sender As System.Object, e As System.EventArgs) Handles lblMentionFacture.ValueChanged
        If _changingMention Then Return
        _changingMention = True
        If lblMentionFacture.Value Is DBNull.Value Then
            Me.ucMentionFacture1.idMentionFacture = 0
        Else
            Me.ucMentionFacture1.idMentionFacture = lblMentionFacture.Value
        End If

        _changingMention = False
    End Sub

    Private Sub ucMentionFacture1_MentionFactureChanged(sender As System.Object, e As System.EventArgs) Handles ucMentionFacture1.MentionFactureChanged
        If _changingMention Then Return
        _changingMention = True
        Me.lblMentionFacture.Value = Me.ucMentionFacture1.idMentionFacture
        Me.BindingContext(dvClient).EndCurrentEdit()
        _changingMention = False
    End Sub

    Private Sub lblTypeMandat_ValueChanged(sender As System.Object, e As System.EventArgs) Handles lblTypeMandat.ValueChanged
        If _changingTypeMandat Then Return
        _changingTypeMandat = True

        ' A null mandate type shows RCUR, the same default AddClient sets.
        If lblTypeMandat.Value Is DBNull.Value Then
            rbRCUR.Checked = True
        Else
            ' Values other than RCUR and FRST leave both radio buttons as they are.
            Select Case CType(lblTypeMandat.Value, TypeMandatPrelevement)
                Case TypeMandatPrelevement.RCUR
                    rbRCUR.Checked = True
                Case TypeMandatPrelevement.FRST
                    rbFRST.Checked = True
            End Select
        End If

        _changingTypeMandat = False
    End Sub

    ''' <summary>
    ''' Both radio handlers route here, so the column follows whichever button is checked. With
    ''' neither button checked, nothing is written, but the row is still committed.
    ''' </summary>
    Private Sub ChangingTypeMandat()
        If _changingTypeMandat Then Return
        _changingTypeMandat = True

        If rbFRST.Checked Then
            Me.lblTypeMandat.Value = CInt(TypeMandatPrelevement.FRST)
        ElseIf rbRCUR.Checked Then
            Me.lblTypeMandat.Value = CInt(TypeMandatPrelevement.RCUR)
        End If

        BindingContext(dvClient).EndCurrentEdit()
        _changingTypeMandat = False
    End Sub

    Private Sub rbFRST_CheckedChanged(sender As Object, e As EventArgs) Handles rbFRST.CheckedChanged
        ChangingTypeMandat()
    End Sub

    Private Sub rbRCUR_CheckedChanged(sender As Object, e As EventArgs) Handles rbRCUR.CheckedChanged
        ChangingTypeMandat()
    End Sub

    Private Sub lblTypeTVA_ValueChanged(sender As System.Object, e As System.EventArgs) Handles lblTypeTVA.ValueChanged
        If _changingTva Then Return
        ' A DBNull VAT type leaves the radio buttons unchanged.
        If lblTypeTVA.Value Is DBNull.Value Then Return
        _changingTva = True

        ' Values outside the four cases leave the buttons unchanged.
        Select Case CType(lblTypeTVA.Value, TypeTVA)
            Case TypeTVA.National
                rbNational.Checked = True
            Case TypeTVA.International
                rbInternational.Checked = True
            Case TypeTVA.CE
                rbCE.Checked = True
            Case TypeTVA.Exo
                rbFrExo.Checked = True
        End Select

        _changingTva = False
    End Sub

    ''' <summary>
    ''' Shared by the four VAT radio handlers. Any state other than National, International or CE
    ''' checked writes Exo, including the case where no button is checked.
    ''' </summary>
    Private Sub ChangingTVACheck()
        If _changingTva Then Return
        _changingTva = True
        If rbNational.Checked Then
            lblTypeTVA.Value = CInt(TypeTVA.National)
        ElseIf rbInternational.Checked Then
            lblTypeTVA.Value = CInt(TypeTVA.International)
        ElseIf rbCE.Checked Then
            lblTypeTVA.Value = CInt(TypeTVA.CE)
        Else
            lblTypeTVA.Value = CInt(TypeTVA.Exo)
        End If
        Me.BindingContext(dvClient).EndCurrentEdit()
        _changingTva = False
    End Sub

    Private Sub rbNational_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbNational.CheckedChanged
        ChangingTVACheck()
    End Sub

    Private Sub rbInternational_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbInternational.CheckedChanged
        ChangingTVACheck()
    End Sub

    Private Sub rbCE_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbCE.CheckedChanged
        ChangingTVACheck()
    End Sub

    Private Sub rbFrExo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbFrExo.CheckedChanged
        ChangingTVACheck()
    End Sub
#End Region
#End Region

#Region "Onglet Client"

    Private Sub AddCountry()
        ' The country name is limited to 25 characters and checked against dvPays; the new row is
        ' then selected in cbPays.
        Dim nc As String = slCommun.Utils.GetInputCheck(My.Resources.TxtNomDuPays, 25, dvPays)
        If nc IsNot Nothing Then
            Dim nr As C1.Data.C1DataRow = Me.dvPays.AddNew
            nr.Item("nom") = nc
            nr.EndEdit()
            Me.cbPays.SelectedValue = nr.Item("id")
        End If
    End Sub

    Private Sub AddAgent()
        ' Same pattern as AddCountry, with names of up to 50 characters checked against dvAgent.
        Dim nc As String = slCommun.Utils.GetInputCheck(My.Resources.TxtNomDeLAgent, 50, dvAgent)
        If nc IsNot Nothing Then
            Dim nr As C1.Data.C1DataRow = Me.dvAgent.AddNew
            nr.Item("nom") = nc
            nr.EndEdit()
            Me.cbAgent.SelectedValue = nr.Item("id")
        End If
    End Sub
#End Region

#Region "Onglet Adresse"
    ''' <summary>
    ''' Copies the billing address text boxes into the delivery ones, the city included, as typed
    ''' rather than looked up.
    ''' </summary>
    Private Sub CopyFactToLivr()
        Me.tbLivrAdresse.Text = tbAdresse.Text
        Me.tbLivrAdresse2.Text = tbAdresse2.Text
        Me.tbLivrCodePostal.Text = tbCodePostal.Text
        Me.tbLivrPays.Text = tbPays.Text
        Me.tbLivrVille.Text = tbVille.Text
    End Sub
#End Region

#Region "Export List Client"
    Private Sub ExportClientList()
        Dim csv As New StringBuilder
        ' Each line is built in ss with ";" separators and then cleared for the next line.
        Dim ss As New cStringSeparator(";")

        Dim fields As New List(Of String)
        fields.Add("raison_sociale")
        fields.Add("adresse")
        fields.Add("code_postal")
        fields.Add("ville")
        fields.Add("pays")
        fields.Add("telephone1")
        fields.Add("telephone2")
        fields.Add("telecopie")
        fields.Add("responsable")
        fields.Add("email")
        fields.Add("siret")
        fields.Add("numClient")
        fields.Add("banque")
        fields.Add("guichet")
        fields.Add("compte")
        fields.Add("rib")
        fields.Add("observations")
        fields.Add("marge")
        fields.Add("remise")
        fields.Add("livrAdresse")
        fields.Add("livrAdresse2")
        fields.Add("livrCodePostal")
        fields.Add("livrVille")
        fields.Add("livrPays")

        ' Maps agent id to name for the Agent column; Dictionary.Add throws if dvAgent holds the
        ' same id twice.
        Dim agentNames As New Dictionary(Of Integer, String)
        For i As Integer = 0 To Me.dvAgent.Count - 1
            agentNames.Add(Me.dvAgent.Item(i).Item("id"), Me.dvAgent.Item(i).Item("nom"))
        Next

        For Each Field As String In fields
            ss.AddElement(Field)
        Next
        ' Agent is the only column not read directly from the row: it is resolved from idAgent
        ' below.
        ss.AddElement("Agent")
        csv.AppendLine(ss.Build)
        ss.Clean()
        ' Removes the search filter so that every loaded client is exported, not just the ones
        ' currently shown.
        Me.dvClient.RowFilter = ""
        For i As Integer = 0 To Me.dvClient.Count - 1
            Dim row As C1.Data.C1DataRow = Me.dvClient.Item(i)
            For Each Field As String In fields
                ss.AddElement(row.Item(Field))
            Next
            ' A client with no agent gets an empty Agent cell.
            If row.Item("idAgent") Is DBNull.Value Then
                ss.AddElement("")
            Else
                ss.AddElement(agentNames.Item(row.Item("idAgent")))
            End If
            csv.AppendLine(ss.Build)
            ss.Clean()
        Next

        ' The file is chosen after the text is built; a Nothing result means nothing is written.
        Dim fileName As String = cTools.GetSaveFileName("Fichier cvs (*.csv)|*.csv", "Sélection du fichier d'exportation")
        If fileName IsNot Nothing Then File.WriteAllText(fileName, csv.ToString)
    End Sub

#End Region
#Region "Gestion des Evt"
    Private Sub tbClientFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbClientFilter.TextChanged
        FilterClientList()
    End Sub

    Private Sub frmClient_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F3 adds a client, F4, F6 and F7 switch tabs, F5 does nothing and F8 saves.
        Select Case e.KeyCode
            Case Keys.F3
                AddClient()
            Case Keys.F4
                dTabClient.SelectedTab = Me.tpClient
            Case Keys.F5
            Case Keys.F6
                dTabClient.SelectedTab = Me.tpParam
            Case Keys.F7
                dTabClient.SelectedTab = Me.tpBanque
            Case Keys.F8
                ' Moving focus to btOK first makes the control being edited lose focus before the
                ' save reads the row.
                Me.ActiveControl = Me.btOK
                ValidateChanges()
        End Select
    End Sub

    Private Sub btAddClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddClient.Click
        AddClient()
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateChanges()
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        ' Commits pending edits first, so HasChanges also counts an edit still in a bound control.
        Me.BindingContext(dvClient).EndCurrentEdit()
        ' Answering No sets DialogResult to None, which keeps the dialog open with the changes
        ' intact.
        If Me.DSClient.HasChanges() AndAlso SyvozaMessage.Show(My.Resources.TxtVoulezVousAbandonnerLesModificationsEnCours, My.Resources.TitleGestionDesClients, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Me.DialogResult = DialogResult.None
        End If
    End Sub

    Private Sub btRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRename.Click
        RenameClient()
    End Sub

    Private Sub btAddPays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddCountry.Click
        AddCountry()
    End Sub

    Private Sub btAddAgent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddAgent.Click
        AddAgent()
    End Sub

    Private Sub btCopyFact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCopyFact.Click
        CopyFactToLivr()
    End Sub

    Private Sub btPrint_Click(sender As System.Object, e As System.EventArgs) Handles btPrint.Click
        ' Holding Shift when clicking passes True as the last argument.
        Utils.PrintFournClient(Me.dvClient, "Liste des clients", (Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    Private Sub tbCodePostal_Validated(sender As System.Object, e As System.EventArgs) Handles tbCodePostal.Validated
        ' After a postal code is validated, the city is replaced by the one looked up from that
        ' code.
        Me.tbVille.Text = slCommun.Utils.GetCity(Me.tbCodePostal.Text)
    End Sub

    Private Sub tbLivrCodePostal_Validated(sender As System.Object, e As System.EventArgs) Handles tbLivrCodePostal.Validated
        Me.tbLivrVille.Text = slCommun.Utils.GetCity(Me.tbLivrCodePostal.Text)
    End Sub

    Private Sub btExport_Click(sender As System.Object, e As System.EventArgs) Handles btExport.Click
        Me.ExportClientList()
    End Sub

    Private Sub DSClient_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSClient.BeforeFill
        ' Loads only clients of type TypeDestComp, the same type AddClient gives new rows.
        e.Filter.Add(New C1.Data.FilterCondition(Me.DSClient, Me.dvClient.TableViewName, "type=" & DestType.TypeDestComp))
    End Sub
#End Region

End Class
