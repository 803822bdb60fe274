' Lists the messages sent from the current workstation in a read-only grid, newest first, and
' shows the selected message's text in tbMessage. FillGrid queries the message table, works out
' each recipient's name and kind, and writes one row per message into the columns indexed by
' colDef. PostInitializeDialog attaches image maps so that the recipient-kind and read-flag cells
' show icons. A row change calls SelectLine, which loads the message text, and PrintMessage builds
' a report from the current row plus that text.
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect.defs
Imports Syvoza.slCommun

Public Class frmMessageSent
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' The descriptors must stay in the same order as colDef, because colDef values are used as
    ''' column indexes. Reordering only one of the two lists would put values under the wrong
    ''' headers.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From { _
                                                       New cGridColDesc("id", cGridColDesc.gridColType.excluded_column, 1), _
                                                       New cGridColDesc("  ", GetType(Object)), _
                                                       New cGridColDesc(My.Resources.ButtonEtat, GetType(Object)), _
                                                       New cGridColDesc(My.Resources.TitleDate, cGridColDesc.gridColType.DateColumn), _
                                                       New cGridColDesc("Envoyé à", cGridColDesc.gridColType.stringColumn), _
                                                       New cGridColDesc(My.Resources.TitleTitre, cGridColDesc.gridColType.stringColumn, 8), _
                                                       New cGridColDesc("msg", cGridColDesc.gridColType.stringColumn, 1) _
                                                        }

    Public Sub New()
        Me.InitializeComponent()
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.CurrentAlways
        Me.fgAllowEdit = False
        Me.hasTotalRow = False
        Me.ColList = myColList
        Me.handleRowColChange = False

        Me.SetIcon(My.Resources.mail_read_16)

    End Sub

    ' Image maps for the grid columns
    Private imageMapTypeSender As New Hashtable
    ''' <summary>
    ''' Keyed by Boolean so that it matches the m.lu value FillGrid stores in the read column.
    ''' </summary>
    Private imageMapStatus As New Hashtable
    ''' <summary>
    ''' Admin is also used for recipients that cannot be found.
    ''' </summary>
    Private Enum TypeDestEnum
        Admin
        Detail
        Caisse
    End Enum

    ''' <summary>
    ''' Each value is a grid column index. lastCol equals the column count, 7.
    ''' </summary>
    Public Enum colDef
        id
        typeDest
        read
        dateMsg
        nomDest
        title
        message

        lastCol
    End Enum

    Protected Overrides Sub PostInitializeDialog()
        ' The keys are enum values because FillGrid stores a TypeDestEnum in each typeDest cell. A
        ' value with no key would show no icon.
        Me.imageMapTypeSender.Add(TypeDestEnum.Admin, My.Resources.admin_16)
        Me.imageMapTypeSender.Add(TypeDestEnum.Detail, My.Resources.Detail_16)
        Me.imageMapTypeSender.Add(TypeDestEnum.Caisse, My.Resources.Caisse_16)
        Me.fgResult.Cols(colDef.typeDest).ImageMap = imageMapTypeSender
        ' With ImageAndText off, the cell shows only the icon and not the enum value.
        Me.fgResult.Cols(colDef.typeDest).ImageAndText = False
        Me.fgResult.Cols(colDef.typeDest).ImageAlign = ImageAlignEnum.CenterCenter


        ' An unread message (False) shows the closed envelope and a read one shows the open
        ' envelope.
        Me.imageMapStatus.Add(False, My.Resources.mailclose_16)
        Me.imageMapStatus.Add(True, My.Resources.mailopen_16)
        Me.fgResult.Cols(colDef.read).ImageMap = imageMapStatus
        Me.fgResult.Cols(colDef.read).ImageAndText = False
        Me.fgResult.Cols(colDef.read).ImageAlign = ImageAlignEnum.CenterCenter

    End Sub

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        ' The print button is enabled and disabled together with the base form's action buttons.
        Me.btPrintMessage.Enabled = enable
    End Sub

    Protected Overrides Sub CloseForm()
        ' Both maps are emptied and their references dropped before the base form closes.
        Me.imageMapTypeSender.Clear()
        Me.imageMapTypeSender = Nothing
        Me.imageMapStatus.Clear()
        Me.imageMapStatus = Nothing
        MyBase.CloseForm()
    End Sub


    Protected Overrides Function FillGrid() As Integer
        Dim recCount As Integer
        Dim rec As Integer
        Dim gridRow As Row

        BeginDatabaseSearch()

        EndDatabaseSearch()

        Using dc As New dcMessageDataContext(gDBConfigMgr.cxString)
            ' Only messages whose sender is this workstation are kept. Descending date puts the
            ' newest first.
            Dim queryRes = From m In dc.Message _
                Where m.idPosteSend = MyPoste.PosteId _
                Order By m.dateMsg Descending

            ' Count runs the query once as a count. When it is zero, the text box is cleared and 0
            ' is returned with no rows added.
            recCount = queryRes.Count
            If (recCount = 0) Then
                ClearMessage()
                Return 0
            End If
            For Each m In queryRes
                ' rec counts the rows already added, so the fraction runs from 0 up to just below
                ' 1. Integer division with / yields a Double in VB, so row 5 of 20 gives 0.25.
                StepProgressBar(rec / recCount)

                gridRow = Me.fgResult.Rows.Add
                Dim nomDest As String
                Dim typeDest As frmMessageSent.TypeDestEnum
                ' A destination id of 0 is shown as the administrator.
                If (m.idPosteDest = 0) Then
                    nomDest = My.Resources.TxtAdministrateur
                    typeDest = frmMessageSent.TypeDestEnum.Admin
                Else
                    ' This runs one extra database lookup per message.
                    Dim destPoste As Poste = dc.Postes.FirstOrDefault(Function(p As Poste) p.id = m.idPosteDest)

                    ' An id with no matching station row gets a placeholder name and the admin
                    ' icon.
                    If (destPoste Is Nothing) Then
                        nomDest = "?????"
                        typeDest = frmMessageSent.TypeDestEnum.Admin
                    Else
                        nomDest = destPoste.description
                        ' A station without idMag is shown as Detail, and one with idMag is shown
                        ' as Caisse.
                        If (destPoste.idMag Is Nothing) Then
                            typeDest = frmMessageSent.TypeDestEnum.Detail
                        Else
                            typeDest = frmMessageSent.TypeDestEnum.Caisse

                        End If

                    End If
                End If

                gridRow(frmMessageSent.colDef.id) = m.id
                gridRow(frmMessageSent.colDef.dateMsg) = m.dateMsg
                gridRow(frmMessageSent.colDef.nomDest) = nomDest
                gridRow(frmMessageSent.colDef.typeDest) = typeDest
                gridRow(frmMessageSent.colDef.read) = m.lu
                gridRow(frmMessageSent.colDef.title) = m.title
                gridRow(frmMessageSent.colDef.message) = m.message

                rec += 1
            Next
            Return recCount
        End Using
    End Function

    Protected Overrides Sub ChangeRowPosition()
        SelectLine()
    End Sub
    Private Sub SelectLine()
        ' Static keeps the last loaded id between calls. It starts at -1, so the first selection
        ' always loads. Moving back to the same message leaves tbMessage untouched.
        Static selId As Integer = -1
        Dim curR As Integer


        curR = Me.fgResult.Row

        If (selId = CInt(Me.fgResult(curR, frmMessageSent.colDef.id))) Then
            Exit Sub
        End If
        selId = CInt(Me.fgResult(curR, frmMessageSent.colDef.id))
        Me.tbMessage.Text = CStr(Me.fgResult(curR, frmMessageSent.colDef.message))


    End Sub

    Private Sub ClearMessage()
        Me.tbMessage.Text = ""
    End Sub

    ' Create new message
    Private Shared Sub NewMessage()
        ' The dialog is modal and is disposed when it closes. This grid is not refilled
        ' afterwards.
        Using dmsg = New frmMessageCreate
            dmsg.ShowDialog()
        End Using
    End Sub

    ' Print a message
    Private Sub PrintMessage()

        Dim gridRow As Row

        ' Title, date and recipient come from the current grid row. The body comes from tbMessage,
        ' which SelectLine filled for that row.
        gridRow = Me.fgResult.Rows(Me.fgResult.Row)

        Using rpt As New CGridPrinter

            rpt.AddTitle(CStr(gridRow(frmMessageSent.colDef.title)))
            rpt.DefaultLineSpacing = "1mm"


            ' with new table to define destinataire and date
            Dim tble As C1.C1Preview.RenderTable
            tble = rpt.PrepareHeaderTable()
            ' The header table has two columns: bold labels in a column 15% wide, and values in
            ' the other column.
            tble.Cols.Count = 2
            tble.Cols(0).Width = New C1.C1Preview.Unit("15%parent")
            rpt.AddTableText(tble, 0, 0, "Envoyé le", CGridPrinter.PrintStyleEnum.bold, False)
            rpt.AddTableText(tble, 0, 1, CStr(gridRow(frmMessageSent.colDef.dateMsg)), CGridPrinter.PrintStyleEnum.normal, False)
            rpt.AddTableText(tble, 1, 0, "A", CGridPrinter.PrintStyleEnum.bold, False)
            rpt.AddTableText(tble, 1, 1, CStr(gridRow(frmMessageSent.colDef.nomDest)), CGridPrinter.PrintStyleEnum.normal, False)
            rpt.AddElement(tble)

            'header line
            rpt.AddText("")

            ' message body
            rpt.AddText(Me.tbMessage.Text)

            ' Launch preview
            rpt.LaunchPrintDoc(My.Resources.TitleMessagerie, MyPoste.DispPrintPrev, 1)

        End Using

    End Sub

    ''' <summary>
    ''' Opens the message-creation dialog.
    ''' </summary>
    Private Sub btNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        NewMessage()
    End Sub

    ''' <summary>
    ''' Prints the message in the current row.
    ''' </summary>
    Private Sub btPrintMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintMessage.Click
        PrintMessage()
    End Sub

End Class
