' Lists the parcel labels queued for printing and lets the user check, delete, add or print them.
' A search fills the data set, with the BeforeFill handler narrowing it to this post when
' required. FillGrid then copies each row of the sorted view into the grid, with hidden id, store
' and status columns. Delete and add act directly on the database and then restyle the rows or
' rerun the search. Printing only sets the form's DialogResult, so the caller decides what happens
' next.
Imports C1.Win.C1FlexGrid
Imports C1.Data

Partial Public Class frmColisList
    ''' <summary>
    ''' Row state kept in the hidden status column. Deleted rows get the strikeout style, and
    ''' ValidateEdit stops them from being checked again.
    ''' </summary>
    Private Enum statusEnum
        Normal
        Deleted
        Created
    End Enum
    ''' <summary>
    ''' Each value is both a grid column index and a position in myColList, so the two must stay in
    ''' the same order.
    ''' </summary>
    Private Enum colDef
        sel
        idColis
        nomMag
        EAN
        nom
        PV
        qtt
        colisage
        idMag
        id
        status
        lastCol
    End Enum

    ''' <summary>
    ''' Both styles are registered on fgResult in the constructor and built from the grid's Normal
    ''' font, so the font size stays the same.
    ''' </summary>
    Private STDeleted, STCreated As CellStyle
    ''' <summary>
    ''' One descriptor per colDef value, in the same order. Changing this order without changing
    ''' colDef makes FillGrid write values into the wrong columns.
    ''' </summary>
    Private myColList As List(Of Syvoza.slCommun.cGridColDesc) =
    New List(Of Syvoza.slCommun.cGridColDesc) From {
    New slCommun.cGridColDesc(My.Resources.TxtSel, slCommun.cGridColDesc.gridColType.CheckBox, 4),
     New slCommun.cGridColDesc(My.Resources.TxtNum, slCommun.cGridColDesc.gridColType.Numeric),
     New slCommun.cGridColDesc(My.Resources.TxtMagasin, slCommun.cGridColDesc.gridColType.String),
     New slCommun.cGridColDesc("Code EAN", slCommun.cGridColDesc.gridColType.String),
     New slCommun.cGridColDesc("Nom", slCommun.cGridColDesc.gridColType.String),
     New slCommun.cGridColDesc(My.Resources.TxtPV, slCommun.cGridColDesc.gridColType.Money),
     New slCommun.cGridColDesc(My.Resources.TxtQuantite, slCommun.cGridColDesc.gridColType.Decimal),
     New slCommun.cGridColDesc("Colisage", slCommun.cGridColDesc.gridColType.Decimal),
     New slCommun.cGridColDesc("idMag", slCommun.cGridColDesc.gridColType.Decimal, 1),
     New slCommun.cGridColDesc("id", slCommun.cGridColDesc.gridColType.Numeric, 1),
     New slCommun.cGridColDesc("status", slCommun.cGridColDesc.gridColType.Decimal, 1)}

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ColList = myColList
        fgAllowEdit = True
        FrozenCols = 2
        STDeleted = fgResult.Styles.Add("Deleted")
        STDeleted.Font = New Font(fgResult.Styles.Normal.Font, FontStyle.Strikeout)
        STCreated = fgResult.Styles.Add("Created")
        STCreated.Font = New Font(fgResult.Styles.Normal.Font, FontStyle.Bold)
        STCreated.ForeColor = Color.Red
        firstSortCol = colDef.idColis
        lastSortCol = colDef.nomMag
        hasTotalRow = False
        ' Sorting the view here makes FillGrid add grid rows in idColis order.
        dvColisPrintList.Sort = "idColis"
    End Sub
    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        SetIcon(My.Resources.ColisList_16)
        btDelEtiq.Enabled = False
        btPrintEtiq.Enabled = False
        btAddArt.Enabled = False
        ' On a till post the store choice is fixed to the post's own store, limited to one store
        ' and disabled, and the search runs automatically.
        If slBase.defs.MyPoste.IsCaisse Then
            slCommun.defs.gMagSelector.MonoSelection = slBase.defs.MyPoste.IdMag
            elemSel.SingleSelection = True
            elemSel.InitSelectionMode()
            elemSel.Enabled = False
            Me.AutoSearch = True
        End If

    End Sub
    Protected Overrides Function FillGrid() As Integer
        Dim R As Row, currRow As C1DataRow
        Dim i As Integer

        ' With exactly one store selected every row has the same store name, so that column is
        ' hidden.
        If slCommun.defs.gMagSelector.SelectedElemCount = 1 Then
            fgResult.Cols(colDef.nomMag).Visible = False
        Else
            fgResult.Cols(colDef.nomMag).Visible = True
        End If
        ' Adding is allowed only after a search has run. OnElemChanged turns it off again, so an
        ' addition always targets the store whose list is shown.
        btAddArt.Enabled = True
        BeginDatabaseSearch()
        ' Clearing before Fill keeps rows from an earlier search from mixing with the new ones.
        DSColisPrint.Clear()
        DSColisPrint.Fill()
        EndDatabaseSearch()
        ' An empty result returns 0 before any grid row is added.
        If dvColisPrintList.Count = 0 Then Return 0

        For i = 0 To dvColisPrintList.Count - 1
            ' The progress fraction is i divided by the row count, so with 4 rows the bar steps
            ' through 0, 0.25, 0.5 and 0.75.
            StepProgressBar(i / dvColisPrintList.Count)
            currRow = dvColisPrintList(i)
            R = fgResult.Rows.Add
            R(colDef.sel) = False
            R(colDef.idColis) = currRow("idColis")
            R(colDef.idMag) = currRow("idMag")
            R(colDef.nomMag) = currRow("nomMag")
            R(colDef.nom) = currRow("nom")
            R(colDef.EAN) = currRow("codeB_EAN")
            R(colDef.PV) = currRow("pv")
            R(colDef.qtt) = currRow("quantite")
            R(colDef.colisage) = currRow("colisage")
            R(colDef.id) = currRow("id")
            ' Every loaded row starts as Normal, with its selection box cleared.
            R(colDef.status) = statusEnum.Normal
        Next
        Return dvColisPrintList.Count
    End Function

    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        btDelEtiq.Enabled = enable
        btPrintEtiq.Enabled = enable
    End Sub
    Protected Overrides Sub PrepareHeaders()
        Me.SetDefaultHeaderTable(Nothing)
    End Sub


    ''' <summary>
    ''' One procedure object is reused and only its id parameter changes for each checked row. Grid
    ''' rows are not removed: they get the strikeout style, are marked Deleted and are unchecked.
    ''' </summary>
    Private Sub DeleteEtiq(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelEtiq.Click
        Dim Px As slConnect.cProcExec
        Px = New slConnect.cProcExec("DeleteColisPrint")
        Px.AddParam("id", 0)
        For Each r As Row In CheckedRows()
            Px.ChangeParamValue("id", CLng(r(colDef.id)))
            Px.Exec()
            r.Style = STDeleted
            r(colDef.status) = statusEnum.Deleted
            r(colDef.sel) = False
        Next
        Px.Dispose()
        Px = Nothing
    End Sub
    ''' <summary>
    ''' Labels can only be added for a single selected store. They come either from one code and
    ''' quantity typed in the selection dialog or from an imported file of code and quantity pairs.
    ''' </summary>
    Private Sub AddEtiq(ByVal sender As System.Object, ByVal e As EventArgs) Handles btAddArt.Click
        Dim idMag As Integer

        If slCommun.defs.gMagSelector.SelectedElemCount = 1 Then
            Using fr As New frmEtiqColisSelection
                If fr.ShowDialog() = DialogResult.OK Then
                    idMag = slCommun.defs.gMagSelector.SelectedElemId
                    If fr.rbCode.Checked Then
                        Dim a As New Dictionary(Of Long, Integer)
                        a.Add(fr.idColis, fr.Quantite)
                        Utils.AddEtiqColisToPrint(idMag, a)
                    Else
                        Dim DictEAN As New Dictionary(Of String, Integer)
                        ' The file is read into DictEAN, with the code as key and a positive
                        ' integer quantity as value. Empty items are refused.
                        Using cf As New Syvoza.slTools.cFileConverter
                            cf.allowEmptyItems = False
                            cf.inputIsFixedFormat = False
                            cf.addToValueIfExists = True
                            cf.inputFile = fr.UcFileSelector1.FileName
                            cf.itemList.Add("code", New slTools.cItemDesc(slTools.ItemTypes.nonNullCharString))
                            cf.itemList.Add("qtt", New slTools.cItemDesc(slTools.ItemTypes.positiveDecInt))
                            cf.ProcessOutput(DictEAN, {"code", "qtt"})
                        End Using
                        Dim DictId As New Dictionary(Of Long, Integer)
                        Dim strCode As String
                        Using msg As New Syvoza.slTools.frmExtendedMessage, db As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)
                            For Each kvp As KeyValuePair(Of String, Integer) In DictEAN
                                strCode = kvp.Key
                                ' Codes shorter than 12 characters are taken as numeric parcel
                                ' ids, so "4711" becomes id 4711. A code that is not numeric or an
                                ' id that is already present makes Add throw, and the code is
                                ' reported as invalid.
                                If strCode.Length < 12 Then
                                    Try
                                        'test si c'est un id
                                        DictId.Add(CLng(strCode), kvp.Value)
                                    Catch ex As Exception
                                        msg.AddLineFormat("Code {0} invalide.", strCode)
                                    End Try
                                Else
                                    ' Longer codes are looked up by EAN. First throws when nothing
                                    ' matches, and a duplicate id makes Add throw; both cases are
                                    ' reported as invalid EAN codes.
                                    Try
                                        Dim idColis As Long =
                                        (From a In db.Colis
                                         Where a.codeB_EAN = strCode
                                         Select a).First.id
                                        DictId.Add(idColis, kvp.Value)
                                    Catch ex As Exception
                                        msg.AddLineFormat("Code EAN {0} invalide.", strCode)
                                    End Try
                                End If
                            Next
                            ' Any error cancels the whole import, so no label from the file is
                            ' added.
                            If msg.HasMessage Then
                                msg.Title = "Erreur"
                                msg.Description = "Le fichier d'entrée contient des erreurs:"
                                msg.ShowDialog()
                                Exit Sub
                            End If
                            Utils.AddEtiqColisToPrint(idMag, DictId)
                        End Using
                    End If
                    ' The search runs again so the grid shows the labels just added.
                    ProcessStartSearch()
                End If
            End Using
        Else ' pas de magasin sélectionné
            slTools.SyvozaMessage.Show(My.Resources.ErrorLAjoutDArticlesNEstAutoriseQuePourUnMagasinALaFois,
                              My.Resources.TitleAjoutDEtiquettes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        End If

    End Sub
    ''' <summary>
    ''' Refuses to check a row already marked Deleted; every other edit is accepted.
    ''' </summary>
    Protected Overrides Function ValidateEdit(ByVal r As Integer, ByVal c As Integer, ByVal cbState As CheckEnum) As Boolean
        If c = colDef.sel AndAlso CInt(fgResult(r, colDef.status)) = statusEnum.Deleted Then
            Return False
        End If
        Return True
    End Function
    Protected Overrides Sub OnElemChanged()
        btAddArt.Enabled = False
        MyBase.OnElemChanged()
    End Sub

    Private Sub btPrintEtiq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintEtiq.Click
        ' Holding Shift when clicking Print returns Yes, and a plain click returns Retry.
        If (Form.ModifierKeys And Keys.Shift) = Keys.Shift Then
            Me.DialogResult = DialogResult.Yes
        Else
            Me.DialogResult = DialogResult.Retry
        End If

    End Sub

    Private Sub DSEtiqPrint_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSColisPrint.BeforeFill
        ' When the post is set to print only its own labels, the fill is filtered on this post's
        ' id.
        If slBase.defs.MyPoste.EtiqPrintOnlyMyPoste Then
            e.Filter.Add(New C1.Data.FilterCondition(DSColisPrint, dvColisPrintList.TableViewName, "idPoste=" & slBase.defs.MyPoste.PosteId))
        End If

    End Sub
End Class
