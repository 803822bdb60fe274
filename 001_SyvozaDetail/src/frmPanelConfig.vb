''' <summary>
''' Chooses what the main window's panels show: the query of each top panel, the figures of the
''' info panel (saved as their SupportedInfos values joined by "|"), and whether the events panel
''' and the lower panels are hidden. panelNumber is the panel whose menu opened the dialog.
''' </summary>
Public Class frmPanelConfig
    Inherits Form

    ''' <summary>
    ''' Both top-panel combos hold ListItem objects, and their first item is "(aucun)" with ID 0.
    ''' </summary>
    Private cbLeft As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private cbRight As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private lstInfos As New CheckedListBox With {.CheckOnClick = True}
    Private chkHideTrace As New CheckBox With {.Text = "Masquer le panneau des événements", .AutoSize = True}
    Private chkHideLower As New CheckBox With {.Text = "Masquer les panneaux inférieurs", .AutoSize = True}
    Private infoItems As List(Of ListItem)

    Public Sub New(ByVal leftItems As List(Of ListItem), ByVal rightItems As List(Of ListItem), ByVal infoItems As List(Of ListItem), ByVal panelNumber As Integer)
        Text = "Configuration des panneaux"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 330)
        Me.infoItems = infoItems
        ' The top panels may also show nothing.
        cbLeft.Items.Add(New ListItem("(aucun)", 0))
        cbLeft.Items.AddRange(leftItems.ToArray)
        cbRight.Items.Add(New ListItem("(aucun)", 0))
        cbRight.Items.AddRange(rightItems.ToArray)
        ' The info list gets no "(aucun)" entry: checking nothing gives an empty InfoList.
        lstInfos.Items.AddRange(infoItems.ToArray)
        Controls.Add(New Label With {.Text = "Panneau gauche :", .Location = New Point(12, 15), .AutoSize = True})
        cbLeft.SetBounds(140, 12, 265, 21)
        Controls.Add(New Label With {.Text = "Panneau droit :", .Location = New Point(12, 43), .AutoSize = True})
        cbRight.SetBounds(140, 40, 265, 21)
        Controls.Add(New Label With {.Text = "Informations :", .Location = New Point(12, 72), .AutoSize = True})
        lstInfos.SetBounds(140, 70, 265, 150)
        chkHideTrace.Location = New Point(140, 228)
        chkHideLower.Location = New Point(140, 252)
        Controls.AddRange({cbLeft, cbRight, lstInfos, chkHideTrace, chkHideLower})
        Dim btOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim btCancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
        btOK.SetBounds(249, 295, 75, 25) : btCancel.SetBounds(330, 295, 75, 25)
        Controls.Add(btOK) : Controls.Add(btCancel)
        AcceptButton = btOK : CancelButton = btCancel
        ' From panel 1 the focus goes to the right combo. Every other panel number puts it on the
        ' left one.
        If panelNumber = 1 Then ActiveControl = cbRight Else ActiveControl = cbLeft
    End Sub

    ''' <summary>
    ''' Returns 0 both when nothing is selected and when "(aucun)" is selected, so a caller cannot
    ''' tell these apart. The cast assumes every item is a ListItem.
    ''' </summary>
    Private Shared Function GetId(ByVal cb As ComboBox) As Integer
        Return If(cb.SelectedItem Is Nothing, 0, CType(cb.SelectedItem, ListItem).ID)
    End Function

    ''' <summary>
    ''' Index 0 is selected first, so an id missing from the list falls back to "(aucun)". For
    ''' example, setting 7 when no item has ID 7 makes the property read back 0. The loop does not
    ''' stop at a match, so if two items share an id, the last one wins.
    ''' </summary>
    Private Shared Sub SetId(ByVal cb As ComboBox, ByVal id As Integer)
        cb.SelectedIndex = 0
        For i As Integer = 0 To cb.Items.Count - 1
            If CType(cb.Items(i), ListItem).ID = id Then cb.SelectedIndex = i
        Next
    End Sub

    Public Property LeftPanel As Integer
        Get
            Return GetId(cbLeft)
        End Get
        Set(value As Integer)
            SetId(cbLeft, value)
        End Set
    End Property

    Public Property RightPanel As Integer
        Get
            Return GetId(cbRight)
        End Get
        Set(value As Integer)
            SetId(cbRight, value)
        End Set
    End Property

    Public Property InfoList As String
        Get
            ' IDs of the checked items, in list order. For example, checked items with IDs 3 and 5
            ' give "3|5", and no checked item gives "".
            Return String.Join("|", lstInfos.CheckedItems.Cast(Of ListItem).Select(Function(x) x.ID.ToString))
        End Get
        Set(value As String)
            ' Nothing is read as an empty string, and empty parts are dropped, so "" and "3||5"
            ' both parse. Items whose ID is missing are unchecked, and IDs with no item are
            ' ignored. The match is on text, so "03" does not check the item with ID 3.
            Dim ids = If(value, "").Split("|"c).Where(Function(x) x.Length > 0).ToList
            For i As Integer = 0 To lstInfos.Items.Count - 1
                lstInfos.SetItemChecked(i, ids.Contains(CType(lstInfos.Items(i), ListItem).ID.ToString))
            Next
        End Set
    End Property

    Public Property HideTracePanel As Boolean
        Get
            Return chkHideTrace.Checked
        End Get
        Set(value As Boolean)
            chkHideTrace.Checked = value
        End Set
    End Property

    Public Property HideLowerPanels As Boolean
        Get
            Return chkHideLower.Checked
        End Get
        Set(value As Boolean)
            chkHideLower.Checked = value
        End Set
    End Property
End Class
