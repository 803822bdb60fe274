' A detail dialog for a client delivery note, a client return or a delivery of a client order,
' built on a shared base dialog whose overridable hooks it fills in. InitializeDialog reads margin
' and discount from the first row of dvBon, derives their combined coefficient, adapts labels and
' controls to the note type and resolves a transport zone before the base initialization runs.
' Margin and discount edits write the new value inside a transaction, rebuild sales statistics,
' commit, rerun the search and log the change in total. After each grid fill, the weight and
' transport price are recomputed from the zone held in idZoneTransport, which the transporter
' button can change and save.
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slBaseGrid.defs
Imports Syvoza.slConnect
Imports Syvoza.slConnect.defs
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slCommun.CV
Imports Syvoza.slTools
Imports Syvoza.slBons
Imports Syvoza.Detail.dtCateg


Public Class frmDetailBLClient
    Inherits slBons.frmDetailBaseBL

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

    ''' <summary>
    ''' Zone used to price transport: the note's own zone, else the client's default; while Nothing
    ''' no price is shown.
    ''' </summary>
    Private idZoneTransport As Nullable(Of Integer) = Nothing
    ''' <summary>
    ''' The client's default zone, read only when the note has no zone of its own.
    ''' </summary>
    Private idZoneTransportClient As Nullable(Of Integer) = Nothing

    Public Sub New()
        'cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        modeDeBon = ModeBon.ClientBL
    End Sub

    ''' <summary>
    ''' Shadows makes this overload the one reached through a frmDetailBLClient reference; it only
    ''' forwards to the base dialog.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal idBon As Integer, ByVal printMode As AutoPrintMode) As DialogResult
        Return MyBase.ShowDialog(idBon, printMode)
    End Function

    ''' <summary>
    ''' Puts the stored margin and discount back into their boxes before the base refresh runs.
    ''' </summary>
    Protected Overrides Sub RefreshPrintModeBoundControls()
        Me.tbMarge.Value = Me.dvBon(0)("comRetro")
        Me.tbRemise.Value = Me.dvBon(0)("remise")

        MyBase.RefreshPrintModeBoundControls()
    End Sub

    Protected Overrides Sub InitializeDialog()
        selectAllOnInit = True

        Me.tbMarge.Value = CDbl(Me.dvBon(0)("comRetro"))
        Me.tbRemise.Value = Me.dvBon(0)("remise")

        ' Same formula as in ChangeRemise and ChangeMarge: comRetro 2 with remise 10 gives 2 × (1
        ' − 0.10) = 1.8.
        coefRemiseMarge = CDbl(Me.dvBon(0)("comRetro")) * (1 - CDbl(Me.dvBon(0)("remise")) / 100)

        tbNum.Enabled = False

        Select Case CType(Me.dvBon(0)("type"), TypeBonLivraison)
            Case TypeBonLivraison.BLClient
                SetIcon(My.Resources.BL_Base_16)
                typeBonText = My.Resources.TxtLivraisonClient
                lblTSource.Text = My.Resources.TxtDepot
                lblTDest.Text = My.Resources.TxtClient
                typeDeBon = TypeBon.BLClient
            Case TypeBonLivraison.RetourClient
                typeBonText = My.Resources.TxtRetourClient
                lblTSource.Text = My.Resources.TxtDepot
                lblTDest.Text = My.Resources.TxtClient
                typeDeBon = TypeBon.RetourClient
            Case TypeBonLivraison.BLCommande
                SetIcon(My.Resources.BL_Base_16)
                typeBonText = My.Resources.TxtLivraisonDeCommandeClient
                typeDeBon = TypeBon.BLCommande
                ' The row is rewritten as a plain client note, while typeDeBon keeps BLCommande
                ' for this dialog's own branches in Load and PrepareGrid.
                dvBon(0)("type") = TypeBonLivraison.BLClient
                chkEtiq.Visible = False
                tbMarge.Visible = False
                lblMarge.Visible = False
                ' Stock is checked unless the station has the stock right and the global option
                ' allows negative quantities on such notes.
                CheckStocks = Not (gAdminOptMgr.HasRight(PosteAccess.stock) And gGlobalOptions.AutoriserQttNegSurBLC)
            Case Else
                ' Cela ne peut arriver que si le contrôleur des types de client vient 
                ' d'être modifié sans avoir été mis à jour.
                Throw New cTools.SyvozaException(
                 String.Format(
                  My.Resources.TxtFormatTypeDeBonClientInconnu0BonN1NInterne2,
                  Me.dvBon(0)("type"), Me.lblNum.Text, IdBon))
        End Select

        ' In read-only or modeSaisieCB mode neither margin nor discount can be edited.
        If Me.ReadOnlyMode Or Me.modeSaisieCB Then
            Me.btChangeMarge.Enabled = False
            Me.btChangeRemise.Enabled = False
        End If

        Me.colPVM = 0
        Me.colPAExp = 12

        ' Returns never use a transporter; when the option is off or the note is a return, all
        ' transport controls are hidden.
        If typeDeBon <> TypeBon.RetourClient AndAlso gGlobalOptions.UseTransporteur Then
            Using dc As New dcClientDataContext(gDBConfigMgr.cxString)
                ' First throws when no row matches, which stops initialization before the base
                ' part runs.
                idZoneTransport = (From f In dc.LivraisonRetours Where f.id = Me.IdBon).First.idZoneTransport
                If Not idZoneTransport.HasValue Then
                    idZoneTransportClient = (From f In dc.Clients Where f.idFournMag = Me.idDest).First.idZone
                    If Not idZoneTransportClient.HasValue Then
                        Me.tTip.SetToolTip(Me.lblTransport, "Le transporteur n'a pas été défini pour ce client.")
                        ' Jumping out of the Using block still disposes the context;
                        ' idZoneTransport stays Nothing, so no transport price will be shown.
                        GoTo Sortie
                    End If
                    idZoneTransport = idZoneTransportClient
                End If
            End Using
        Else
            Me.lblTransport.Visible = False
            Me.lblTTransport.Visible = False
            Me.btRefreshTransport.Visible = False
        End If

Sortie:
        ' Every path ends here, so the fields set above are ready before the base initialization
        ' uses the dialog.
        MyBase.InitializeDialog()
    End Sub

    Private Sub frmDetailBLClient_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' For order deliveries the colour option is forced on and hidden from the user.
        If typeDeBon = TypeBon.BLCommande Then
            chkShowCoul.Checked = True
            chkShowCoul.Visible = False
        End If
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        ' Column 13 is hidden for users who may not view PA.
        If Not slCommun.Utils.CanViewPA Then
            fgResult.Cols(13).Visible = False
        End If

        ' Row 0, columns 13 to 15, receive one shared header text.
        Dim cr As CellRange = fgResult.GetCellRange(0, 13, 0, 15)
        cr.Data = "Prix Revente"
        fgResult.Cols(16).Visible = False        ' Prix HT multiplié par la quantité
        fgResult.Cols(17).Visible = False

        If typeDeBon = TypeBon.BLCommande Then
            ' Column 2 is shown only for order deliveries, displayed with the "Y;N" format.
            fgResult.Cols(2).Visible = True
            fgResult.Cols(2).Format = "Y;N"
        End If
    End Sub
    Protected Overrides Sub PostFillGrid()
        MyBase.PostFillGrid()
        ' Weight and transport price follow every refill, so they track line changes.
        RefreshPoidsTransport()
    End Sub

    Protected Overrides Function GetNumBon() As String
        ' The number comes from the BL numbering for the idMag of the note.
        Return slCommun.Utils.CalculateNumBon(TypeNumerotationBon.BL, Me.dvBon(0)("idMag"))
    End Function

    Protected Overrides Sub UpdateStocks()
        ' UpdateStock
        MyBase.UpdateStocks()
        cToolsBon.DoAddStockFromBL(IdBon, True, False, False, False)
    End Sub

    Protected Overrides Sub UpdateStats()
        MyBase.UpdateStats()

        ' Update StatsV
        Using cpe As New cProcExec("AddStatVFromBL")
            cpe.AddParam("idBL", IdBon)
            cpe.AddParam("sortieStock", True)
            cpe.Exec()
        End Using
    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        If Me.typeDeBon = TypeBon.RetourClient Then
            Return My.Resources.TxtBonDeRetour
        Else
            Return My.Resources.TxtBonDeLivraison
        End If
    End Function

    Protected Overrides Sub PrepareGridForPrint()
        ' Column 3 is hidden while printing; EndProcessPrintGrid restores it from CanShowFourn
        ' rather than from its earlier state.
        fgResult.Cols(3).Visible = False
        MyBase.PrepareGridForPrint()
    End Sub

    Protected Overrides Sub EndProcessPrintGrid()
        fgResult.Cols(3).Visible = slCommun.Utils.CanShowFourn()
        MyBase.EndProcessPrintGrid()
    End Sub

    Protected Overrides Sub PrepareHeaders()
        MyBase.PrepareHeaders()

        ' Margin, discount, global margin and global gain go into the header only when gross PA
        ' printing is requested.
        If Not IsNothing(PrintOpt) AndAlso PrintOpt.printPABrut Then
            headerTable.Cells(0, 0).Text = My.Resources.TxtMarge & CStr(Me.tbMarge.Value)
            headerTable.Cells(0, 1).Text = My.Resources.TxtRemise & Me.tbRemise.Text
            headerTable.Cells(1, 0).Text = My.Resources.TxtMargeGlobale & CStr(Me.lblMargeGlobale.Value)
            headerTable.Cells(1, 1).Text = My.Resources.TxtGainGlobal & Me.lblGainGlobal.Text
        End If

        ' A header left with a single row is dropped by setting it to Nothing.
        If headerTable.Rows.Count = 1 Then
            headerTable = Nothing
        End If
    End Sub

    Protected Overrides Sub PrintHeader()
        ' Client et adresse de livraison
        Dim clientTable As RenderTable = cp.PrepareAdressHeader()
        sourceInfo.FillAdressTable(clientTable, cFournMagInfo.FillAddressTablePosition.First)
        destInfo.FillClientLivrAdressTable(clientTable, tbNum.Text, Me.lblDate.Value, gGlobalOptions.LogoPosition <> LogoPos.None)
        cp.AddElement(clientTable)

        MyBase.PrintHeader()
    End Sub

    Private Sub ChangeRemise()
        ' The percent box holds 10 for 10 %, so the prompt receives 0.10 and the answer is
        ' multiplied back by 100.
        Dim newRemise As Double = CDbl(Me.tbRemise.Value) / 100
        Dim oldRemise As Object = Me.tbRemise.Value
        Dim oldCoef As Double = Me.coefRemiseMarge
        Dim oldCoefChanged As Boolean = coefChanged

        If cTools.EnterPercent(My.Resources.TxtEntrezLaNouvelleRemise, newRemise) Then
            newRemise = newRemise * 100
            If newRemise <> CDbl(Me.tbRemise.Value) Then
                Me.tbRemise.Value = newRemise
                ' With margin 2 and a new discount of 5, the coefficient becomes 0.95 × 2 = 1.9.
                Me.coefRemiseMarge = (1 - (newRemise / 100)) * CDbl(Me.tbMarge.Value)
                coefChanged = True

                Try
                    gTxMgr.StartTransaction()
                    SqlUtils.ExecSimpleProc("UpdateBLRemise", "idBL", Me.IdBon, "remise", newRemise)
                    UpdateStatsOnCoefChange()

                Catch ex As Exception
                    ' On failure the database work is rolled back and the box, coefficient and
                    ' coefChanged flag get their previous values before the error is rethrown
                    ' wrapped.
                    gTxMgr.RollbackTransaction()
                    Me.tbRemise.Value = oldRemise
                    Me.coefRemiseMarge = oldCoef
                    coefChanged = oldCoefChanged
                    Throw New cTools.SyvozaException(My.Resources.ErrorErreurDeMiseAJourDuBonDeLivraison, ex)
                End Try
            End If
        End If
    End Sub
    Private Sub ChangeMarge()
        ' Unlike the discount, the margin is prompted as a plain number with no scaling.
        Dim newMarge As Double = CDbl(Me.tbMarge.Value)
        Dim oldMarge As Object = Me.tbMarge.Value
        Dim oldCoef As Double = Me.coefRemiseMarge
        Dim oldCoefChanged As Boolean = coefChanged

        If cTools.EnterDoubleNumber(My.Resources.TxtEntrezLaNouvelleMarge, newMarge) Then
            If newMarge <> CDbl(Me.tbMarge.Value) Then
                Me.tbMarge.Value = newMarge
                ' A new margin of 3 with discount 10 gives 3 × 0.9 = 2.7.
                Me.coefRemiseMarge = newMarge * (1 - (CDbl(Me.tbRemise.Value) / 100))
                coefChanged = True

                Try
                    gTxMgr.StartTransaction()
                    SqlUtils.ExecSimpleProc("UpdateBLComRetro", "idBL", Me.IdBon, "comRetro", newMarge)
                    UpdateStatsOnCoefChange()

                Catch ex As Exception
                    gTxMgr.RollbackTransaction()
                    Me.tbMarge.Value = oldMarge
                    Me.coefRemiseMarge = oldCoef
                    coefChanged = oldCoefChanged
                    Throw New cTools.SyvozaException(My.Resources.ErrorErreurDeMiseAJourDuBonDeLivraison, ex)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends the transaction opened by ChangeRemise or ChangeMarge: statistics are deleted and
    ''' rebuilt for plain client notes only, and the commit happens for every type.
    ''' </summary>
    Private Sub UpdateStatsOnCoefChange()
        If Me.typeDeBon = TypeBon.BLClient Then
            SqlUtils.ExecSimpleProc("DeleteStatVFromBL", "idBL", Me.IdBon)
            SqlUtils.ExecSimpleProc("AddStatVFromBL", "idBL", Me.IdBon, "sortieStock", True)
        End If
        gTxMgr.CommitTransaction()

        ' The search reruns so the grid and its total row reflect the new coefficient before the
        ' log reads them.
        ProcessStartSearch()
        If Me.typeDeBon = TypeBon.BLClient Then
            slCommun.Utils.LogOperation(idSource, String.Format(
                               My.Resources.TxtFormatModificationDuBonDe0N12Du3DdMMYy,
                               typeBonText, tbNum.Text,
                               "vers " & lblDest.Text, lblDate.Value),
                               CDbl(Me.fgResult(totalRow, 15)) - initialTotal, 0, TypeOperation.BL,
                               IdBon, False, False)
        End If

    End Sub
    Private Sub btChangeRemise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeRemise.Click
        ChangeRemise()
    End Sub

    Private Sub btChangeMarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChangeMarge.Click
        ChangeMarge()
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, Me.chkAffichageDesPrixDachatExpediteur)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        ' The option is loaded only for users who may view PA; for others the checkbox is hidden.
        If slCommun.Utils.CanViewPA Then
            gDialogOptMgr.GetOption(Me, Me.chkAffichageDesPrixDachatExpediteur, Me.chkAffichageDesPrixDachatExpediteur.Checked)
        Else
            Me.chkAffichageDesPrixDachatExpediteur.Visible = False
        End If
    End Sub

    Private Sub RefreshPoidsTransport()
        Dim poids As Double = cToolsBon.PoidsBL(Me.IdBon)

        ' Below 1000 the weight is shown in grams; 2500 is divided to 2.5 and formatted through
        ' CMoney as kilograms.
        If poids < 1000 Then
            Me.lblPoids.Text = String.Format("{0} g", poids)
        Else
            Me.lblPoids.Text = String.Format("{0} kg", CMoney(poids / 1000))
        End If
        ' Without a zone the transport label keeps its current text.
        If idZoneTransport.HasValue Then
            Me.lblTransport.Text = String.Format("{0:c}", dtCateg.defs.gTransportManager.GetPrice(idZoneTransport.Value, CDec(poids)))
        End If
    End Sub

    Private Sub RefreshTransporteur()
        Using zoneSel As New frmSelectZone
            If zoneSel.ShowDialog(idZoneTransport) = DialogResult.OK Then
                ' The choice is written to the note only when it differs from the zone currently
                ' in use, which may be the client's default when the note had no zone of its own.
                If Not Nullable.Equals(zoneSel.SelectedZone, idZoneTransport) Then
                    idZoneTransport = zoneSel.SelectedZone

                    Using dc As New slBons.dcBonsDataContext(gDBConfigMgr.cxString)
                        ' The note row is loaded and its zone replaced before saving.
                        CType((From f In dc.LivraisonRetours Where f.id = Me.IdBon).First, slBons.EBons.LivraisonRetour).idZoneTransport = idZoneTransport
                        dc.SubmitChanges()
                    End Using
                End If
                ' Weight and price are recomputed on every OK, even when the zone did not change.
                RefreshPoidsTransport()
            End If
        End Using
    End Sub

    Private Sub btRefreshTransport_Click(sender As Object, e As EventArgs) Handles btRefreshTransport.Click
        RefreshTransporteur()
    End Sub
End Class
