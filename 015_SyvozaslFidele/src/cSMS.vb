' Builds and sends SMS messages to loyalty-card holders through the messaging SDK, one at a time
' or as a batch recorded in the database. Shared functions turn a message model with <keyword>
' placeholders into final text. Card fields come from an SMSFidelData, and negative keyword IDs
' draw on totals computed from open purchase lines. For a batch, an instance is used in order:
' StartSMSBatch loads the model and resets state, AddMessageToBatch runs once per card, then
' SendSMSBatch submits everything and saves the batch with one child row per card. Most errors
' come back as text, with Nothing meaning success.
Imports System.Text.RegularExpressions
Imports System.Data.Linq.SqlClient
Imports com.esendex.sdk
Imports com.esendex.sdk.messaging
Imports System.Net.Mail
Imports Syvoza.slCommun.defs
Imports Newtonsoft
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slTools.cTools

''' <summary>
''' An instance holds one batch at a time; calling StartSMSBatch again replaces the lists, the model
''' and the count.
''' </summary>
Public Class cSMS
    Implements IDisposable

    ''' <summary>
    ''' Characters per SMS segment, used only to estimate RealMessageCount; the text itself is not
    ''' split here.
    ''' </summary>
    Private Const _maxSMSChars As Integer = 160

#Region "Membres"
    Private _model As String
    ''' <summary>
    ''' The batch row that SendSMSBatch completes and inserts; its dateEnvoi decides between
    ''' scheduled and immediate sending.
    ''' </summary>
    Private _batchInfo As SMSBatch
    Private _modelFidel As ucBaseFidel

    ''' <summary>
    ''' lstMessages and lstBatchEnvoi are filled in step, one entry each per accepted card, so the
    ''' message count and the child rows match.
    ''' </summary>
    Private lstMessages As List(Of Messaging.SmsMessage)
    Private lstBatchEnvoi As List(Of SMSBatchFidel)

    ''' <summary>
    ''' Running total of estimated segments over the batch, written to nombreSMS when the batch is
    ''' saved.
    ''' </summary>
    Private _realMessageCount As Integer
#End Region

    Public ReadOnly Property RealMessageCount As Integer
        Get
            Return _realMessageCount
        End Get
    End Property

    ''' <summary>
    ''' The null checks let Dispose run on an instance where StartSMSBatch was never called.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If lstMessages IsNot Nothing Then
            lstMessages.Clear()
        End If
        If lstBatchEnvoi IsNot Nothing Then
            lstBatchEnvoi.Clear()
        End If
    End Sub

