' Shows the messages addressed to the current workstation in a search-style grid and lets the user
' read, answer, delete and print them. FillGrid writes one row per message, with the ids and the
' message body in their own columns. Moving to another row puts the body in the text box, can mark
' the message as read in the database, and turns the Answer and Show-previous buttons on or off
' from that row's ids. Double-clicking the read column flips the read flag. Delete removes the
' checked rows and runs the search again.
Imports C1.C1Preview
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List

Imports Syvoza.slBaseGrid
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class frmMessage
    Inherits frmBaseRech

    ''' <summary>
    ''' Rows are indexed by colDef values, so the entries here must stay in the same order as that
    ''' enum. Shadows hides the base field of the same name, and the constructor hands this list to
    ''' ColList.
    ''' </summary>
    Private Shadows myColList As New List(Of cGridColDesc) From {New cGridColDesc("id", cGridColDesc.gridColType.gridFieldId, 1), _
                                                               New cGridColDesc("  ", GetType(Object)), _
                                                               New cGridColDesc(My.Resources.ButtonEtat, GetType(Object)), _
                                                               New cGridColDesc(My.Resources.ButtonDel, cGridColDesc.gridColType.gridFieldBool, 4), _
                                                               New cGridColDesc(My.Resources.TitleDate, cGridColDesc.gridColType.gridFieldDateTime), _
                                                               New cGridColDesc("idSend", cGridColDesc.gridColType.gridFieldId, 1), _
                                                               New cGridColDesc("idPrevMsg", cGridColDesc.gridColType.gridFieldId, 1), _
                                                               New cGridColDesc(My.Resources.TitleEnvoyePar, cGridColDesc.gridColType.gridFieldString), _
                                                               New cGridColDesc(My.Resources.TitleTitre, cGridColDesc.gridColType.gridFieldString, 8), _
                                                               New cGridColDesc("msg", cGridColDesc.gridColType.gridFieldString, 1) _
                                                               }

    ''' <summary>
    ''' Keyed by TypeEmetteurEnum values, so the typeSender cell shows an icon for the sender type
    ''' instead of a number.
    ''' </summary>
    Private imageMapTypeSender As New Hashtable
    ''' <summary>
    ''' Keyed by the Boolean read flag, so an open or closed mail icon follows the value in the read
    ''' column.
    ''' </summary>
    Private imageMapStatus As New Hashtable

    ''' <summary>
    ''' Column positions in the result grid. They mirror myColList one for one, and lastCol equals
    ''' the number of columns.
    ''' </summary>
    Public Enum colDef As Integer
        id = 0
        typeSender ' type emetteur
        read
        sel
        dateMsg
        idSend ' id du poste qui a envoyé le message
        idPrevMsg ' id du message initial qui a généré une réponse
        nomSend ' texte : nom du poste origine
        title
        message
        lastCol
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        fgAllowEdit = True
        hasTotalRow = False
        ColList = myColList
        handleRowColChange = False
        SetIcon(My.Resources.mail_read_16)
    End Sub

    Protected Overrides Sub PostInitializeDialog()
        ' The grid columns already exist when this runs, so the image maps can be attached to them
        ' here.
        imageMapTypeSender.Add(slCommun.defs.TypeEmetteurEnum.typeAdminCentral, My.Resources.admin_16)
        imageMapTypeSender.Add(slCommun.defs.TypeEmetteurEnum.typeDetail, My.Resources.Detail_16)
        imageMapTypeSender.Add(slCommun.defs.TypeEmetteurEnum.typeCaisse, My.Resources.Caisse_16)

        fgResult.Cols(colDef.typeSender).ImageMap = imageMapTypeSender
        ' With ImageAndText off, the cell shows only the icon and not the raw value.
        fgResult.Cols(colDef.typeSender).ImageAndText = False
        fgResult.Cols(colDef.typeSender).ImageAlign = ImageAlignEnum.CenterCenter

        imageMapStatus.Add(False, My.Resources.mailclose_16)
        imageMapStatus.Add(True, My.Resources.mailopen_16)
        fgResult.Cols(colDef.read).ImageMap = imageMapStatus
        fgResult.Cols(colDef.read).ImageAndText = False
        fgResult.Cols(colDef.read).ImageAlign = ImageAlignEnum.CenterCenter

    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' Turns on the message buttons together with the base actions. SelectLine later narrows
        ' Answer and ShowPreviousMsg for each row.
        btAnswer.Enabled = enable
        btDelete.Enabled = enable
        btShowPreviousMsg.Enabled = enable
        btPrintMessage.Enabled = enable
    End Sub

    ' Libère les éventuelles ressources utilisées par le dialogue
    Protected Overrides Sub CloseForm()
        ' The maps are emptied and released before the base class closes the form.
        imageMapTypeSender.Clear()
        imageMapTypeSender = Nothing
        imageMapStatus.Clear()
        imageMapStatus = Nothing
        MyBase.CloseForm()
    End Sub

    ' Rempli la grille de résultat
    Protected Overrides Function FillGrid() As Integer

        Dim rowIndex As Integer
        Dim gridRow As Row
        Dim msgMsg As String = ""
        Dim msgTypeEmetteur As slCommun.defs.TypeEmetteurEnum

        BeginDatabaseSearch()
        EndDatabaseSearch()

        Using destinataire As New dcMessageDataContext(slConnect.defs.gDBConfigMgr.cxString)

            ' The query is deferred. Count and For Each each run it against the database, so there
            ' are two round trips.
            Dim query = From m In destinataire.Message _
                       Where m.idPosteDest = MyPoste.PosteId

            Dim totalCount = query.Count

            ' With no messages, the text box is cleared and the row-dependent buttons are turned
            ' off before returning 0.
            If totalCount = 0 Then
                ClearMessage()
                Return (0)
            End If

            For Each f In query
                ' The fraction is taken before rowIndex goes up. With 4 messages the progress bar
                ' gets 0, 0.25, 0.5 and 0.75.
                StepProgressBar((rowIndex) / totalCount)
                rowIndex += 1

                gridRow = fgResult.Rows.Add()

                ' msgMsg and msgTypeEmetteur are reused for every row and read back after this
                ' call as the sender's name and type.
                slCommun.Utils.GetMessageSenderInfo(f.idPosteSend, msgMsg, msgTypeEmetteur)

                gridRow(colDef.id) = f.id
                gridRow(colDef.dateMsg) = f.dateMsg
                gridRow(colDef.idPrevMsg) = f.idPrevMessage
                gridRow(colDef.idSend) = f.idPosteSend
                gridRow(colDef.nomSend) = msgMsg
                gridRow(colDef.typeSender) = msgTypeEmetteur
                gridRow(colDef.read) = f.lu
                gridRow(colDef.title) = f.title
                gridRow(colDef.message) = f.message
            Next

            Return (totalCount)
        End Using
    End Function

    Protected Overrides Sub ChangeRowPosition()
        SelectLine()
    End Sub

    ''' <summary>
    ''' Flips the read flag currently shown in the grid cell and stores the new value.
    ''' </summary>
    Private Sub ChangeMessageStatus(ByVal r As Integer)
        MarkMessage(r, Not CBool(fgResult.Item(r, colDef.read)))
    End Sub

    ''' <summary>
    ''' Looks up the database record by the row's id and saves the new flag. The grid cell changes
    ''' only after SubmitChanges returns, so the icon matches what was saved. First throws if the
    ''' record no longer exists.
    ''' </summary>
    Private Sub MarkMessage(ByVal r As Integer, ByVal newStatus As Boolean)
        Using myData As New dcMessageDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim myRecord = (From f In myData.Message
                            Where f.id = CInt(fgResult.Item(r, colDef.id))
                           ).First()

            myRecord.lu = newStatus
            myData.SubmitChanges()
        End Using
        fgResult.Item(r, colDef.read) = newStatus
    End Sub

    Private Sub SelectLine()
        ' Static, so the value survives between calls. A repeated row-change on the same message
        ' does nothing, so it does not mark the message read again. The starting value of -1 lets
        ' the first selection go through.
        Static lastId As Integer = -1
        Dim row As Integer = fgResult.Row

        If lastId = CInt(fgResult.Item(row, colDef.id)) Then
            Exit Sub
        End If

        lastId = CInt(fgResult.Item(row, colDef.id))
        tbMessage.Text = CStr(fgResult.Item(row, colDef.message))
        If chkAutoMarkRead.Checked Then
            MarkMessage(row, True)
        End If

        ' Show-previous is enabled only when the row holds a previous-message id, that is, when
        ' the message is a reply.
        btShowPreviousMsg.Enabled = fgResult.Item(row, colDef.idPrevMsg) IsNot Nothing

        ' A sender id of 0 turns Answer off. CInt of an empty cell also gives 0, which turns it
        ' off too.
        btAnswer.Enabled = (CInt(fgResult.Item(row, colDef.idSend)) <> 0)

    End Sub

    Private Sub ClearMessage()
        tbMessage.Text = ""
        btShowPreviousMsg.Enabled = False
        btAnswer.Enabled = False
    End Sub

    Private Sub DeleteMessages()

        Dim nbDeleted As Integer = 0
        Dim r As Integer

        Using db As New dcMessageDataContext(slConnect.defs.gDBConfigMgr.cxString)

            ' delete all selected messages
            For r = 1 To fgResult.Rows.Count - 1
                If CBool(fgResult.Item(r, colDef.sel)) Then
                    nbDeleted += 1
                    db.Message.DeleteOnSubmit((From f In db.Message
                                               Where f.id = CInt(fgResult.Item(r, colDef.id))
                                            ).First())
                End If
            Next

            db.SubmitChanges()
        End Using

        ' The grid is rebuilt by a new search only when at least one row was deleted.
        If (nbDeleted <> 0) Then
            ProcessStartSearch()
        End If

    End Sub

    Private Sub AnswerMessage()
        Using frm As New frmMessageCreate
            ' The reply goes to the original sender and passes the current message id as its
            ' previous-message link. The title gets a "Re: " prefix, so "Stock" becomes "Re:
            ' Stock".
            frm.ShowDialog(CInt(fgResult.Item(fgResult.Row, colDef.idSend)), CInt(fgResult.Item(fgResult.Row, colDef.id)), CStr(fgResult.Item(fgResult.Row, colDef.nomSend)), "Re: " & CStr(fgResult.Item(fgResult.Row, colDef.title)))
        End Using

    End Sub

    ''' <summary>
    ''' Shared because opening a blank compose dialog uses no state from this form.
    ''' </summary>
    Private Shared Sub NewMessage()
        Using frmM As New frmMessageCreate
            frmM.ShowDialog()
        End Using
    End Sub

    ' Show the message from which the current visible message is the answer
    Private Sub ShowPreviousMessage()
        Dim myPrev As Message

        Using db As New dcMessageDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' FirstOrDefault gives Nothing when the original message has been deleted, so the else
            ' branch shows a warning instead of throwing.
            myPrev = db.Message.FirstOrDefault(Function(m) (m.id = CInt(fgResult.Item(fgResult.Row, colDef.idPrevMsg))))

            If Not myPrev Is Nothing Then
                Using frmM As New frmMessageCreate
                    frmM.ShowDialog(myPrev.dateMsg, myPrev.title, myPrev.message)
                End Using
            Else
                SyvozaMessage.Show(My.Resources.ErrorLeMessageDOrigineEstIntrouvable, My.Resources.ErrorIlAProbablementEteEfface, My.Resources.TitleMessagerie, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Exclamation)
            End If
        End Using
    End Sub

    ' Print the currently selected message
    Private Sub PrintMessage()
        ' Prints the row under the cursor. The body comes from tbMessage, which holds the text of
        ' the message last selected.
        Dim row As C1.Win.C1FlexGrid.Row = fgResult.Rows(fgResult.Row)

        Using report As New CGridPrinter
            report.AddTitle(CStr(row(colDef.title)))
            report.DefaultLineSpacing = "1mm"

            ' The header is a two-column table with labels on the left at 15% of the width and
            ' values on the right. Its rows are the received date and the sender name.
            Dim tbl As RenderTable = report.PrepareHeaderTable()
            With tbl
                .Cols.Count = 2
                .Cols(0).Width = New Unit("15%parent")

                report.AddTableText(tbl, 0, 0, "Reçu le", CGridPrinter.PrintStyleEnum.PrintStyleLabelLeft, False)
                report.AddTableText(tbl, 0, 1, CStr(row(colDef.dateMsg)), CGridPrinter.PrintStyleEnum.PrintStyleNone, False)

                report.AddTableText(tbl, 1, 0, "De", CGridPrinter.PrintStyleEnum.PrintStyleLabelLeft, False)
                report.AddTableText(tbl, 1, 1, CStr(row(colDef.nomSend)), CGridPrinter.PrintStyleEnum.PrintStyleNone, False)
            End With
            report.AddElement(tbl)
            report.AddText("")
            report.AddText(tbMessage.Text)

            ' The print preview setting comes from the workstation configuration.
            report.LaunchPrintDoc(My.Resources.TitleMessagerie, MyPoste.DispPrintPrev, 1)
        End Using
    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        DeleteMessages()
    End Sub

    Private Sub btShowPreviousMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btShowPreviousMsg.Click
        ShowPreviousMessage()
    End Sub

    Private Sub btAnswer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnswer.Click
        AnswerMessage()
    End Sub

    Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNew.Click
        NewMessage()
    End Sub

    Private Sub btPrintMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintMessage.Click
        PrintMessage()
    End Sub


    ' Double click : look for actual column, and do proper processing
    Protected Overrides Sub DoubleClickGrid(ByVal r As Integer, ByVal c As Integer)
        ' Only the read column inside the data rows reacts. Header rows and cells outside the data
        ' range are ignored.
        If c = colDef.read AndAlso r >= firstDataRow AndAlso r <= lastDataRow Then
            ChangeMessageStatus(r)
        End If
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        MyBase.SaveDialogOptions()
        ' Saves the auto-mark-read checkbox along with the base dialog options.
        gDialogOptMgr.SetOption(Me, chkAutoMarkRead)
    End Sub

    ' Load the user-defined dialog console options values from the configuration file and update dialog
    Protected Overrides Sub LoadDialogOptions()
        MyBase.LoadDialogOptions()
        ' Restores the auto-mark-read checkbox after the base options have been loaded. SelectLine
        ' reads it to decide whether to mark a message as read.
        gDialogOptMgr.GetOption(Me, chkAutoMarkRead, True)
    End Sub

End Class
