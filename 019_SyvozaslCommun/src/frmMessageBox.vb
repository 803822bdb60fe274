''' <summary>
''' Question box whose Yes and No buttons carry the caller's own words (YesText, NoText), e.g.
''' "Ajouter" / "Écraser". The answer is the DialogResult of the button pressed.
''' </summary>
Public Class frmMessageBox
    Inherits Form

    Private pbIcon As New PictureBox With {.Location = New Point(12, 12), .Size = New Size(32, 32)}
    ''' <summary>
    ''' MaximumSize of 380 wide and 0 high makes the label wrap long text at 380 pixels and grow
    ''' downward without a height limit, which ShowDialog reads back through PreferredSize to size
    ''' the form.
    ''' </summary>
    Private lblMessage As New Label With {.Location = New Point(56, 12), .AutoSize = True, .MaximumSize = New Size(380, 0)}
    ''' <summary>
    ''' Docked at the bottom and flowing right to left, so the first button added sits at the right
    ''' edge; AddButtons relies on this to lay the buttons out in reading order.
    ''' </summary>
    Private pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(6)}

    ''' <summary>
    ''' Captions of the Yes, No, OK and Cancel buttons; set them before ShowDialog, since ButtonText
    ''' reads them only when the buttons are built.
    ''' </summary>
    Public YesText As String = "Oui"
    Public NoText As String = "Non"
    Public OKText As String = "OK"
    Public CancelText As String = "Annuler"

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Controls.Add(pbIcon)
        Controls.Add(lblMessage)
        Controls.Add(pnlButtons)
    End Sub

    ''' <summary>
    ''' Shows a single OK button and no icon.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal text As String, ByVal caption As String) As DialogResult
        Return ShowDialog(text, caption, SyvozaMessageBoxButtons.OK, MessageBoxIcon.None)
    End Function

    Public Overloads Function ShowDialog(ByVal text As String, ByVal caption As String, ByVal buttons As SyvozaMessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Me.Text = caption
        lblMessage.Text = text
        pbIcon.Image = GetIcon(icon)
        ' Clearing first lets one instance be shown again with other buttons without keeping those
        ' of the previous call.
        pnlButtons.Controls.Clear()
        ' The panel flows right to left, so the last button added is the leftmost.
        Select Case buttons
            Case SyvozaMessageBoxButtons.OKCancel
                AddButtons(DialogResult.OK, DialogResult.Cancel)
            Case SyvozaMessageBoxButtons.YesNo
                AddButtons(DialogResult.Yes, DialogResult.No)
            ' NoYes puts No first, so No is the leftmost button and the one Enter presses.
            Case SyvozaMessageBoxButtons.NoYes
                AddButtons(DialogResult.No, DialogResult.Yes)
            Case SyvozaMessageBoxButtons.YesNoCancel
                AddButtons(DialogResult.Yes, DialogResult.No, DialogResult.Cancel)
            Case SyvozaMessageBoxButtons.NoYesCancel
                AddButtons(DialogResult.No, DialogResult.Yes, DialogResult.Cancel)
            Case SyvozaMessageBoxButtons.AbortRetryIgnore
                AddButtons(DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore)
            Case Else
                AddButtons(DialogResult.OK)
        End Select
        ' Example: a label 200 by 15 gives a width of max(300, 280) = 300 and a height of max(56,
        ' 39) + 40 = 96; the 80 covers the 56 pixels left of the label plus a right margin.
        ClientSize = New Size(Math.Max(300, lblMessage.PreferredSize.Width + 80), Math.Max(56, lblMessage.PreferredSize.Height + 24) + pnlButtons.Height)
        ' Each button carries its DialogResult, so pressing one closes the form and that value is
        ' returned here.
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Adds the buttons in reading order; the first one is the default button.
    ''' </summary>
    Private Sub AddButtons(ByVal ParamArray results() As DialogResult)
        ' Looping from the last result back to the first, with the right-to-left panel, leaves
        ' results(0) leftmost; e.g. Yes, No, Cancel shows as Yes, No, Cancel from left to right
        ' with Yes as AcceptButton.
        For i As Integer = results.Length - 1 To 0 Step -1
            Dim bt As New Button With {.DialogResult = results(i), .Text = ButtonText(results(i)), .AutoSize = True, .MinimumSize = New Size(80, 25)}
            pnlButtons.Controls.Add(bt)
            If i = 0 Then AcceptButton = bt
            ' Esc maps to the Cancel button, or to the lone button when there is only one, so Esc
            ' on an OK box returns OK.
            If results(i) = DialogResult.Cancel OrElse results.Length = 1 Then CancelButton = bt
        Next
    End Sub

    Private Function ButtonText(ByVal result As DialogResult) As String
        Select Case result
            Case DialogResult.Yes : Return YesText
            Case DialogResult.No : Return NoText
            Case DialogResult.Cancel : Return CancelText
            ' Abort, Retry and Ignore have fixed captions, unlike the four that come from the
            ' public fields.
            Case DialogResult.Abort : Return "Abandonner"
            Case DialogResult.Retry : Return "Réessayer"
            Case DialogResult.Ignore : Return "Ignorer"
            ' OK and any other result take OKText.
            Case Else : Return OKText
        End Select
    End Function

    Private Shared Function GetIcon(ByVal icon As MessageBoxIcon) As Image
        Select Case icon
            Case MessageBoxIcon.Question : Return SystemIcons.Question.ToBitmap()
            Case MessageBoxIcon.Error : Return SystemIcons.Error.ToBitmap()
            Case MessageBoxIcon.Warning : Return SystemIcons.Warning.ToBitmap()
            Case MessageBoxIcon.Information : Return SystemIcons.Information.ToBitmap()
            ' With no icon the picture box stays empty, but the label keeps its place at x = 56.
            Case Else : Return Nothing
        End Select
    End Function
End Class