#Region "GetSMSContent"
    ''' <summary>
    ''' Returns (phone, text) on success or (Nothing, error text) on failure, so callers test Item1.
    ''' A missing phone, an unknown keyword ID or a voucher keyword with no voucher aborts the whole
    ''' message.
    ''' </summary>
    Public Shared Function GetSMSContent(ByVal model As String, ByVal data As SMSFidelData, ByVal cFidel As ucBaseFidel) As Tuple(Of String, String)
        If String.IsNullOrEmpty(data.Tel) Then
            Return New Tuple(Of String, String)(Nothing, String.Format(My.Resources._0NuméroDeTelInvalide1, data.NumCarte, data.Tel))
        End If

        Dim _modelSMS As String = model
        Dim value As String = ""
        Dim extData As SMSFidelExtendedData = Nothing

        ' The lazy match makes "<Nom> <Prenom>" yield two matches instead of one spanning both;
        ' bracketed text that is not a known keyword stays unchanged.
        Dim r As Regex = New Regex("<(.*?)>")
        For Each m As Match In r.Matches(model)
            Dim item = defs.SMSKeywordList.FirstOrDefault(Function(x) x.Value = m.Value.Replace(">", "").Replace("<", ""))
            If item IsNot Nothing Then
                Select Case item.ID
                    ' IDs from zero upward copy fields already on data; negative IDs need totals
                    ' from the database.
                    Case Is >= 0
                        Select Case item.ID
                            Case 0
                                value = data.NumCarte
                            Case 1
                                value = data.Intitule
                            Case 2
                                value = data.Nom
                            Case 3
                                value = data.Prenom
                            Case 4
                                value = data.NbrPassagesTotal
                            Case 5
                                value = data.NbrArtTotal
                            Case 6
                                value = data.MontantAchatTotal
                            Case 7
                                value = data.DateDernierAchat
                            Case 8
                                value = data.DateCreation
                            Case 9
                                value = data.Observations
                            Case Else
                                Return New Tuple(Of String, String)(Nothing, String.Format(My.Resources.MotCléNonPrisEnCharge0Valeur1, item.Value, item.ID))
                        End Select
                    Case Else 'extended data - get grid values
                        ' Extended data is fetched at most once per call, on the first negative
                        ' keyword, and reused for the others.
                        If extData Is Nothing Then
                            extData = GetExtendedData(CInt(data.NumCarte), cFidel)
                        End If
                        Select Case item.ID
                            Case -1
                                value = extData.MontantCourant.ToString("c")
                            Case -2
                                value = extData.MontantRestant.ToString("c")
                            Case -3
                                value = extData.NbrArtCourant.ToString
                            Case -4
                                value = extData.NbrArtRestant.ToString
                            Case -5
                                ' An unset date gives an empty string instead of aborting, unlike
                                ' the voucher keywords below.
                                value = IIf(extData.DateMaxProchaineRemise = Nothing, "", extData.DateMaxProchaineRemise.ToShortDateString)
                            Case -6
                                If extData.DateExpirationPremierBonAchat = Nothing Then
                                    Return New Tuple(Of String, String)(Nothing, String.Format(My.Resources._0PasDeBonDAchat, data.NumCarte))
                                End If
                                value = extData.DateExpirationPremierBonAchat
                            Case -7
                                If extData.MontantPremierBonAchat = 0 Then
                                    Return New Tuple(Of String, String)(Nothing, String.Format(My.Resources._0PasDeBonDAchat, data.NumCarte))
                                End If
                                value = extData.MontantPremierBonAchat.ToString("c")
                            Case -8
                                If extData.DateExpirationDernierBonAchat = Nothing Then
                                    Return New Tuple(Of String, String)(Nothing, String.Format(My.Resources._0PasDeBonDAchat, data.NumCarte))
                                End If
                                value = extData.DateExpirationDernierBonAchat
                            Case -9
                                If extData.MontantDernierBonAchat = 0 Then
                                    Return New Tuple(Of String, String)(Nothing, String.Format(My.Resources._0PasDeBonDAchat, data.NumCarte))
                                End If
                                value = extData.MontantDernierBonAchat.ToString("c")
                            Case Else
                                Return New Tuple(Of String, String)(Nothing, String.Format(My.Resources.MotCléNonPrisEnCharge0Valeur1, item.Value, item.ID))
                        End Select
                End Select

                ' String.Replace swaps every occurrence, so a keyword repeated in the model is
                ' filled by its first match, and later matches find nothing left to replace.
                _modelSMS = _modelSMS.Replace(m.Value, value)
            End If
        Next

        Return New Tuple(Of String, String)(data.Tel, _modelSMS)
    End Function

    ''' <summary>
    ''' Sums amount and quantity over the card's open lines (neither passed nor used) that still
    ''' qualify, then lets cFidel turn those totals into the extended data.
    ''' </summary>
    Private Shared Function GetExtendedData(ByVal idFidel As Integer, ByVal cFidel As ucBaseFidel) As SMSFidelExtendedData
        'recupère les lignes de la fidel (count+montant) et récupère le montant courant et restant
        'récupère aussi la date (normalement la 1ere qui suit immédiatement la remise du bon ou le 1er mois utilisation du bon)
        Using sqlDb As New dcFidelDataContext(gDBConfigMgr.cxString)
            Dim totMontant As Double = 0
            Dim totNbr As Integer = 0
            Dim minDate As DateTime = Nothing
            For Each pTmp In (From f As CarteFidelDetail In sqlDb.CarteFidelDetails Where f.idCarteFidel = idFidel AndAlso Not f.depasse AndAlso Not f.utilise Select f.dateAchat, f.pVendu, f.pVente, f.quantite, f.isRemiseBon)
                'p actuel
                Dim isActuel As Boolean = Not cFidel.DateDepassee(pTmp.dateAchat)
                Dim isToujoursVR As Boolean = (pTmp.pVendu >= 0)
                ' A line counts only while its sold price is below full price times quantity; with
                ' pVente 10 and quantite 2, pVendu 15 qualifies but 20 does not.
                Dim isAvant As Boolean = (pTmp.pVendu < (pTmp.pVente * pTmp.quantite))

                Dim isResteActuel As Boolean = (isActuel AndAlso isToujoursVR AndAlso isAvant)

                ' Nothing accumulates when FidelSkipRemise is off or the line marks a voucher, so
                ' CurrentFidelite then gets zero totals and minDate Nothing.
                If (gGlobalOptions.FidelSkipRemise AndAlso isResteActuel) AndAlso Not pTmp.isRemiseBon Then
                    totMontant += pTmp.pVendu
                    totNbr += pTmp.quantite
                    ' Keeps the earliest date of the qualifying lines.
                    If minDate = Nothing OrElse pTmp.dateAchat < minDate Then
                        minDate = pTmp.dateAchat
                    End If
                End If
            Next
            Dim fidTmp As SMSFidelExtendedData = cFidel.CurrentFidelite(totNbr, totMontant, minDate, idFidel)

            Return fidTmp
        End Using

    End Function

#End Region

#Region "SMS Content for new achat de bon"
    ''' <summary>
    ''' Fills data from the card and reports through the return value: Nothing when data is ready,
    ''' an empty string when the card is skipped silently (opted out, mobile flagged wrong, blank
    ''' mobile), and an error text when the card is not found.
    ''' </summary>
    Public Shared Function GetFidelSMSData(ByVal idFidel As Integer, ByVal data As SMSFidelData) As String
        'récupère les infos sur le tiers
        Dim cFidelTmp As CarteFidel
        Using sqlDb As New dcFidelDataContext(gDBConfigMgr.cxString)
            cFidelTmp = sqlDb.CarteFidel.FirstOrDefault(Function(x) x.id = idFidel)
            If cFidelTmp Is Nothing Then
                Return "Erreur récupération fidélité"
            End If

            Dim strLastDateAchat As String
            ' Latest purchase date across all of the card's lines, passed or used ones included;
            ' n/a when the card has none.
            Dim lastAchat = (From f As CarteFidelDetail In sqlDb.CarteFidelDetails Where f.idCarteFidel = idFidel Order By f.dateAchat Descending).FirstOrDefault
            If lastAchat Is Nothing Then
                strLastDateAchat = "n/a"
            Else
                strLastDateAchat = lastAchat.dateAchat.ToShortDateString
            End If

            If cFidelTmp.isOptOut Then
                Return ""
            End If

            If cFidelTmp.isWrongMobile Then
                Return ""
            End If

            'tel
            If String.IsNullOrEmpty(cFidelTmp.mobile.Trim) = True Then
                Return ""
            End If

            ' data changes only after every skip check passes, so a skipped card leaves it
            ' untouched.
            data.Tel = cFidelTmp.mobile.Trim
            data.NumCarte = cFidelTmp.id.ToString
            data.Intitule = Syvoza.slCommun.Utils.GetIntitule(cFidelTmp.intitule)
            data.Nom = cFidelTmp.nom
            data.Prenom = cFidelTmp.prenom
            data.NbrPassagesTotal = cFidelTmp.nbrPassages.ToString
            data.NbrArtTotal = cFidelTmp.nbrArticles.ToString
            data.MontantAchatTotal = cFidelTmp.totMontant.ToString("c")
            data.DateDernierAchat = strLastDateAchat
            data.DateCreation = cFidelTmp.dateCreation.ToShortDateString
            data.Observations = cFidelTmp.observations

            Return Nothing
        End Using
    End Function

    ''' <summary>
    ''' Maps the three outcomes of GetFidelSMSData: (Nothing, Nothing) means no message and no
    ''' error, (Nothing, text) is an error, and otherwise the model named by IdModelSMSBonAchat is
    ''' filled.
    ''' </summary>
    Public Shared Function GetBonAchatSMSContent(ByVal idFidel As Integer, ByVal cFidel As ucBaseFidel) As Tuple(Of String, String)
        'récupère les infos sur le tiers
        Dim data = New SMSFidelData
        Dim errorText = GetFidelSMSData(idFidel, data)
        If errorText Is Nothing Then
            'recupère le contenu sms
            Using sqlDb As New dcFidelDataContext(gDBConfigMgr.cxString)
                ' First throws if the configured model ID has no row.
                Dim modelSMS = sqlDb.SMSModele.First(Function(x) x.id = gGlobalOptions.IdModelSMSBonAchat)
                Return cSMS.GetSMSContent(modelSMS.contenu, data, cFidel)
            End Using
        Else
            If errorText.Length = 0 Then
                Return New Tuple(Of String, String)(Nothing, Nothing)
            Else
                Return New Tuple(Of String, String)(Nothing, errorText)
            End If
        End If

    End Function
#End Region

    ''' <summary>
    ''' Sends one message immediately and returns Nothing on success or the error text otherwise, so
    ''' Nothing here means the send worked.
    ''' </summary>
    Public Shared Function SendSMS(ByVal tel As String, ByVal content As String) As String
        ' gSMSCode is the account reference given with every message; without it no send is
        ' attempted.
        If String.IsNullOrEmpty(gSMSCode) Then
            Return "Code SMS vide. Contactez Syvoza"
        End If

        Try
            Dim msg = New Messaging.SmsMessage(tel, content, gSMSCode)
            Dim _esendex = New MessagingService("sms.account@mail.example", "YOUR_SMS_PASSWORD")
            _esendex.SendMessage(msg)
            Return Nothing
        Catch ex As Exception
            Return "Erreur lors de l'envoi du SMS" & vbCrLf & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Must run before the other batch members, since it creates the lists they use. It loads the
    ''' model named by batchInfo.idModele once and throws through First if that row is missing.
    ''' </summary>
    Public Sub StartSMSBatch(ByVal batchInfo As SMSBatch, ByVal modelFidel As ucBaseFidel)
        lstMessages = New List(Of Messaging.SmsMessage)
        lstBatchEnvoi = New List(Of SMSBatchFidel)
        _batchInfo = batchInfo
        _modelFidel = modelFidel

        Using sqlDb As New dcFidelDataContext(gDBConfigMgr.cxString)
            _model = sqlDb.SMSModele.First(Function(x) x.id = _batchInfo.idModele).contenu
        End Using

        _realMessageCount = 0
    End Sub

    Public Function AddMessageToBatch(ByVal data As SMSFidelData) As String
        Dim phoneAndText = cSMS.GetSMSContent(_model, data, _modelFidel)
        ' In Visual Basic, comparing a string to Nothing is also true for an empty string, so an
        ' empty phone counts as an error too.
        If phoneAndText.Item1 = Nothing Then
            Return phoneAndText.Item2 'error
        End If
        lstMessages.Add(New Messaging.SmsMessage(phoneAndText.Item1, phoneAndText.Item2, gSMSCode))
        ' The child row is added only together with its message, which keeps the two lists
        ' aligned.
        lstBatchEnvoi.Add(New SMSBatchFidel With {.IdFidel = data.NumCarte})

        ' Segment estimate for one message: CRLF counts as one character, then (length - 1) \ 160 + 1,
        ' so 200 characters give 2 and 330 give 3.
        _realMessageCount += ((phoneAndText.Item2.Replace(vbCrLf, vbCr).Length - 1) \ _maxSMSChars) + 1

        Return Nothing
    End Function

    ''' <summary>
    ''' Check this before GetSMSSample, which calls First and throws on an empty list.
    ''' </summary>
    Public Function IsBatchEmpty() As Boolean
        Return lstMessages.Count = 0
    End Function

    ''' <summary>
    ''' Gives the text of the first message added, as an example of the filled model.
    ''' </summary>
    Public Function GetSMSSample() As String
        Return lstMessages.First.Body
    End Function

    Public Sub SendSMSBatch()
        'envoit + gen batch + update sqlserver
        Dim coll = New SmsMessageCollection(lstMessages, gSMSCode)
        ' A set dateEnvoi schedules delivery through SendAt; otherwise the batch goes out now and
        ' the row records the current time.
        If _batchInfo.dateEnvoi <> Nothing Then
            coll.SendAt = _batchInfo.dateEnvoi
        Else
            _batchInfo.dateEnvoi = Now
        End If

        Dim _esendex = New MessagingService("sms.account@mail.example", "YOUR_SMS_PASSWORD")
        Dim res As MessagingResult
        Try
            ' If sending throws, the error is wrapped and nothing is written to the database.
            res = _esendex.SendMessages(coll)
        Catch ex As Exception
            Throw New SyvozaException(My.Resources.ErreurLorsDeLEnvoiDesSMS, ex)
        End Try

        ' nombreClients counts accepted cards and nombreSMS counts estimated segments, which
        ' exceed it when messages pass 160 characters.
        _batchInfo.nombreClients = lstMessages.Count
        _batchInfo.nombreSMS = RealMessageCount
        ' res is always set when this line runs, because a failed send has already thrown.
        _batchInfo.idBatch = res.BatchId.ToString

        ' Attaching the child rows to the batch and inserting both in one SubmitChanges saves them
        ' together. The messages are already with the service by then, so a save error leaves them
        ' sent.
        _batchInfo.SMSBatchFidel.AddRange(lstBatchEnvoi)
        Try
            Using sqlDb As New dcFidelDataContext(gDBConfigMgr.cxString)
                sqlDb.SMSBatchFidel.InsertAllOnSubmit(lstBatchEnvoi)
                sqlDb.SMSBatch.InsertOnSubmit(_batchInfo)
                sqlDb.SubmitChanges()
            End Using
        Catch ex As Exception
            Throw New SyvozaException(My.Resources.ErreurLorsDeLaSauvegardeDuBatch, ex)
        End Try
    End Sub

End Class
