' Lets a user write a message and send it either to one fixed recipient or to the stations ticked
' in a grid, or shows an existing message read-only. The ShowDialog overload that is called sets
' the mode: a nonzero destination id hides the station panel, and the dated overload also hides
' the send button. On load the grid is filled only when no destination is set, and the two
' checkboxes filter it. SendMessages checks the text, runs "AddMessage" once per recipient and can
' print a summary. Sending by button or F8 closes the dialog with OK once at least one message was
' stored.
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports System.ComponentModel
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports System.Drawing.Printing
Imports C1.C1Preview
Public Class frmMessageCreate
    ''' <summary>
    ''' Zero means recipients come from the grid; any other value sends to that single id and skips
    ''' loading the grid.
    ''' </summary>
    Dim idDest As Integer
    Dim nomDest As String = ""
    ''' <summary>
    ''' Zero is sent as DBNull, so the new message points to no earlier message.
    ''' </summary>
    Dim idPrevMessage As Integer

    Public Overloads Function ShowDialog() As DialogResult
        ' Leaves every field at its default, so idDest stays 0 and the grid mode is used.
        MyBase.HelpIndex = HelpPage.HlpMessageNew
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' The panel is hidden here, so the form narrows by the panel's width to avoid leaving an empty
    ''' gap.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal idDest As Integer, ByVal idPrevMessage As Integer, ByVal nomDest As String, ByVal title As String) As DialogResult
        Me.idDest = idDest
        Me.nomDest = nomDest
        Me.idPrevMessage = idPrevMessage
        tbTitle.Text = title

        Me.pnlPostes.Visible = False
        Me.Width -= Me.pnlPostes.Width
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Hiding btSend also blocks the F8 path, because the KeyDown handler only sends when the
    ''' button is visible.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal dateMsg As Date, ByVal title As String, ByVal message As String) As DialogResult
        Me.pnlPostes.Visible = False
        Me.Width -= Me.pnlPostes.Width
        Me.btSend.Visible = False
        Me.btCancel.Text = My.Resources.TxtFermer
        Me.Text = My.Resources.TxtDateMessageDu & dateMsg.ToShortDateString

        tbTitle.Text = title
        tbMessage.Text = message

        Return MyBase.ShowDialog()
    End Function

    Private Sub frmMessageCreate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.SetIcon(My.Resources.mail_16)

        If idDest = 0 Then FillGrid()
    End Sub

    Private Sub FillGrid()
        ' With a current station, only rows with no idMag or with an idMag linked to this station
        ' through magView are loaded; without one, every row is loaded.
        If MyPoste IsNot Nothing Then
            Dim fc As New FilterConditions
            fc.Add(New FilterCondition(DSPoste, dvPoste.TableViewName, "idMag IS NULL or idMag in (select idMag from magView where idPoste=" & MyPoste.PosteId & ")"))
            DSPoste.Fill(fc, False)
        Else
            DSPoste.Fill()
        End If

        ' Clears the sel column so that no station starts ticked.
        For i As Integer = 0 To dvPoste.Count - 1
            dvPoste(i).Item("sel") = False
        Next
        fgPostes.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Returns False when both boxes are unchecked, and the caller then re-ticks the box just
    ''' cleared. For example, Caisses off and Detail on gives "idMag is NULL", while both on gives
    ''' an empty filter that shows all rows.
    ''' </summary>
    Private Function ChangeSelection() As Boolean
        If chkCaisses.Checked = False And chkDetail.Checked = False Then
            Return False
        End If

        Dim sel As String

        If chkCaisses.Checked = False Then
            sel = "idMag is NULL"
        ElseIf chkDetail.Checked = False Then
            sel = "not idMag is NULL"
        Else
            sel = ""
        End If

        dvPoste.RowFilter = sel

        Return True
    End Function

    ''' <summary>
    ''' Returns how many messages were stored, or 0 after a validation error or an empty selection;
    ''' callers treat any nonzero count as True.
    ''' </summary>
    Private Function SendMessages() As Integer
        If tbTitle.Text = "" Then
            SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUnSujet, My.Resources.TitleMessage, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End If

        If tbMessage.Text = "" Then
            SyvozaMessage.Show(My.Resources.ErrorVousDevezEntrerUnTexteDeMessage, My.Resources.TitleMessage, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End If

        Dim count As Integer = 0

        ' One procedure object is reused: all parameters are set once, and in grid mode only
        ' idPosteDest changes for each ticked row.
        Using pe As New cProcExec("AddMessage")
            pe.AddParam("idPosteDest", idDest)
            If MyPoste Is Nothing Then
                pe.AddParam("idPosteSend", 0)
            Else
                pe.AddParam("idPosteSend", MyPoste.PosteId)
            End If
            If idPrevMessage = 0 Then
                pe.AddParam("idPrevMessage", DBNull.Value)
            Else
                pe.AddParam("idPrevMessage", idPrevMessage)
            End If

            pe.AddParam("title", tbTitle.Text)
            pe.AddParam("message", tbMessage.Text)
            pe.AddParam("msgDate", Now)

            If idDest <> 0 Then
                pe.Exec()
                count = 1
            Else
                ' Row 0 is the grid's header row, so data rows start at 1.
                For i As Integer = 1 To fgPostes.Rows.Count - 1
                    If CBool(fgPostes(i, "sel")) Then
                        count += 1
                        pe.ChangeParamValue("idPosteDest", fgPostes(i, "id"))
                        pe.Exec()
                    End If
                Next
            End If

            ' A count of 0 only happens in grid mode when no row is ticked, so nothing was
            ' executed.
            If count = 0 Then
                SyvozaMessage.Show(My.Resources.ErrorVousDevezAuMoinsSelectionnerUnPostePourLEnvoiDuMessage, My.Resources.TitleMessage, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 0
            End If
        End Using

        ' The messages are already stored at this point, so answering No still returns the count.
        If SyvozaMessage.Show(My.Resources.TxtVoulezVousImprimerCeMessage, My.Resources.TitleMessage, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Using cgp As New CGridPrinter
                cgp.AddTitle(tbTitle.Text)
                cgp.DefaultLineSpacing = "1mm"
                Dim tbl As RenderTable = cgp.PrepareHeaderTable
                tbl.Cols.Count = 2
                tbl.Cols(0).Width = New Unit("15%parent")
                cgp.AddTableText(tbl, 0, 0, My.Resources.TxtEnvoyeLe, CGridPrinter.PrintStyleEnum.Bold, False)
                cgp.AddTableText(tbl, 0, 1, Now.ToShortDateString & My.Resources.TxtAQuelleHeure & Now.ToShortTimeString, CGridPrinter.PrintStyleEnum.None, False)
                cgp.AddTableText(tbl, 1, 0, My.Resources.TxtAQui, CGridPrinter.PrintStyleEnum.Bold, False)
                ' In grid mode the recipient text is built from the ticked rows' descriptions
                ' joined with "; ", replacing nomDest.
                If idDest = 0 Then
                    Dim sep As New cStringSeparator("; ")
                    For i As Integer = 1 To fgPostes.Rows.Count - 1
                        If CBool(fgPostes(i, "sel")) Then
                            sep.AddElement(fgPostes(i, "description"))
                        End If
                    Next
                    nomDest = sep.Build
                End If
                cgp.AddTableText(tbl, 1, 1, nomDest, CGridPrinter.PrintStyleEnum.None, False)
                cgp.AddElement(tbl)
                cgp.AddText("")
                cgp.AddText(tbMessage.Text)
                cgp.LaunchPrintDoc(My.Resources.TitleMessage, True, 1)
            End Using
        End If

        Return count
    End Function

    Private Sub chkCaisses_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCaisses.CheckedChanged
        ' Ignores changes made before the form is shown, so the filter only reacts to the user.
        If Me.Visible Then
            If Not ChangeSelection() Then
                chkCaisses.Checked = True
            End If
        End If
    End Sub

    Private Sub chkDetail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDetail.CheckedChanged
        If Me.Visible Then
            If Not ChangeSelection() Then
                chkDetail.Checked = True
            End If
        End If
    End Sub

    Private Sub btSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSend.Click
        ' The Integer is converted to Boolean, so any nonzero count closes the dialog with OK.
        If SendMessages() Then Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSelectAll.Click
        For i As Integer = 1 To fgPostes.Rows.Count - 1
            fgPostes(i, "sel") = True
        Next
    End Sub

    Private Sub btCleanSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCleanSelection.Click
        For i As Integer = 1 To fgPostes.Rows.Count - 1
            fgPostes(i, "sel") = False
        Next
    End Sub

    Private Sub frmMessageCreate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F8 works as a shortcut for the send button and only acts when that button is enabled and
        ' visible; focus moves to the button first.
        If e.KeyCode = Keys.F8 Then
            If btSend.Enabled AndAlso btSend.Visible Then
                Me.ActiveControl = btSend

                If SendMessages() Then Me.DialogResult = DialogResult.OK
            End If
        End If
    End Sub
End Class
