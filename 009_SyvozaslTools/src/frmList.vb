''' <summary>
''' Lets the user pick one entry of a list: ListItem entries, a dictionary (the value shown, the
''' key returned), plain strings, or objects shown through DisplayMember/ValueMember.
''' </summary>
Public Class frmList
    Inherits Form

    Protected WithEvents lblDesc As Label
    Protected WithEvents lstItems As ListBox
    Protected WithEvents btOK As Button
    Protected WithEvents btCancel As Button

    Private _result As String
    Private _resultValue As Object

    Public Sub New()
        ' The label starts hidden with zero height. The Description setter sizes it and moves the
        ' list down below it.
        lblDesc = New Label With {.Name = "lblDesc", .Location = New Point(12, 9), .Size = New Size(276, 0), .Visible = False, .TabIndex = 0, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        ' With IntegralHeight off, the list takes exactly the height computed in Description
        ' instead of snapping to a whole number of rows.
        lstItems = New ListBox With {.Name = "lstItems", .Location = New Point(12, 12), .Size = New Size(276, 290), .IntegralHeight = False, .TabIndex = 1, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        btOK = New Button With {.Name = "btOK", .Text = My.Resources.TxtOK, .DialogResult = DialogResult.OK, .Location = New Point(132, 312), .Size = New Size(75, 25), .TabIndex = 2, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .UseVisualStyleBackColor = True}
        btCancel = New Button With {.Name = "btCancel", .Text = My.Resources.TxtAnnuler, .DialogResult = DialogResult.Cancel, .Location = New Point(213, 312), .Size = New Size(75, 25), .TabIndex = 3, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .UseVisualStyleBackColor = True}
        Me.ClientSize = New Size(300, 349)
        Controls.AddRange(New Control() {lblDesc, lstItems, btOK, btCancel})
        Me.Name = "frmList"
        Me.Text = "Sélection"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
        Me.BackColor = defs.gDialogsBackColor
    End Sub

    ''' <summary>
    ''' Text shown above the list.
    ''' </summary>
    Public Property Description() As String
        Get
            Return lblDesc.Text
        End Get
        Set(ByVal value As String)
            lblDesc.Text = value
            ' The wrapped text is measured at the label's width, and 4 pixels are added; an empty
            ' or Nothing text gives 0. For example, a text 30 high gives h = 34, a list top of 46
            ' and a list height of 312 - 10 - 46 = 256.
            Dim h As Integer = If(String.IsNullOrEmpty(value), 0, TextRenderer.MeasureText(value, lblDesc.Font, New Size(lblDesc.Width, 0), TextFormatFlags.WordBreak).Height + 4)
            lblDesc.Height = h
            lblDesc.Visible = h > 0
            lstItems.Top = 12 + h
            ' The list's bottom stays 10 pixels above the buttons whatever the label height.
            lstItems.Height = btOK.Top - 10 - lstItems.Top
        End Set
    End Property

    Public Property CancelButtonLabel() As String
        Get
            Return btCancel.Text
        End Get
        Set(ByVal value As String)
            btCancel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles the width of the window, for long entries.
    ''' </summary>
    Public Sub Wider()
        ' The client width is added to the outer width: a 300-pixel client area becomes a little
        ' more than 600 wide, because the outer width also counts the borders.
        Me.Width += Me.ClientSize.Width
    End Sub

    ''' <summary>
    ''' Text of the entry chosen.
    ''' </summary>
    Public ReadOnly Property Result() As String
        Get
            Return _result
        End Get
    End Property

    ''' <summary>
    ''' Value of the entry chosen (ID, dictionary key, or the string itself).
    ''' </summary>
    Public ReadOnly Property ResultValue() As Object
        Get
            Return _resultValue
        End Get
    End Property

    ''' <summary>
    ''' Each element is turned into a ListEntry that pairs the text shown with the value returned.
    ''' The kind is decided element by element, so one list may mix kinds. displayMember and
    ''' valueMember only apply to elements of none of the earlier kinds.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal title As String, ByVal list As IEnumerable, Optional ByVal displayMember As String = "Value", Optional ByVal valueMember As String = "ID") As DialogResult
        Me.Text = title
        lstItems.Items.Clear()
        For Each o As Object In list
            Dim text As String
            Dim value As Object
            ' A string is both the text shown and the value returned.
            If TypeOf o Is String Then
                text = CStr(o)
                value = o
            ElseIf TypeOf o Is ListItem Then
                text = CType(o, ListItem).Value
                value = CType(o, ListItem).ID
            ElseIf TypeOf o Is DictionaryEntry Then
                text = Convert.ToString(CType(o, DictionaryEntry).Value)
                value = CType(o, DictionaryEntry).Key
            ElseIf o IsNot Nothing AndAlso o.GetType.IsGenericType AndAlso o.GetType.GetGenericTypeDefinition Is GetType(KeyValuePair(Of ,)) Then
                text = Convert.ToString(CallByName(o, "Value", CallType.Get))
                value = CallByName(o, "Key", CallType.Get)
            Else
                ' The members are read by name at run time, so the defaults "Value" and "ID" apply
                ' unless the caller passes other names.
                text = Convert.ToString(CallByName(o, displayMember, CallType.Get))
                value = CallByName(o, valueMember, CallType.Get)
            End If
            lstItems.Items.Add(New ListEntry(text, value))
        Next
        ' The first entry is preselected so that Enter returns it at once. On an empty list
        ' nothing is selected, and OK keeps the dialog open.
        If lstItems.Items.Count > 0 Then lstItems.SelectedIndex = 0
        Return MyBase.ShowDialog()
    End Function

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Dim entry As ListEntry = TryCast(lstItems.SelectedItem, ListEntry)
        If entry Is Nothing Then
            ' Setting None cancels the close that btOK's DialogResult would cause, so the dialog
            ' stays open.
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If
        ' Result and ResultValue are set only here. After Cancel they keep their earlier values,
        ' which are Nothing on a new form.
        _result = entry.Text
        _resultValue = entry.Value
    End Sub

    Private Sub lstItems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstItems.DoubleClick
        ' The double-click goes through PerformClick, so the same OK handler and the same
        ' DialogResult path apply.
        If lstItems.SelectedItem IsNot Nothing Then btOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Holds the text and value built in ShowDialog; the ListBox shows each item through its
    ''' ToString.
    ''' </summary>
    Private Class ListEntry
        Public ReadOnly Text As String
        Public ReadOnly Value As Object
        Public Sub New(ByVal text As String, ByVal value As Object)
            Me.Text = text
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Class
