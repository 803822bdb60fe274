''' <summary>
''' Base of the multiple-choice dialogs: a checked list of ListItem entries and "all" (no
''' filtering). Derived forms fill lstItems and save the choice in ValidateSelection.
''' </summary>
Public Class frmChkList
    Inherits Form

    ''' <summary>
    ''' Ticking or unticking it drives SelectAllItems, and unchecking any single entry unticks it
    ''' again (ListSelectionChanged), so it stays ticked only while no entry has been unchecked
    ''' since.
    ''' </summary>
    Protected WithEvents chkAll As CheckBox
    Protected WithEvents lstItems As CheckedListItemBox
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button
    Protected tTip As ToolTip

    Private baseComponents As System.ComponentModel.IContainer

    Public Sub New()
        baseComponents = New System.ComponentModel.Container
        tTip = New ToolTip(baseComponents)
        chkAll = New CheckBox With {.Name = "chkAll", .Text = "Tous", .Location = New Point(12, 9), .Size = New Size(276, 20), .TabIndex = 0}
        ' Entries are shown by their Value text and identified by ID; IntegralHeight is off so the
        ' list can stretch with the form through its four anchors.
        lstItems = New CheckedListItemBox With {.Name = "lstItems", .Location = New Point(12, 32), .Size = New Size(276, 274), .IntegralHeight = False, .DisplayMember = "Value", .ValueMember = "ID", .TabIndex = 1, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        ' btOK has no DialogResult of its own: btOK_Click sets OK only after ValidateSelection has
        ' run, so a derived form saves the choice before the dialog closes.
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .Location = New Point(132, 312), .Size = New Size(75, 25), .TabIndex = 2, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(213, 312), .Size = New Size(75, 25), .TabIndex = 3, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .UseVisualStyleBackColor = True}
        Me.ClientSize = New Size(300, 349)
        Controls.AddRange(New Control() {chkAll, lstItems, btOK, btCancel})
        Me.Name = "frmChkList"
        Me.Text = "Sélection"
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    ''' <summary>
    ''' Number of entries checked.
    ''' </summary>
    Public Overridable ReadOnly Property Count() As Integer
        Get
            Return lstItems.CheckedItems.Count
        End Get
    End Property

    ''' <summary>
    ''' The entries checked.
    ''' </summary>
    Public ReadOnly Property Result() As List(Of ListItem)
        Get
            Return lstItems.CheckedListItems
        End Get
    End Property

    ''' <summary>
    ''' Saves the choice when OK is pressed.
    ''' </summary>
    Protected Overridable Sub ValidateSelection()
    End Sub

    ''' <summary>
    ''' An entry is being checked (checkAdded) or unchecked: OK is allowed when something is chosen.
    ''' </summary>
    Protected Overridable Sub ListSelectionChanged(ByVal checkAdded As Boolean)
        ' Unchecking one entry unticks "all"; changingAll is raised meanwhile so
        ' chkAll_CheckedChanged does not run SelectAllItems and uncheck every other entry.
        If Not checkAdded AndAlso chkAll.Checked Then
            changingAll = True
            chkAll.Checked = False
            changingAll = False
        End If
        ' ItemCheck is raised before the state changes, so CheckedItems still counts the entry
        ' being unchecked: "> 1" means another entry stays checked. With two checked and one
        ' unchecked, Count is 2 and OK stays enabled; with one checked, Count is 1 and OK is
        ' disabled.
        btOK.Enabled = checkAdded OrElse lstItems.CheckedItems.Count > 1 OrElse chkAll.Checked
    End Sub

    ''' <summary>
    ''' "All" was ticked or unticked: every entry follows it.
    ''' </summary>
    Protected Overridable Sub SelectAllItems()
        ' While the loop checks the entries, changingAll makes lstItems_ItemCheck ignore each
        ' change, so ListSelectionChanged cannot untick "all" halfway through.
        changingAll = True
        For i As Integer = 0 To lstItems.Items.Count - 1
            lstItems.SetItemChecked(i, chkAll.Checked)
        Next
        changingAll = False
        ' After the loop CheckedItems holds the final state: unticking "all" leaves no entry
        ' checked and disables OK.
        btOK.Enabled = chkAll.Checked OrElse lstItems.CheckedItems.Count > 0
    End Sub
    ''' <summary>
    ''' Set while the code itself changes check states, so both handlers ignore the events this
    ''' raises.
    ''' </summary>
    Private changingAll As Boolean

    Private Sub lstItems_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lstItems.ItemCheck
        If changingAll Then Exit Sub
        ListSelectionChanged(e.NewValue = CheckState.Checked)
    End Sub

    Private Sub chkAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAll.CheckedChanged
        If changingAll Then Exit Sub
        SelectAllItems()
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        ' Runs before DialogResult is set; if it throws, the dialog stays open.
        ValidateSelection()
        Me.DialogResult = DialogResult.OK
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' baseComponents owns the tooltip, so disposing it releases the tooltip with the form.
        If disposing AndAlso baseComponents IsNot Nothing Then baseComponents.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
