' A modal dialog lets the user tick several criteria in a checklist and choose whether they
' combine with OR or with AND. Either ShowDialog overload fills the criterion list, InitControls
' binds it and pre-ticks the given ids, and then the form is shown. Afterwards the caller reads
' the ticked ids, the OR flag, a joined readable text, the tick count or the first ticked id. The
' OR/AND group is enabled only while two or more items are ticked.
Imports Syvoza.slTools

Public Class frmMultiCrit
    ' Champs repris en compte
    Dim theCritList As List(Of ListItem)

#Region "interface publique"
    Public Overloads Function ShowDialog(ByVal dv As C1.Data.C1DataView, _
        ByVal critArray As List(Of Integer)) As DialogResult
        theCritList = New List(Of ListItem)
        For i As Integer = 0 To dv.Count - 1
            ' Rows whose id is 0 are skipped, so this overload never offers id 0.
            If CInt(dv(i)("id")) <> 0 Then
                theCritList.Add(New ListItem(CStr(dv(i)("nom")), CInt(dv(i)("id"))))
            End If
        Next
        InitControls(critArray)
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Function ShowDialog(ByVal critList As List(Of ListItem), _
        ByVal critArray As List(Of Integer)) As DialogResult
        ' The caller's list object itself becomes the data source.
        theCritList = critList
        InitControls(critArray)
        Return MyBase.ShowDialog()
    End Function

    Private Sub InitControls(ByVal currentCritList As List(Of Integer))
        lstCrit.DataSource = theCritList
        If currentCritList.Count <> 0 Then
            lstCrit.CheckListItems(currentCritList)
        End If
        ' With zero or one preselected id the OR/AND group starts disabled; otherwise its designed
        ' state is kept.
        If currentCritList.Count < 2 Then gbFilterType.Enabled = False
    End Sub

    Public Function GetCritList() As List(Of Integer)
        Return lstCrit.CheckedListItemIds()
    End Function

    Public ReadOnly Property ReadableCritList() As String
        Get
            Dim sep As String
            If rbOr.Checked Then
                ' The resource text for the chosen operator is placed between the names of the
                ' ticked items.
                sep = Global.Syvoza.slStVt.My.Resources.TxtOu
            Else
                sep = Global.Syvoza.slStVt.My.Resources.TxtEt
            End If
            Using stringSep As New cStringSeparator(sep)
                stringSep.AddElementsFromValue(lstCrit.CheckedListItems())
                Return stringSep.Build()
            End Using
        End Get
    End Property

    Public Property IsOr() As Boolean
        Get
            Return rbOr.Checked
        End Get
        Set(ByVal Value As Boolean)
            rbOr.Checked = Value
        End Set
    End Property

    Public ReadOnly Property CountChecked() As Integer
        Get
            Return lstCrit.CheckedItems.Count
        End Get
    End Property

    Public ReadOnly Property ItemCheck() As Integer
        Get
            ' 0 means nothing is ticked, which cannot clash with an id from the data-view
            ' overload.
            If lstCrit.CheckedItems.Count = 0 Then Return 0
            Return lstCrit.CheckedListItems()(0).ID
        End Get
    End Property

#End Region


    Private Sub ValidateForm()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ClearChecked()
        For index As Integer = 0 To lstCrit.Items.Count - 1
            ' Each untick raises ItemCheck, so the group ends up disabled.
            lstCrit.SetItemChecked(index, False)
        Next
    End Sub

    Private Sub lstCrit_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCrit.ItemCheck
        ' CheckedItems does not yet include the pending change, so it is applied by hand: with one
        ' item ticked, ticking a second gives 2 and enables the group, and unticking one of two
        ' gives 1 and disables it.
        Dim count As Integer = lstCrit.CheckedItems.Count
        If e.NewValue = CheckState.Checked Then
            count += 1
        Else
            count -= 1
        End If

        If count >= 0 AndAlso count <= 1 Then
            gbFilterType.Enabled = False
        Else
            gbFilterType.Enabled = True
        End If

    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ValidateForm()
    End Sub

    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        ClearChecked()
    End Sub

    Private Sub frmMultiCrit_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F8
                ValidateForm()
            Case Keys.F4
                ClearChecked()
        End Select
    End Sub
End Class
