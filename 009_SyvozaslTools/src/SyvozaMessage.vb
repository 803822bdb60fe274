''' <summary>
''' The program's message box: a text (up to three paragraphs), a title, French buttons and an icon.
''' </summary>
Public NotInheritable Class SyvozaMessage

    Private Sub New()
    End Sub

    Public Shared Function Show(ByVal text As String, Optional ByVal caption As String = "", Optional ByVal buttons As SyvozaMessageBoxButtons = SyvozaMessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
        Return ShowMessage(New String() {text}, caption, buttons, icon)
    End Function

    ''' <summary>
    ''' A message followed by a second paragraph (details or the question asked).
    ''' </summary>
    Public Shared Function Show(ByVal text As String, ByVal text2 As String, ByVal caption As String, Optional ByVal buttons As SyvozaMessageBoxButtons = SyvozaMessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
        Return ShowMessage(New String() {text, text2}, caption, buttons, icon)
    End Function

    ''' <summary>
    ''' A message, its details and the question asked, each in its own paragraph.
    ''' </summary>
    Public Shared Function Show(ByVal text As String, ByVal text2 As String, ByVal text3 As String, ByVal caption As String, Optional ByVal buttons As SyvozaMessageBoxButtons = SyvozaMessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
        Return ShowMessage(New String() {text, text2, text3}, caption, buttons, icon)
    End Function

    Private Shared Function ShowMessage(ByVal texts As String(), ByVal caption As String, ByVal buttons As SyvozaMessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        ' Null or empty paragraphs are dropped before joining. For example, Show("A", "", "C")
        ' shows "A", one blank line, then "C". If every paragraph is empty, the box shows no text.
        Dim lines As New List(Of String)
        For Each t As String In texts
            If Not String.IsNullOrEmpty(t) Then lines.Add(t)
        Next
        ' Using disposes the form after ShowDialog returns. The result of the button that closed
        ' it is passed back to the caller.
        Using frm As New frmSyvozaMessage(String.Join(vbCrLf & vbCrLf, lines.ToArray), caption, buttons, icon)
            Return frm.ShowDialog()
        End Using
    End Function

End Class

''' <summary>
''' Window of SyvozaMessage, laid out from its text.
''' </summary>
Friend Class frmSyvozaMessage
    Inherits Form

    Private Const TextWidth As Integer = 420

    Public Sub New(ByVal text As String, ByVal caption As String, ByVal buttons As SyvozaMessageBoxButtons, ByVal icon As MessageBoxIcon)
        Me.Text = caption
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = defs.gDialogsBackColor
        ' Set before the text is measured, so the measurement uses the same font the label draws
        ' with.
        Me.Font = SystemFonts.MessageBoxFont
        Me.Name = "frmSyvozaMessage"

        Dim left As Integer = 12
        Dim img As Image = GetIconImage(icon)
        If img IsNot Nothing Then
            Dim pbIcon As New PictureBox With {.Name = "pbIcon", .Image = img, .Location = New Point(12, 12), .Size = New Size(32, 32), .SizeMode = PictureBoxSizeMode.CenterImage}
            Controls.Add(pbIcon)
            ' With an icon, the text starts at 56 (icon at 12, 32 wide, plus a 12-pixel gap);
            ' without one it starts at 12.
            left = 56
        End If

        ' Measured with word wrapping at a width of up to 420, so long text grows downward. The
        ' label is at least 200 by 32, plus 4 pixels in each direction.
        Dim textSize As Size = TextRenderer.MeasureText(If(text, ""), Me.Font, New Size(TextWidth, 0), TextFormatFlags.WordBreak)
        Dim lblMessage As New Label With {.Name = "lblMessage", .Text = text, .Location = New Point(left, 14), .Size = New Size(Math.Max(textSize.Width, 200) + 4, Math.Max(textSize.Height, 32) + 4), .TabIndex = 10}
        Controls.Add(lblMessage)

        Dim btnDefs As New List(Of KeyValuePair(Of String, DialogResult))
        Dim defaultIndex As Integer = 0
        Select Case buttons
            Case SyvozaMessageBoxButtons.OKCancel
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtOK, DialogResult.OK))
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtAnnuler, DialogResult.Cancel))
            Case SyvozaMessageBoxButtons.YesNo, SyvozaMessageBoxButtons.NoYes
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtOui, DialogResult.Yes))
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtNon, DialogResult.No))
                ' NoYes shows Yes then No, like YesNo, but makes No (index 1) the default button.
                If buttons = SyvozaMessageBoxButtons.NoYes Then defaultIndex = 1
            Case SyvozaMessageBoxButtons.YesNoCancel, SyvozaMessageBoxButtons.NoYesCancel
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtOui, DialogResult.Yes))
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtNon, DialogResult.No))
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtAnnuler, DialogResult.Cancel))
                If buttons = SyvozaMessageBoxButtons.NoYesCancel Then defaultIndex = 1
            Case SyvozaMessageBoxButtons.AbortRetryIgnore
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtInterrompre, DialogResult.Abort))
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtReessayer, DialogResult.Retry))
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtIgnorer, DialogResult.Ignore))
            Case Else
                btnDefs.Add(New KeyValuePair(Of String, DialogResult)(My.Resources.TxtOK, DialogResult.OK))
        End Select

        Dim contentWidth As Integer = lblMessage.Right + 12
        ' Each button is 80 wide with a 7-pixel gap (a pitch of 87), plus a 12-pixel margin.
        Dim buttonsWidth As Integer = btnDefs.Count * 87 + 12
        Dim width As Integer = Math.Max(contentWidth, buttonsWidth)
        ' 44 is the icon's bottom (12 + 32), so the buttons stay below the icon even for a single
        ' short line.
        Dim top As Integer = Math.Max(lblMessage.Bottom, 44) + 14
        ' Buttons are right-aligned. With three buttons, buttonsWidth is 273; a label ending at
        ' 470 makes width 482, and x starts at 221, giving buttons at 221, 308 and 395. When the
        ' buttons are wider than the text, width equals buttonsWidth and x is 12.
        Dim x As Integer = width - buttonsWidth + 12
        For i As Integer = 0 To btnDefs.Count - 1
            ' The name comes from the result, e.g. "btYes". The buttons take TabIndex 0 and up,
            ' ahead of the label's 10.
            Dim bt As New Button With {.Name = "bt" & btnDefs(i).Value.ToString, .Text = btnDefs(i).Key, .DialogResult = btnDefs(i).Value, .Location = New Point(x, top), .Size = New Size(80, 25), .TabIndex = i, .UseVisualStyleBackColor = True}
            Controls.Add(bt)
            If i = defaultIndex Then Me.AcceptButton = bt
            ' Esc maps to the Cancel button, or to the button of a one-button box. YesNo, NoYes
            ' and AbortRetryIgnore have neither, so Esc does nothing there.
            If btnDefs(i).Value = DialogResult.Cancel OrElse btnDefs.Count = 1 Then Me.CancelButton = bt
            x += 87
        Next
        ' 37 is the button height (25) plus a 12-pixel margin.
        Me.ClientSize = New Size(width, top + 37)
    End Sub

    Private Shared Function GetIconImage(ByVal icon As MessageBoxIcon) As Image
        ' Some MessageBoxIcon members share values: Hand and Stop equal Error, Warning equals
        ' Exclamation, and Asterisk equals Information. Those members get the same images, while
        ' None and any other value get no picture.
        Select Case icon
            Case MessageBoxIcon.Error
                Return SystemIcons.Error.ToBitmap
            Case MessageBoxIcon.Exclamation
                Return SystemIcons.Warning.ToBitmap
            Case MessageBoxIcon.Question
                Return SystemIcons.Question.ToBitmap
            Case MessageBoxIcon.Information
                Return SystemIcons.Information.ToBitmap
            Case Else
                Return Nothing
        End Select
    End Function

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Without this, tab order would focus the first button. AcceptButton is always set,
        ' because defaultIndex is 1 only where at least two buttons exist, so the default button
        ' (e.g. No for NoYes) receives focus.
        If Me.AcceptButton IsNot Nothing Then CType(Me.AcceptButton, Button).Focus()
    End Sub

End Class
