' Lists time-clock events for the selected stores and period as one grid row per seller, store and
' day, then turns the grid into a tree grouped by store or by seller, with durations summed on
' group rows. FillGrid reads and aggregates the events. When data rows exist, PostFillGrid adds
' totals, builds the tree and reformats the summed durations. ZoomGrid lets a user add or change a
' day's arrival or departure through stored procedures and then edits the row in place. The
' group-by-seller checkbox is saved and restored through the dialog options.
Imports Syvoza.slConnect.cDAO
Imports Syvoza.slConnect.cFlexGridMgr
Imports Syvoza.slBase.defs
Imports Syvoza.slCommun.defs
Imports Syvoza.slTools.ToolBox
Imports Syvoza.slBase.BaseToolBox
Imports Syvoza.slCaisse.cVendeurMgr
Imports Syvoza.slCommun

Public Class frmRechPointeuse

    ''' <summary>
    ''' Column descriptors handed to the base form. Hidden fields hold the ids and the raw minutes.
    ''' The order must match colDef, because colDef values are used as column indexes.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
        New cGridColDesc(My.Resources.ButtonMagasin, cGridColDesc.gridColType.Text),
        New cGridColDesc(My.Resources.ButtonVendeur, cGridColDesc.gridColType.Text),
        New cGridColDesc("Jour", cGridColDesc.gridColType.Text),
        New cGridColDesc("Arrivée", cGridColDesc.gridColType.Text),
        New cGridColDesc("idA", cGridColDesc.gridColType.hiddenField, 1),
        New cGridColDesc("Départ", cGridColDesc.gridColType.Text),
        New cGridColDesc("idD", cGridColDesc.gridColType.hiddenField, 1),
        New cGridColDesc("duréeI", cGridColDesc.gridColType.hiddenField, 3),
        New cGridColDesc("Durée", cGridColDesc.gridColType.Text),
        New cGridColDesc("Commentaire", cGridColDesc.gridColType.Text),
        New cGridColDesc("idC", cGridColDesc.gridColType.hiddenField, 1),
        New cGridColDesc("idMag", cGridColDesc.gridColType.hiddenField, 1),
        New cGridColDesc("idVend", cGridColDesc.gridColType.hiddenField, 1)}

    ''' <summary>
    ''' Positions of the columns in myColList, so lastCol equals the column count, 13.
    ''' </summary>
    Private Enum colDef
        nomMag = 0
        nomVendeur
        jour
        arrivee
        idAr
        depart
        idDep
        dureeMin
        duree
        comment
        idCom
        idMag
        idVend
        lastCol
    End Enum

    Public Sub New()
        InitializeComponent()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ColList = myColList
    End Sub

    Public Overloads Function ShowDialog() As DialogResult
        SetIcon(My.Resources.Green_16)
        RequiredAccess = slBase.UserAccess.hr
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' One row per seller, store and day of the period: the first arrival and the last departure
    ''' clocked that day (empty when none), the time between them in minutes and as text, and the
    ''' comments of the day's events.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        ' The upper bound is the day after EndDate, compared with a strict less-than, so the whole
        ' last day is included: an end of the 10th gives evtDate < the 11th at 00:00. Ordering by
        ' evtDate makes First and Last within each group follow clock time.
        Dim dt = QueryTable("SELECT p.id, p.idVendeur, p.evtType, p.evtDate, ISNULL(p.evt, ''), p.evtMag, m.raison_sociale, v.nom + ' ' + ISNULL(v.prenom, '') " &
                            "FROM Pointeuse p INNER JOIN Vendeur v ON p.idVendeur = v.id INNER JOIN FournMag m ON p.evtMag = m.id " &
                            "WHERE p.evtMag IN (@mags) AND p.evtDate >= @d1 AND p.evtDate < @d2 ORDER BY p.evtDate",
                            "@mags", SelectedMagList(), "@d1", ucDateSel.StartDate.Date, "@d2", ucDateSel.EndDate.Date.AddDays(1))
        ' Column indexes follow the SELECT list: 1 is idVendeur, 5 is evtMag and 3 is evtDate,
        ' truncated to the calendar day.
        Dim days = From r In dt.Rows.Cast(Of DataRow)() Group By idVend = CInt(r(1)), idMag = CInt(r(5)), jour = CDate(r(3)).Date Into evts = Group
        For Each d In days
            ' Takes the earliest arrival and the latest departure of the day. Either may be
            ' Nothing, which leaves its cells and id empty.
            Dim arr = d.evts.FirstOrDefault(Function(r) CInt(r(2)) = typePointage.[in])
            Dim dep = d.evts.LastOrDefault(Function(r) CInt(r(2)) = typePointage.out)
            With fgResult.Rows.Add
                .Item(colDef.nomMag) = d.evts(0)(6)
                .Item(colDef.nomVendeur) = d.evts(0)(7)
                .Item(colDef.jour) = d.jour
                If arr IsNot Nothing Then .Item(colDef.arrivee) = arr(3) : .Item(colDef.idAr) = arr(0)
                If dep IsNot Nothing Then .Item(colDef.depart) = dep(3) : .Item(colDef.idDep) = dep(0)
                Dim minutes As Integer = 0
                ' The duration counts only when both events exist and departure is after arrival;
                ' otherwise it is 0. For example, 08:15 to 17:40 gives 565 minutes, shown as 9 and
                ' 25.
                If arr IsNot Nothing AndAlso dep IsNot Nothing AndAlso CDate(dep(3)) > CDate(arr(3)) Then
                    minutes = CInt(Math.Floor((CDate(dep(3)) - CDate(arr(3))).TotalMinutes))
                End If
                .Item(colDef.dureeMin) = minutes
                .Item(colDef.duree) = String.Format(My.Resources.TxtFormatH1Min, minutes \ 60, minutes Mod 60)
                ' The query's ISNULL guarantees a string here, so an event without a comment is
                ' dropped by the length test instead of adding an empty segment.
                .Item(colDef.comment) = String.Join(" / ", d.evts.Select(Function(r) CStr(r(4))).Where(Function(x) x.Length > 0))
                .Item(colDef.idMag) = d.idMag
                .Item(colDef.idVend) = d.idVend
            End With
        Next
        ' Counts the groups, which is also the number of rows added.
        Return days.Count
    End Function

    Protected Overrides Sub PostFillGrid()
        If dataRows Then
            ComputeTotal()
            ' The tree is built on column 0. The chosen grouping column is moved there and the
            ' grid is sorted on it, so nodes group by seller or by store.
            fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Complete
            fgResult.Tree.Column = 0
            If chkGroupByVendeur.Checked Then
                fgResult.Cols(RealIndex(colDef.nomVendeur)).Move(0)
            Else
                fgResult.Cols(RealIndex(colDef.nomMag)).Move(0)
            End If
            fgResult.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 0)
            RefreshTotal("{0}", colDef.nomMag)
            RefreshTotal("{0}", colDef.nomVendeur)
            isTreeMode = True
            Dim ts As TimeSpan
            ' Node rows hold summed minutes, which can exceed a day, so they are reformatted with
            ' truncated TotalHours. For example, 1530 minutes gives 25 h 30 rather than wrapping
            ' at 24 hours.
            For cpt As Integer = firstDataRow To lastDataRow
                If fgResult.Rows(cpt).IsNode Then
                    ts = New TimeSpan(0, fgResult(cpt, colDef.dureeMin), 0)
                    fgResult(cpt, colDef.duree) = String.Format(My.Resources.TxtFormatH1Min, Math.Truncate(ts.TotalHours), ts.Minutes)
                End If
            Next

            ' Expands the tree down to level 2.
            fgResult.Tree.Show(2)

            fgResult.Select(firstDataRow, 0)
            fgResult.Select()
            fgResult.AutoSizeCols()
            fgResult.AutoSizeRows()
        End If
    End Sub

    ''' <summary>
    ''' Only the arrival and departure columns can be edited; other columns are ignored.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        Dim curCol As Integer = fgResult.Col

        Select Case curCol
            Case colDef.arrivee, colDef.depart
                Using frm As New slTools.frmEnterTime
                    ' The time dialog opens with the current cell value.
                    If frm.ShowDialog(gridRow(curCol)) = DialogResult.OK Then
                        Dim pointageDate As Date = gridRow(colDef.jour)

                        ' An empty cell means no such event exists that day. A new event is added
                        ' on the row's day at the chosen hour and minute, with seconds set to
                        ' zero.
                        If gridRow(curCol) Is Nothing Then
                            Using pg As New slConnect.cProcExec("AddPointage")
                                pg.AddParam("idVendeur", CInt(gridRow(colDef.idVend)))
                                pg.AddParam("evtType", If(curCol = colDef.arrivee, typePointage.[in], typePointage.out))
                                pg.AddParam("evtDate", New Date(pointageDate.Year, pointageDate.Month, pointageDate.Day, frm.Result.Hour, frm.Result.Minute, 0))
                                pg.AddParam("evtMag", CInt(gridRow(colDef.idMag)))
                                pg.AddParam("evt", "Ajoutée au central", 255, ParameterDirection.Input)
                                pg.Exec()
                            End Using
                        Else
                            ' Only the time part is used here. The old timestamp, rebuilt from the
                            ' row's day and this time, identifies the event to change.
                            Dim curDate As Date = gridRow(curCol)

                            Using pg As New slConnect.cProcExec("ChangePointage")
                                pg.AddParam("idVendeur", CInt(gridRow(colDef.idVend)))
                                pg.AddParam("evtType", If(curCol = colDef.arrivee, typePointage.[in], typePointage.out))
                                pg.AddParam("evtDate", New Date(pointageDate.Year, pointageDate.Month, pointageDate.Day, curDate.Hour, curDate.Minute, curDate.Second))
                                pg.AddParam("newEvtDate", New Date(pointageDate.Year, pointageDate.Month, pointageDate.Day, frm.Result.Hour, frm.Result.Minute, 0))
                                pg.AddParam("evtMag", CInt(gridRow(colDef.idMag)))
                                pg.AddParam("evt", "Modifié au central", 255, ParameterDirection.Input)
                                pg.Exec()
                            End Using
                        End If
                        ' The cell then shows text. The duration is cleared and not recomputed, so
                        ' it stays blank until the grid is filled again.
                        gridRow(curCol) = frm.Result.ToString("HH:mm")
                        gridRow(colDef.duree) = ""
                        gridRow(colDef.dureeMin) = 0
                    End If
                End Using
        End Select
    End Sub

    Protected Overrides Sub PrepareHeaders()
        ' The header shows the store selection title and the date range.
        headerTable = cp.PrepareHeaderTable()

        headerTable.Cells(0, 0).Text = My.Resources.TxtMagasin & gMagSelector.Title
        headerTable.Cells(1, 0).Text = String.Format(My.Resources.TxtPageDeDateDu0Au1, ucDateSel.StartDateStr, ucDateSel.EndDateStr)
    End Sub

    Private Sub ucDateSel_ValueChanged(sender As Object, e As EventArgs) Handles ucDateSel.ValueChanged
        ' Disables the action buttons as soon as the period changes, because the displayed rows
        ' belong to the previous range.
        EnableActionButtons(False)
    End Sub

    Protected Overrides Sub SaveDialogOptions()
        ' Stores the grouping checkbox; it is restored unchecked by default.
        gDialogOptMgr.SetOption(Me, chkGroupByVendeur)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkGroupByVendeur, False)
    End Sub

End Class
