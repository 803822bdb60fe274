' Shows the per-recipient outcome of one sent SMS batch and can flag the matching loyalty cards.
' ShowDialog loads the batch record, and FillGrid fetches the batch's messages from the SMS
' service, adding one row per message. Each row's status is mapped to a waiting, success, opt-out
' or failed column, and the recipient number is matched against the batch's cards. The save button
' writes failures and opt-outs back to those cards through the same data context. ShowDialog(id)
' must run before FillGrid, and FillGrid before a save.
Imports System.Text.RegularExpressions
Imports com.esendex.sdk
Imports com.esendex.sdk.core
Imports com.esendex.sdk.sent

Public Class frmSMSBatchDetail
    Inherits slBaseGrid.frmBaseRech
    ''' <summary>
    ''' Order must match myColList.
    ''' </summary>
    Public Enum colDef
        ''' <summary>
        ''' Each value is a grid column index in the same order as myColList, so lastCol (9) equals
        ''' the column count.
        ''' </summary>
        idFidel = 0
        isFidelFound
        phoneNumber
        isWaiting
        isSuccess
        isOptOut
        isFailed
        codeErreur
        debug
        lastCol
    End Enum

    ''' <summary>
    ''' Set only by ShowDialog(id); FillGrid reads its idBatch GUID and database id.
    ''' </summary>
    Private _batch As SMSBatch
    ''' <summary>
    ''' Filled by FillGrid and reused by SaveDataToCarteFidel, so saving before the grid is filled
    ''' finds no cards.
    ''' </summary>
    Private _lstFidel As List(Of CarteFidel)

    ''' <summary>
    ''' The cards loaded through this context are tracked by it, which is why SubmitChanges in
    ''' SaveDataToCarteFidel persists flags set on _lstFidel items.
    ''' </summary>
    Private db As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)

    Private ReadOnly myColList As New List(Of slCommun.cGridColDesc) From {
        New slCommun.cGridColDesc("idCarteFidel", slCommun.cGridColDesc.gridColType.typeNumericText, 1),
        New slCommun.cGridColDesc("match", slCommun.cGridColDesc.gridColType.typeBoolean),
        New slCommun.cGridColDesc("Téléphone", slCommun.cGridColDesc.gridColType.typeString),
        New slCommun.cGridColDesc("En attente", slCommun.cGridColDesc.gridColType.typeBoolean),
        New slCommun.cGridColDesc("Succès", slCommun.cGridColDesc.gridColType.typeBoolean),
        New slCommun.cGridColDesc("Opt out", slCommun.cGridColDesc.gridColType.typeBoolean),
        New slCommun.cGridColDesc("Échec", slCommun.cGridColDesc.gridColType.typeBoolean),
        New slCommun.cGridColDesc("Erreur", slCommun.cGridColDesc.gridColType.typeString),
        New slCommun.cGridColDesc("DEBUG", slCommun.cGridColDesc.gridColType.typeString, 1)}

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ColList = myColList
        Me.AutoSearch = True
        hasTotalRow = False
        SetIcon(My.Resources.FidelSMS_16)

    End Sub

    Public Overloads Function ShowDialog(ByVal id As Integer) As DialogResult
        ' First throws if no batch has this id, so the dialog never opens on a missing batch.
        _batch = (From x In db.SMSBatch Where x.id = id).First
        Me.lblBatchName.Text = _batch.nom
        Me.lblSent.Text = _batch.dateEnvoi.ToString("f")
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Function FillGrid() As Integer
        'Gérer la cohérence des num de tel poru lier avec carte fidel
        Dim mySv As New SentService("sms.account@company.example", "YOUR_PASSWORD")
        ' Get a SentMessage item from a batch
        Dim batch As SentMessageCollection = mySv.GetBatchMessages(New System.Guid(_batch.idBatch))

        ' Only cards linked to this batch can be matched, keeping the lookup small and scoped.
        _lstFidel = (From x In db.SMSBatchFidel Where x.IdBatch = _batch.id Select x.CarteFidel).ToList
        Dim DicfidelPhones = GetFidelPhonesList()

        ' List the messages within the batch message using the Messages collection

        Dim msg As C1.Win.C1FlexGrid.Row
        For Each sentMessage As SentMessage In batch.Messages
            msg = Me.fgResult.Rows.Add()
            msg(colDef.phoneNumber) = sentMessage.Recipient.PhoneNumber

            ' Each status sets at most one outcome column; statuses not listed leave all four
            ' unset and only fill the error and debug text.
            Select Case sentMessage.Status
                Case MessageStatus.Sent, MessageStatus.Submitted,
                     MessageStatus.Delivered, MessageStatus.Received,
                     MessageStatus.Pending
                    msg(colDef.isWaiting) = True
                Case MessageStatus.Read
                    msg(colDef.isSuccess) = True

                Case MessageStatus.DeleveryFailed,
                     MessageStatus.Expired, MessageStatus.Rejected,
                     MessageStatus.Error, MessageStatus.Cancelled
                    msg(colDef.isFailed) = True
                    msg(colDef.codeErreur) = sentMessage.Status.ToString

                ' A killed message is split by its failure code: 13 becomes a failed wrong number,
                ' 16 becomes an opt-out and any other code is a failure showing the raw code.
                Case MessageStatus.Killed
                    If Not sentMessage.FailureReason Is Nothing Then
                        Select Case sentMessage.FailureReason.Code
                            Case 13 'Numéro erroné
                                msg(colDef.isFailed) = True
                                msg(colDef.codeErreur) = My.Resources.NuméroErroné
                            Case 16 'Stop
                                msg(colDef.isOptOut) = True
                            Case Else
                                msg(colDef.isFailed) = True
                                msg(colDef.codeErreur) = sentMessage.FailureReason.Code 'Inconnu
                                msg(colDef.debug) = String.Format(My.Resources.Status0Code1Inconnu, sentMessage.Status, sentMessage.FailureReason.Code)
                        End Select

                    Else
                        msg(colDef.debug) = String.Format(My.Resources.Status0PasDeFailureReason, sentMessage.Status)
                        msg(colDef.isFailed) = True
                        msg(colDef.codeErreur) = "?" 'Inconnu
                    End If

                Case Else
                    msg(colDef.codeErreur) = My.Resources.StatutInconnu & CInt(sentMessage.Status)
                    msg(colDef.debug) = String.Format(My.Resources.Status0Inconnu, sentMessage.Status)
            End Select

            ' The recipient number is looked up as given, while keys are digits only, so a number
            ' containing spaces or a plus sign finds no card.
            If DicfidelPhones.ContainsKey(sentMessage.Recipient.PhoneNumber) Then
                msg(colDef.idFidel) = DicfidelPhones.Item(sentMessage.Recipient.PhoneNumber)
                msg(colDef.isFidelFound) = True
            End If
        Next
        ' The returned row count equals the message count because every message adds exactly one
        ' row.
        Return batch.Messages.Count
    End Function

    ''' <summary>
    ''' Builds digit-only phone to card id keys, adding a 33-prefixed form for numbers starting with
    ''' 0. For example, "06 01 77 77 77" gives "0601777777" and "33601777777", both pointing to the
    ''' same card.
    ''' </summary>
    Private Function GetFidelPhonesList() As Dictionary(Of String, Integer)
        Dim dicResult As New Dictionary(Of String, Integer)
        For Each cp As CarteFidel In _lstFidel
            Dim n = CleanPhoneNumber(cp.mobile)
            ' When two cards share a number, the first card in _lstFidel keeps it.
            If Not dicResult.ContainsKey(n) Then
                dicResult.Add(n, cp.id) ' on crée une deuxième collection pour identifier les 06334455667
            End If
        Next

        'Gérer les erreurs commises avec des numéro du type 0601777777 <=> le 3360177777
        Dim dic0 As New Dictionary(Of String, Integer)
        For Each k In dicResult.Keys
            If k.StartsWith("0") Then
                Dim n = "33" & k.Remove(0, 1)
                If Not dicResult.ContainsKey(n) AndAlso Not dic0.ContainsKey(n) Then
                    dic0.Add(n, dicResult(k))
                End If
            End If
        Next
        For Each kvp In dic0
            dicResult.Add(kvp.Key, kvp.Value)
        Next
        Return dicResult
    End Function

    Private Function CleanPhoneNumber(ByVal x As String) As String
        ' Removes every non-digit, so "+33 6.01" becomes "33601".
        Return Regex.Replace(x, "[^\d]", "")
    End Function

    Private Sub SaveDataToCarteFidel()

        For iRow = Me.firstDataRow To Me.lastDataRow
            ' An empty id cell converts to 0, which normally matches no card, so that row is
            ' skipped.
            Dim idFidel = CInt(Me.fgResult(iRow, colDef.idFidel))
            Dim laFidel = (From c In _lstFidel Where c.id = idFidel).FirstOrDefault
            If laFidel Is Nothing Then Continue For

            ' Flags are only ever set to True here, never cleared; a failed row takes precedence
            ' over opt-out.
            If CBool(Me.fgResult(iRow, colDef.isFailed)) Then
                laFidel.isWrongMobile = True

            ElseIf CBool(Me.fgResult(iRow, colDef.isOptOut)) Then
                laFidel.isOptOut = True
            End If
        Next
        db.SubmitChanges()
    End Sub

    Private Sub btSaveData_Click(sender As Object, e As EventArgs) Handles btSaveData.Click
        SaveDataToCarteFidel()
    End Sub
End Class
