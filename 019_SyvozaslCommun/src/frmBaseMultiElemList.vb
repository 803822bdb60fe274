' Dialog base for choosing several elements from a checked list and for saving, loading and
' deleting named preselections in the database, where a magSels row owns magSel_Mags rows that
' hold the element ids. ShowDialog records the excluded id, calls FillElemList to build elemList,
' binds it and loads the preselection combo before showing the form. Picking a preselection
' rechecks its ids. ValidateSelection copies the checked result, empties the filter for
' filterType, then writes either a full filter or the derived class's SaveFilter rows.
' _skipSelectionEvent stops combo rebinding from rerunning PreselectItem.
Imports System.ComponentModel
Imports Syvoza.slBase
Imports Syvoza.slConnect

Public Class frmBaseMultiElemList
    ''' <summary>
    ''' Set while the preselection combo is rebound after a save or delete, so the index changes
    ''' that rebinding raises neither uncheck the list nor reload checks.
    ''' </summary>
    Private _skipSelectionEvent As Boolean
    ''' <summary>
    ''' Preselections ordered by name, with a blank entry at index 0 whose ID is -1; their texts are
    ''' also passed to the name prompt.
    ''' </summary>
    Private _magSelList As List(Of slTools.ListItem)

    ''' <summary>
    ''' Zero means nothing is excluded; ShowDialog stores it before FillElemList so the derived list
    ''' can drop that element.
    ''' </summary>
    Protected ExcludedId As Integer

    Protected titleTous As String
    Protected filterType As FilterTableType

    Protected elemList As List(Of slTools.ListItem)
    ''' <summary>
    ''' Filled only in ValidateSelection from Result; the selection properties below read it.
    ''' </summary>
    Protected checkedElemList As List(Of slTools.ListItem)

    ''' <summary>
    ''' Must assign elemList, which ShowDialog binds to the list right after this call.
    ''' </summary>
    Protected Overridable Sub FillElemList()
    End Sub

    ''' <summary>
    ''' Runs at validation when not everything is chosen, after the filter has been emptied.
    ''' </summary>
    Protected Overridable Sub SaveFilter()
    End Sub

    Public ReadOnly Property SelectedName As String
        Get
            ' A single checked element is required: with two checked, SelectedName is Nothing and
            ' SelectedId is -1.
            If checkedElemList.Count = 1 Then
                SelectedName = checkedElemList(0).Value
            Else
                SelectedName = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property SelectedId As Integer
        Get
            If checkedElemList.Count = 1 Then
                SelectedId = checkedElemList(0).ID
            Else
                SelectedId = -1
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Count As Integer
        Get
            ' -1 marks "all" so callers can tell it apart from zero checked elements.
            If chkAll.Checked Then
                Count = -1
            Else
                Count = checkedElemList.Count
            End If
        End Get
    End Property

    Public ReadOnly Property GetTitle As String
        Get
            If chkAll.Checked Then
                GetTitle = titleTous
            Else
                ' Joins the Value of each checked element, for example "A / B".
                Using title As New slTools.cStringSeparator(" / ")
                    title.AddElementsFromValue(checkedElemList)
                    GetTitle = title.Build
                End Using
            End If
        End Get
    End Property


    Public Overloads Function ShowDialog(dlgTitle As String) As DialogResult
        Return ShowDialog(dlgTitle, 0)
    End Function

    Public Overloads Function ShowDialog(dlgTitle As String, excludeId As Integer) As DialogResult
        Me.Text = dlgTitle
        ExcludedId = excludeId

        FillElemList()

        lstItems.DataSource = elemList

        ' Names of ListItem properties, set before InitPreselection assigns the DataSource.
        cbPreselect.DisplayMember = "value"
        cbPreselect.ValueMember = "ID"

        InitPreselection()

        btOK.Enabled = False
        btSave.Enabled = False

        Return (MyBase.ShowDialog)
    End Function

    Protected Overrides Sub ValidateSelection()
        checkedElemList = Result
        ' With an excluded element the full-filter branch is never taken; the explicit checked
        ' list is saved instead.
        If ExcludedId <> 0 Then
            chkAll.Checked = False
        End If

        ' Emptied first so rows from an earlier selection do not remain under either branch.
        EmptyFilter(filterType)

        If chkAll.Checked Then
            FillFullFilter(filterType)
        Else
            SaveFilter()
        End If
    End Sub

    Private Sub InitPreselection()
        Using dtx As New dcMultiListDataContext(slConnect.defs.gDBConfigMgr.cxString)
            _magSelList = (From p In dtx.magSels Order By p.nom Select New slTools.ListItem(p.nom, p.id)).ToList
            _magSelList.Insert(0, New slTools.ListItem("", -1))

            ' Clearing the source first makes the combo take up the rebuilt list.
            cbPreselect.DataSource = Nothing
            cbPreselect.DataSource = _magSelList
        End Using
    End Sub

    Private Sub PreselectItem()
        If Not _skipSelectionEvent Then
            ' Clearing first makes a chosen preselection replace the current checks instead of
            ' adding to them; the blank entry leaves the list empty.
            lstItems.UncheckAll()

            If cbPreselect.SelectedIndex = 0 Then
                btDelete.Enabled = False
                Return 
            End If

            Using dtx As New dcMultiListDataContext(slConnect.defs.gDBConfigMgr.cxString)
                Dim iDs = (From m In dtx.magSel_Mags Where m.idSel = CInt(cbPreselect.SelectedValue) Select m.idMag).ToList

                lstItems.CheckListItems(iDs)
            End Using
            btDelete.Enabled = True
        End If
    End Sub

    Private Sub SavePreselection()
        ' The prompt gets a 25 length limit and the existing names; a Nothing result leaves
        ' everything unchanged.
        Dim Name = GetInputCheck("Nouvelle présélection", 25, (From t In _magSelList Select t.Value).ToList)
        If Name Is Nothing Then
            Return 
        End If

        ' Raised before the rebind so the items just saved stay checked while InitPreselection
        ' resets the combo.
        _skipSelectionEvent = True
        Using dtx As New dcMultiListDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim newMagSel = New EMultiList.magSel With {
                .nom = Name
            }
            ' Child rows are attached through the parent's collection, so one SubmitChanges
            ' inserts the preselection together with its ids.
            For Each id In lstItems.CheckedListItemIds
                newMagSel.magSel_Mags.Add(New EMultiList.magSel_Mag With {.idMag = id})
            Next
            dtx.magSels.InsertOnSubmit(newMagSel)
            dtx.SubmitChanges()
        End Using
        InitPreselection()
        _skipSelectionEvent = False
        ' The flag is already cleared, so selecting the new entry by its text lets PreselectItem
        ' run for it.
        cbPreselect.Text = Name
    End Sub

    Private Sub DeletePreselection()
        If SyvozaMessage.Show(My.Resources.VoulezVousVraimentEffacerLaPrésélection & cbPreselect.Text & "?", My.Resources.TxtEffacement, _
                              SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
            Return 
        End If
        _skipSelectionEvent = True
        Using dtx As New dcMultiListDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' First requires the selected preselection to still exist in the table.
            dtx.magSels.DeleteOnSubmit((From x In dtx.magSels Where x.id = CInt(cbPreselect.SelectedValue)).First)
            dtx.SubmitChanges()
        End Using
        InitPreselection()
        cbPreselect.SelectedIndex = 0
        _skipSelectionEvent = False
        ' The rebind already left the combo at index 0, so no change event runs PreselectItem:
        ' it is called here to uncheck everything and disable Delete.
        PreselectItem()
    End Sub

    Protected Overrides Sub ListSelectionChanged(checkAdded As Boolean)
        If checkAdded Then
            btSave.Enabled = True
        Else
            ' After a removal, one remaining checked item disables Save; any other count enables
            ' it.
            If lstItems.CheckedItems.Count = 1 Then
                btSave.Enabled = False
            Else
                btSave.Enabled = True
            End If
        End If
        MyBase.ListSelectionChanged(checkAdded)
    End Sub

    Protected Overrides Sub SelectAllItems()
        ' Save stays off while chkAll is checked or nothing is checked.
        If chkAll.Checked Then
            btSave.Enabled = False
        Else
            If lstItems.CheckedItems.Count = 0 Then
                btSave.Enabled = False
            Else
                btSave.Enabled = True
            End If
        End If
        MyBase.SelectAllItems()
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        SavePreselection()
    End Sub


    Private Sub cbPreselect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPreselect.SelectedIndexChanged
        PreselectItem()
    End Sub

    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        DeletePreselection()
    End Sub

End Class
