''' <summary>
''' Lists SMS batches whose send date falls in the chosen range, adding delivery counts per batch
''' pulled from the Esendex sent-message service. FillGrid queries the database for the batches and
''' their template name, then makes one GetBatchMessages call per batch and sorts each returned
''' message status into waiting, success, opt-out and failure buckets. Statuses it cannot classify
''' are gathered as text in the DEBUG column. Zooming on a row opens the batch detail dialog using
''' the id column.
''' </summary>
Public Class frmSMSBatchList
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Members are used as grid column indexes, so their order must match the entries of myColList
    ''' one for one.
    ''' </summary>
    Enum colDef
        id
        idBatch
        nom
        nomModele
        dateCreation
        dateEnvoi
        nbrClients
        nbrSMS
        nbrAttente
        nbrSuccess
        nbrOptOut
        nbrEchec
        debug
        lastCol
    End Enum
    ''' <summary>
    ''' The trailing number on some descriptors is passed through to the base grid, with id, idBatch
    ''' and DEBUG taking 1 and the counters taking 2.
    ''' </summary>
    Private ReadOnly myColList As List(Of slCommun.cGridColDesc) = New List(Of slCommun.cGridColDesc) From {New slCommun.cGridColDesc("id", slCommun.cGridColDesc.gridColType.Numeric, 1), _
                                                                                                             New slCommun.cGridColDesc("idBatch", slCommun.cGridColDesc.gridColType.Numeric, 1), _
                                                                                                             New slCommun.cGridColDesc("Nom", slCommun.cGridColDesc.gridColType.String), _
                                                                                                             New slCommun.cGridColDesc("Modèle", slCommun.cGridColDesc.gridColType.String), _
                                                                                                             New slCommun.cGridColDesc("Créé le", slCommun.cGridColDesc.gridColType.DateHrMn), _
                                                                                                             New slCommun.cGridColDesc("Envoyé le", slCommun.cGridColDesc.gridColType.DateHrMnNullable), _
                                                                                                             New slCommun.cGridColDesc("Nbr clients", slCommun.cGridColDesc.gridColType.Numeric, 2), _
                                                                                                             New slCommun.cGridColDesc("Nbr SMS", slCommun.cGridColDesc.gridColType.Numeric, 2), _
                                                                                                             New slCommun.cGridColDesc("Attente", slCommun.cGridColDesc.gridColType.Numeric, 2), _
                                                                                                             New slCommun.cGridColDesc("Succès", slCommun.cGridColDesc.gridColType.Numeric, 2), _
                                                                                                             New slCommun.cGridColDesc("Opt out", slCommun.cGridColDesc.gridColType.Numeric, 2), _
                                                                                                             New slCommun.cGridColDesc("Échec", slCommun.cGridColDesc.gridColType.Numeric, 2), _
                                                                                                             New slCommun.cGridColDesc("DEBUG", slCommun.cGridColDesc.gridColType.String, 1)}

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ' The base grid builds its columns from this list, so it must be assigned before any fill.
        MyBase.ColList = myColList
        MyBase.RequiredLevel = slBase.AccessLevel.READ
        MyBase.RevertToOldLevel = True
        SetIcon(My.Resources.FidelSMS_16)
    End Sub

    Protected Overrides Function FillGrid() As Integer
        ' A single service instance is shared by every batch's lookup in the loop below.
        Dim esendex As com.esendex.sdk.sent.SentService = New com.esendex.sdk.sent.SentService("YOUR_ESENDEX_USERNAME", "YOUR_ESENDEX_PASSWORD")

        Using myDataContext As New dcFidelDataContext(slConnect.defs.gDBConfigMgr.cxString)
            BeginDatabaseSearch()
            ' Adding one day to EndDate also takes in sends on the end date itself; with an end of
            ' the 10th at midnight, batches sent up to the 11th at midnight match. Rows are
            ' filtered by send date but ordered by creation date.
            Dim qRes = From b In myDataContext.SMSBatch Where b.dateEnvoi >= ucSendDate.StartDate AndAlso b.dateEnvoi <= ucSendDate.EndDate.AddDays(1) Order By b.dateCreation
            ' ToList runs the query here, so it finishes between BeginDatabaseSearch and
            ' EndDatabaseSearch and while the data context is still open.
            Dim myResult = (From b In qRes Select New BatchWithModelName(Of SMSBatch, String)(b, b.SMSModele.nom)).ToList
            EndDatabaseSearch()

            For Each myRes In myResult
                Dim gridRow As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add
                gridRow.Item(colDef.id) = myRes.b.id
                gridRow.Item(colDef.idBatch) = myRes.b.idBatch
                gridRow.Item(colDef.nom) = myRes.b.nom
                gridRow.Item(colDef.nomModele) = myRes.nomMod
                gridRow.Item(colDef.dateCreation) = myRes.b.dateCreation
                gridRow.Item(colDef.dateEnvoi) = myRes.b.dateEnvoi
                gridRow.Item(colDef.nbrClients) = myRes.b.nombreClients
                gridRow.Item(colDef.nbrSMS) = myRes.b.nombreSMS
                ' New Guid throws if idBatch is not valid GUID text. This is a remote call for
                ' each batch, so fill time grows with the number of rows.
                Dim sentMsgCol = esendex.GetBatchMessages(New Guid(myRes.b.idBatch))
                Dim nbrSent = 0
                Dim nbrOptOut = 0
                Dim nbrFailed = 0
                Dim nbrWaiting = 0
                ' Each status that is not counted adds one line to this header, so a batch where
                ' every message is classified shows only the header.
                Dim debugmsg = "Événements non traités:" & vbCrLf
                For Each sendMsg In sentMsgCol.Messages
                    Select Case sendMsg.Status
                        ' Delivered and Unknown are both counted as still waiting here, and only
                        ' Read counts as success.
                        Case com.esendex.sdk.core.MessageStatus.Accepted,
                             com.esendex.sdk.core.MessageStatus.Delivered,
                             com.esendex.sdk.core.MessageStatus.Submitted,
                             com.esendex.sdk.core.MessageStatus.Submitting,
                             com.esendex.sdk.core.MessageStatus.Pending,
                             com.esendex.sdk.core.MessageStatus.Unknown
                            nbrWaiting += 1
                        Case com.esendex.sdk.core.MessageStatus.Read
                            nbrSent += 1
                        ' An expired message counts as a failure with no reason check.
                        Case com.esendex.sdk.core.MessageStatus.Expired
                            nbrFailed += 1
                        Case com.esendex.sdk.core.MessageStatus.Failed
                            ' A Failed message with no reason is counted nowhere and is only
                            ' logged.
                            If sendMsg.FailureReason Is Nothing Then
                                debugmsg &= String.Format(My.Resources.Status0PasDeFailureRaison, sendMsg.Status) & vbCrLf
                            Else
                                ' Only codes 13 and 16 are counted, as failure and opt-out
                                ' respectively.
                                Select Case sendMsg.FailureReason.Code
                                    Case 13
                                        nbrFailed += 1
                                    Case 16
                                        nbrOptOut += 1
                                    Case Else
                                        debugmsg &= String.Format(My.Resources.Status0Code1Inconnu, sendMsg.Status, sendMsg.FailureReason.Code) & vbCrLf
                                End Select
                            End If
                        ' Any status not listed above is left out of every counter.
                        Case Else
                            debugmsg &= String.Format(My.Resources.Status0Unknown, sendMsg.Status) & vbCrLf
                    End Select
                    ' The cells are rewritten after each message, so the last pass holds the
                    ' totals. A batch with no messages never enters this loop and keeps these
                    ' cells empty.
                    gridRow.Item(colDef.nbrSuccess) = nbrSent
                    gridRow.Item(colDef.nbrOptOut) = nbrOptOut
                    gridRow.Item(colDef.nbrEchec) = nbrFailed
                    gridRow.Item(colDef.nbrAttente) = nbrWaiting
                    gridRow.Item(colDef.debug) = debugmsg
                Next
            Next
            ' The count returned is the number of batches, which equals the number of rows added.
            Return myResult.Count
        End Using
    End Function

    ''' <summary>
    ''' The id column holds the database key, which the detail dialog takes as its ShowDialog
    ''' argument. The Using block disposes the form once it closes.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(gridRow As C1.Win.C1FlexGrid.Row)
        Using frm As New frmSMSBatchDetail
            frm.ShowDialog(CInt(gridRow.Item(colDef.id)))
        End Using
    End Sub
End Class
