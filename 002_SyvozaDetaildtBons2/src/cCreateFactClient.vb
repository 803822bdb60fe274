' Builds client invoices, mainly credit-note invoices, from delivery and return slips.
' ProcessFactAvClientAuto asks for a date range, picks the current depot's uninvoiced client
' credit slips in that range, groups them by client and makes one invoice per client without
' showing it. The list overload totals the slip lines, works out an overall discount and the
' transport cost, and runs the "AddFact" procedure. It then links every slip to the new invoice
' inside one transaction. The shared gTVAMgr table is reset and refilled on each call, so calls
' must not interleave.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.Detail.dtCateg
Imports Syvoza.slCommun
Imports Syvoza.slBons
Imports Syvoza.slTools

Public Class cCreateFactClient
    ''' <summary>
    ''' Returns how many invoices were made; if the date dialog is not confirmed the function falls
    ''' through and returns 0.
    ''' </summary>
    Public Shared Function ProcessFactAvClientAuto() As Integer
        Using frm As New frmEnterDates
            If frm.ShowDialog() = DialogResult.OK Then
                Dim nb As Integer = 0
                Dim status As New slTools.frmStatus
                Try
                    status.Show("Création des factures ...")
                    Using dcAccess As New dcClientDataContext(slConnect.defs.gDBConfigMgr.cxString)
                        ' The end date is made inclusive by comparing against the next day, so
                        ' slips at any time on the final day are kept.
                        Dim ll = From bl In dcAccess.LivraisonRetours
                                 Where bl.idFact Is Nothing And
                                    bl.type = TypeBonLivraison.AvoirClient And
                                    bl.idMag = gIdDepot And
                                    bl.dateLivr >= frm.StartDate And
                                    bl.dateLivr < frm.EndDate.AddDays(1)
                                 Order By bl.idFourn
                                 Select idBL = bl.id, idClient = bl.idFourn
                        ' Each client group becomes one invoice; the ordering by client does not
                        ' change how the groups are formed.
                        For Each g In ll.GroupBy(Function(x) x.idClient)
                            ProcessFactAvClient((From x In g Select x.idBL).ToList, False)
                            nb += 1
                        Next
                    End Using
                Catch ex As Exception
                    Throw ex
                Finally
                    status.Hide()
                    status.Dispose()
                    ' The integer is converted to Boolean, so the message appears only when at
                    ' least one invoice was made, even if a later group failed.
                    If nb Then
                        SyvozaMessage.Show(String.Format("{0} factures ont été créées.", nb),
                           "Création de factures automatiques")
                    End If
                End Try
                Return nb
            End If
        End Using
    End Function
    ''' <summary>
    ''' Wraps a single slip in a list, so the invoice is always shown afterwards.
    ''' </summary>
    Friend Shared Function ProcessFactAvClient(idBl As Integer) As Integer
        Dim l As New List(Of Integer)
        l.Add(idBl)
        Return ProcessFactAvClient(l)
    End Function
    ''' <summary>
    ''' lstBl must not be empty: the First calls below throw on an empty result.
    ''' </summary>
    Friend Shared Function ProcessFactAvClient(lstBl As List(Of Integer), Optional displayFact As Boolean = True) As Integer
        Dim idFourn, idFact As Integer
        Dim montantHTAvecRemise, montantHT As Double
        Dim Qte As Decimal = 0
        Dim remise, Tva As Double
        Dim soldeTransport As Double
        Dim typ As TypeBonLivraison

        Using dcAccess As New dcClientDataContext(slConnect.defs.gTxMgr.cx)
            gTVAMgr.InitTVATable()
            Dim ll = From f In dcAccess.ListBLClients _
                     Where lstBl.Contains(f.idLivr)

            For Each item In (From f In dcAccess.ListBLClients _
                    Where lstBl.Contains(f.idLivr))

                ' The rate is stored as a percentage and passed as a fraction, which groups the
                ' VAT amounts by rate.
                Tva = item.txTVA / 100
                gTVAMgr.AddAmount(Tva, item.montantTVA)
                montantHT += item.montantHT
                montantHTAvecRemise += item.montantHTAvecRemise
                Qte += item.quantite
            Next
            ' The client and slip type come from the first line only, so all slips are expected to
            ' share them.
            idFourn = (From f In ll).First.idClient
            typ = (From f In ll).First.type
            ' Overall discount as a percentage of the gross total, rounded to two decimals: 200
            ' gross and 180 net give (1 - 0.9) * 100 = 10; a zero gross total gives 0.
            remise = If(montantHT = 0, 0, (1 - montantHTAvecRemise / montantHT) * 100)
            remise = Math.Round(remise, 2)

            Dim clDefaultInfo As New cCalcFact(idFourn, montantHT, Qte)
            soldeTransport = 0
            ' With carriers enabled, each slip is priced by weight in its own transport zone, or
            ' in the client's zone if it has none; slips with neither add nothing.
            If gGlobalOptions.UseTransporteur Then
                Dim idFournMag As Integer? _
                    = (From f In dcAccess.Clients
                        Where f.idFournMag = idFourn).First.idZone

                For Each bl In (From f In dcAccess.ListBLClients _
                        Where lstBl.Contains(f.idLivr))

                    Dim idZoneTransport As Integer? _
                    = (From f In dcAccess.LivraisonRetours
                        Where f.id = bl.idLivr).First.idZoneTransport
                    If idZoneTransport Is Nothing Then idZoneTransport = idFournMag
                    If idZoneTransport IsNot Nothing Then
                        Dim PBL = cToolsBon.PoidsBL(bl.idLivr)
                        soldeTransport += gTransportManager.GetPrice(idZoneTransport, PBL)
                    End If
                Next
            Else
                soldeTransport = clDefaultInfo.Transport
            End If

            ' For a client without VAT the table is cleared, so every tva parameter is sent as
            ' zero.
            If Not clDefaultInfo.HasTVA Then gTVAMgr.InitTVATable()
            Try
                gTxMgr.StartTransaction()
                dcAccess.Transaction = gTxMgr.CurrentTransaction
                Using cmd As New cProcExec("AddFact")
                    cmd.AddParam("type", If(typ = TypeBonLivraison.AvoirClient, TypeFact.FactAvoirClient, TypeFact.FactureClient))
                    cmd.AddParam("date", Now.ToShortDateString)
                    cmd.AddParam("montantht", montantHT)
                    cmd.AddParam("ech", 0)
                    Dim solde As Double = 0
                    Dim k As Integer = 0
                    ' The VAT amounts fill tva1 onward; each is also scaled by discount,
                    ' early-payment rate and parafiscal tax to build the VAT part of the total.
                    For Each d As Double In gTVAMgr.GetAmounts
                        k += 1
                        cmd.AddParam("tva" & k, d)
                        solde += (d * (1 - remise / 100) * (1 - clDefaultInfo.PEscompte / 100) * (1 + clDefaultInfo.PTP / 100))
                    Next
                    ' Pads the remaining tva parameters up to tva5 with zero.
                    Do While k < 5
                        k += 1
                        cmd.AddParam("tva" & k, 0)
                    Loop

                    cmd.AddParam("remise", remise)
                    cmd.AddParam("escompte", clDefaultInfo.PEscompte)
                    cmd.AddParam("taxePara", clDefaultInfo.PTP)
                    cmd.AddParam("transportHT", soldeTransport)
                    cmd.AddParam("transportTVA", clDefaultInfo.PTVATransport)
                    cmd.AddParam("tvaFixe", 0)
                    ' A displayed invoice is saved with amount 0, number "-1" and no payment mode;
                    ' an automatic one gets its full total and the next number here.
                    If displayFact Then
                        cmd.AddParam("montant", 0)
                        cmd.AddParam("numero", "-1")
                    Else
                        ' Worked total: 100 gross, 10% discount, 2% escompte, 0% tax gives 90,
                        ' then 88.2, then 88.2. The rounded VAT part and the transport with its
                        ' own VAT are then added.
                        Dim montant As Double = CV.CMoney(montantHT * (1 - remise / 100))
                        montant = CV.CMoney(montant * (1 - clDefaultInfo.PEscompte / 100))
                        montant = CV.CMoney(montant * (1 + clDefaultInfo.PTP / 100))
                        montant += Math.Round(solde, 2)
                        montant += CV.CMoney(soldeTransport * (1 + clDefaultInfo.PTVATransport / 100))
                        cmd.AddParam("montant", montant)
                        cmd.AddParam("numero", slCommun.Utils.CalculateNumBon(TypeNumerotationBon.FactureClient, gIdDepot).ToString)
                        Dim modeRegl As String = Nothing
                        Using cl As New cClientFactInfo(idFourn)
                            Dim dtEch As Date
                            cl.GetClientInfo(dtEch, modeRegl)
                        End Using
                        cmd.AddParam("modeRegl", modeRegl)
                    End If

                    ' The new invoice id comes back through this output parameter after Exec.
                    cmd.AddParam("id", 0, ParameterDirection.Output)

                    cmd.Exec()
                    idFact = cmd.IntParamValue("id")
                End Using
                For Each bl In (From f In dcAccess.ListBLClients _
                    Where lstBl.Contains(f.idLivr))

                    ' Each slip is linked to the invoice in the same transaction, so a failure
                    ' also undoes the invoice.
                    dcAccess.UpdateBL(bl.idLivr, idFact, "")
                Next
            Catch ex As Exception
                gTxMgr.RollbackTransaction()
                Throw New cTools.SyvozaException("Erreur de pré-sauvegarde de la piece", ex)
            End Try
            ' Reached only when no exception was raised above.
            gTxMgr.CommitTransaction()
        End Using
        If displayFact Then
            Try
                Using detailFact As New FrmDetailFa
                    ' Returns the id only if the user confirms the form.
                    If detailFact.ShowDialog(idFact, slBaseGrid.defs.AutoPrintMode.None) = DialogResult.OK Then
                        Return idFact
                    End If
                End Using
            Catch ex As Exception
                ' Erreur lors de la création de facture. Il faut la supprimer.
                SqlUtils.ExecSimpleProc("DeleteFacture", "idBon", idFact)
                ' Only an exception from the form deletes the invoice; a cancelled form keeps it.
                Throw New cTools.SyvozaException("La création de la facture a échoué", ex)
            End Try
            ' A cancelled form returns -1 even though the invoice stays saved.
            Return -1
        End If
        Return idFact
    End Function
End Class
