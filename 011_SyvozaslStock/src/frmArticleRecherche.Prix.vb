' Handles price changes in the article search grid: recalculating a row's dependent columns after
' one price cell changes, and bulk price updates launched from dialogs. ProcessPrix and
' ProcessRevente check that rows are selected and open an options dialog. They then queue a worker
' (ProcessPVThread, ProcessPAMThread or ProcessPVRThread) on the thread pool and block on a modal
' progress window. Each worker walks fgResult from firstDataRow to lastDataRow and calls stored
' procedures through cProcExec for each eligible row. It then writes the new values back into the
' grid and finishes with ComputeMargeRemise per row and ComputeTotal. The workers read their
' options from the frmPrix and frmPVR fields, which are disposed only after the progress dialog
' returns.
Imports System.Data.SqlClient
Imports System.Threading
Imports Syvoza.slBase
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

Partial Public Class frmArticleRecherche
    Inherits frmBaseRech

    ''' <summary>
    ''' Recalculates the cells that depend on column col after its value changes. Purchase and sale
    ''' unit prices are multiplied by the quantity into their total columns, and the margin,
    ''' discount and grand totals are refreshed. Editing a sale price also ticks the row's selection
    ''' box.
    ''' </summary>
    Private Sub DisplayValueChange(ByVal gridRow As C1.Win.C1FlexGrid.Row, ByVal col As Integer)


        Select Case col

            Case colDef.pam

                ' Line total is quantity times unit price, e.g. qtt 4 and pam 12.5 give pat 50.
                gridRow.Item(colDef.pat) = CDec(gridRow.Item(colDef.qtt)) * CDbl(gridRow.Item(colDef.pam))
                ComputeMargeRemise(gridRow)
                ComputeTotal()

            Case colDef.pvm

                gridRow.Item(colDef.pvt) = CDec(gridRow.Item(colDef.qtt)) * CDbl(gridRow.Item(colDef.pvm))
                gridRow.Item(colDef.sel) = True
                ComputeMargeRemise(gridRow)
                ComputeTotal()

            Case colDef.pvsm
                gridRow.Item(colDef.pvst) = CDec(gridRow.Item(colDef.qtt)) * CDbl(gridRow.Item(col))
                gridRow.Item(colDef.sel) = True

                ComputeMargeRemise(gridRow)
                ComputeTotal()

            ' Each resale price column is followed by its coefficient column, so col + 1 receives
            ' price divided by purchase price, e.g. pr 30 with pa 15 gives 2.
            Case colDef.pr1, colDef.pr2, colDef.pr3, colDef.pr4, colDef.pr5

                ' A zero purchase price yields a coefficient of 0 instead of a Double division by
                ' zero, which would produce infinity or NaN.
                If CDbl(gridRow.Item(colDef.pa)) = 0 Then
                    gridRow.Item(col + 1) = 0
                Else
                    gridRow.Item(col + 1) = CDbl(gridRow.Item(col)) / CDbl(gridRow.Item(colDef.pa))
                End If

            Case colDef.mr1, colDef.mr2, colDef.mr3, colDef.mr4

        End Select

    End Sub

    ''' <summary>
    ''' Derives the margin ratios and discount of one row from its unit prices. Being Shared and
    ''' touching only the row, it is called both from cell edits and from the worker loops. Example:
    ''' pam 10, pvm 25, pvsm 20 give margePV 2.5, margePVS 2 and remise 0.2.
    ''' </summary>
    Private Shared Sub ComputeMargeRemise(ByVal gridRow As C1.Win.C1FlexGrid.Row)

        ' With no average purchase price both ratios are forced to 0 rather than divided by zero.
        If CDbl(gridRow.Item(colDef.pam)) = 0 Then

            gridRow.Item(colDef.margePV) = 0
            gridRow.Item(colDef.margePVS) = 0

        Else

            gridRow.Item(colDef.margePV) = CDbl(gridRow.Item(colDef.pvm)) / CDbl(gridRow.Item(colDef.pam))  'Marge 
            gridRow.Item(colDef.margePVS) = CDbl(gridRow.Item(colDef.pvsm)) / CDbl(gridRow.Item(colDef.pam))  'Remise

        End If

        ' Or evaluates both sides; if either sale price is missing the discount is shown as 0.
        If (CDbl(gridRow.Item(colDef.pvm)) = 0) Or (CDbl(gridRow.Item(colDef.pvsm)) = 0) Then

            gridRow.Item(colDef.remise) = 0

        Else

            gridRow.Item(colDef.remise) = 1 - (CDbl(gridRow.Item(colDef.pvsm)) / CDbl(gridRow.Item(colDef.pvm))) 'Prix Hors Marque

        End If

    End Sub

#Region "Traitement du changement de prix"

    ''' <summary>
    ''' Entry point for bulk changes of sale price, sale price on sale, or average purchase price.
    ''' At least one grid row must be checked first.
    ''' </summary>
    Private Sub ProcessPrix()

        Dim dlgResult As DialogResult

        If Not HasRowChecked() Then
            SyvozaMessage.Show(My.Resources.VousDevezSélectionnerAuMoinsUneLigne, _
                               My.Resources.DoubleCliquezSurLeTitreDeLaColonneDeSélectionPourSélectionnerToutesLesLignes, _
                               My.Resources.TitleModificationDesPrix)
            Exit Sub
        End If

        Try

            ' Kept in a field because the worker thread reads PriceToChange, Value,
            ' ApplyToSelection and the other options from it while it runs.
            frmPrix = New frmModifPrix()

            dlgResult = frmPrix.ShowDialog(HasRowChecked, dataRows)

            If dlgResult = System.Windows.Forms.DialogResult.OK Then
                Using progress As New ProgressWindow

                    progress.DisplayIcon(slTools.ProgressWindow.progressIcon.ProgressOnly)

                    Select Case frmPrix.PriceToChange
                        Case PriceToChange.PrixVente
                            progress.Text = My.Resources.TxtCalculDesPrixDeVente
                            ' Sale price and sale price on sale share the same worker, which picks
                            ' its columns and procedures from frmPrix.PriceToChange.
                            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ProcessPVThread, progress)
                        Case PriceToChange.PrixVenteSolde
                            progress.Text = My.Resources.TxtCalculDesPrixDeVenteSoldes
                            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ProcessPVThread, progress)
                        Case PriceToChange.PrixAchatMoyen
                            progress.Text = My.Resources.TxtCalculDesPrixDAchatMoyens
                            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ProcessPAMThread, progress)
                    End Select

                    ' The modal wait holds this method here while the worker runs. frmPrix is
                    ' therefore disposed only after the work ends.
                    progress.ShowDialog()


                End Using
            End If

            frmPrix.Dispose()
            frmPrix = Nothing


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Worker for sale price and sale price on sale, run on a pool thread with the progress window
    ''' as state. In fixed-price or reset mode it writes the value straight into the grid and stores
    ''' it with one procedure call per row. Otherwise it reads a base price for every store of the
    ''' row and multiplies it by a factor. It rounds the result, saves it per article and store, and
    ''' rebuilds the row's total and unit price from what was saved.
    ''' </summary>
    Private Sub ProcessPVThread(ByVal status As Object)

        Dim progress As slTools.IProgressCallback = CType(status, slTools.IProgressCallback)

        Dim idx As Integer

        Dim gridRow As C1.Win.C1FlexGrid.Row
        Dim newPrice As Double
        Dim total As Double
        Dim totalHT As Double
        Dim nbMag As Integer
        Dim ptrVal As Integer
        Dim ptrCur As Integer
        Dim dr As SqlDataReader = Nothing
        Dim cpParam As cProcExec = Nothing
        Dim cpCalc As cProcExec = Nothing
        Dim cpSet As cProcExec = Nothing
        Dim CurValue As Double = Nothing

        ' ptrVal is the total column and ptrCur the unit price column for the price being changed.
        If frmPrix.PriceToChange = PriceToChange.PrixVente Then
            ptrVal = colDef.pvt
            ptrCur = colDef.pvm            ' Col du PV du mag courant
        Else
            ptrVal = colDef.pvst
            ptrCur = colDef.pvsm            ' Col du PV Solde du mag courant
        End If

        If frmPrix.FixedPrice OrElse frmPrix.RAZ Then

            If frmPrix.PriceToChange = PriceToChange.PrixVente Then
                cpCalc = New cProcExec("UpdateStockPV")
            Else
                cpCalc = New cProcExec("UpdateStockPVS")
            End If

            ' Procedure parameters are declared once with placeholder values and refilled per row
            ' with ChangeParamValue. The row key depends on the grouping level: the article id,
            ' the colour with its model, or the model alone.
            Select Case CurrentCumul
                Case CumulEnum.none
                    cpCalc.AddParam("idArt", 0L)
                Case CumulEnum.couleur
                    cpCalc.AddParam("idCoul", 0)
                    cpCalc.AddParam("idMod", 0)
                Case CumulEnum.model
                    cpCalc.AddParam("idMod", 0)
            End Select
            cpCalc.AddParam("value", 0D)

        Else

            ' With MargePA the new price is purchase price times Value. Otherwise the current sale
            ' price is the base. For a sale price, Value acts as a discount rate, e.g. 0.2 on 50
            ' gives 40. For a sale price on sale, Value is used directly as the multiplier.
            If frmPrix.MargePA Then
                cpParam = New cProcExec("GetPA")
                CurValue = frmPrix.Value
            Else
                cpParam = New cProcExec("GetPV")

                If frmPrix.PriceToChange = PriceToChange.PrixVente Then
                    CurValue = 1 - frmPrix.Value
                Else
                    CurValue = frmPrix.Value
                End If

            End If

            Select Case CurrentCumul
                Case CumulEnum.none
                    cpParam.AddParam("idArt", 0L)
                Case CumulEnum.couleur
                    cpParam.AddParam("idCoul", 0)
                    cpParam.AddParam("idMod", 0)
                Case CumulEnum.model
                    cpParam.AddParam("idMod", 0)
            End Select

            If frmPrix.PriceToChange = PriceToChange.PrixVente Then
                cpSet = New cProcExec("SetPV", True)
            Else
                cpSet = New cProcExec("SetPVS", True)
            End If

            cpSet.AddParam("idArt", 0L)
            cpSet.AddParam("idMag", 0)
            cpSet.AddParam("prix", 0D)

        End If

        ' Grid redraw is suspended for the whole loop; the Finally block ends it.
        fgResult.BeginUpdate()

        Try
            progress.Begin(firstDataRow, lastDataRow)
            For idx = firstDataRow To lastDataRow

                ' Returning inside the Try still runs Finally, which reports the interruption,
                ' releases the procedures and refreshes totals.
                If progress.IsAborting Then
                    Return
                End If

                progress.StepTo(idx)
                System.Threading.Thread.Sleep(0)

                ' Without ApplyToSelection every data row is processed; with it only rows whose
                ' selection cell is checked.
                If frmPrix.ApplyToSelection = False OrElse (frmPrix.ApplyToSelection And CBool(fgResult.Item(idx, colDef.sel))) Then

                    ' Node rows are skipped, so only data rows are priced and saved.
                    If fgResult.Rows(idx).IsNode = False Then

                        gridRow = fgResult.Rows(idx)

                        progress.SetText(String.Format(My.Resources.TxtFormatCalculModele0, CStr(gridRow.Item(colDef.model))))

                        If frmPrix.FixedPrice OrElse frmPrix.RAZ Then

                            If frmPrix.RAZ Then
                                gridRow.Item(ptrCur) = 0
                                gridRow.Item(ptrVal) = 0
                            ElseIf frmPrix.FixedPrice Then
                                gridRow.Item(ptrCur) = frmPrix.Value
                                ' Fixed price total is unit value times quantity, e.g. 12.9 with
                                ' qtt 3 gives 38.7.
                                gridRow.Item(ptrVal) = CDbl(gridRow.Item(ptrCur)) * CInt(gridRow.Item(colDef.qtt))
                            End If

                            Select Case CurrentCumul
                                Case CumulEnum.none
                                    cpCalc.ChangeParamValue("idArt", gridRow.Item(colDef.idArt))
                                Case CumulEnum.couleur
                                    cpCalc.ChangeParamValue("idCoul", gridRow.Item(colDef.idCoul))
                                    cpCalc.ChangeParamValue("idMod", gridRow.Item(colDef.idMod))
                                Case CumulEnum.model
                                    cpCalc.ChangeParamValue("idMod", gridRow.Item(colDef.idMod))
                            End Select
                            cpCalc.ChangeParamValue("value", gridRow.Item(ptrCur))
                            cpCalc.Exec()

                        Else

                            ' Accumulators restart for each row because one row covers several
                            ' stores.
                            total = 0
                            totalHT = 0
                            nbMag = 0

                            Select Case CurrentCumul
                                Case CumulEnum.none
                                    cpParam.ChangeParamValue("idArt", gridRow.Item(colDef.idArt))
                                Case CumulEnum.couleur
                                    cpParam.ChangeParamValue("idCoul", gridRow.Item(colDef.idCoul))
                                    cpParam.ChangeParamValue("idMod", gridRow.Item(colDef.idMod))
                                Case CumulEnum.model
                                    cpParam.ChangeParamValue("idMod", gridRow.Item(colDef.idMod))
                            End Select

                            ' Each record holds the article id, the store id, the base price and,
                            ' in the fourth column, the weight applied to the new price in the
                            ' total.
                            dr = cpParam.ExecReader()
                            While dr.Read()

                                If progress.IsAborting Then
                                    Return
                                End If
                                System.Threading.Thread.Sleep(0)

                                ' Rounding follows the rule chosen in the dialog before the price
                                ' is saved, so the saved and displayed prices agree.
                                newPrice = frmPrix.ComputeArrondi(CDbl(dr.GetDecimal(2)) * CurValue)
                                cpSet.ChangeParamValue("idArt", dr.GetInt64(0))
                                cpSet.ChangeParamValue("idMag", dr.GetInt32(1))
                                cpSet.ChangeParamValue("prix", newPrice)
                                cpSet.Exec()

                                ' total builds the weighted sum; totalHT sums raw store prices so
                                ' an average can be taken when the quantity is zero.
                                total = total + (newPrice * CDbl(dr.GetDecimal(3)))     'Calcul du CA HorsTaxe
                                totalHT = totalHT + newPrice        'Premier total selon les magasins pour le calcul du PV Moyen

                                nbMag += 1

                            End While

                            dr.Close()

                            gridRow.Item(ptrVal) = total

                            ' With zero quantity the unit price is the store average, e.g. 40 and
                            ' 44 give 42; with no stores it is 0. Otherwise it is total over
                            ' quantity, e.g. 420 / 10 gives 42.
                            If CDec(gridRow.Item(colDef.qtt)) = 0D Then
                                If nbMag = 0 Then
                                    gridRow.Item(ptrCur) = 0
                                Else
                                    gridRow.Item(ptrCur) = totalHT / nbMag
                                End If
                            Else
                                gridRow.Item(ptrCur) = total / CDec(gridRow.Item(colDef.qtt))

                            End If
                        End If

                        ComputeMargeRemise(gridRow)

                    End If
                End If
            Next

        Catch ex As ThreadAbortException
            Exit Sub
        Catch ex As ThreadInterruptedException
            Exit Sub
        Catch ex As Exception
            If frmPrix IsNot Nothing Then
                SyvozaMessage.Show(My.Resources.ErrorErreurInattendueLorsDeLaModificationDesPrix, _
                                    cTools.GetFullExceptionText(ex), _
                                    My.Resources.TitleModificationDesPrix, _
                                    SyvozaMessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
            End If
            Exit Sub
        Finally
            If progress.IsAborting Then
                SyvozaMessage.Show(My.Resources.ErrorLOperationAEteInterrompueSeuleUnePartieDesArticlesA, _
                                    My.Resources.TitleModificationDesPrix, _
                                    SyvozaMessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
            End If
            If dr IsNot Nothing AndAlso dr.IsClosed = False Then
                dr.Close()
            End If

            ' cpSet is created together with cpParam in the computed branch, so both are released
            ' under the same test.
            If cpParam IsNot Nothing Then
                cpParam.Dispose()
                cpSet.Dispose()
            End If
            If cpCalc IsNot Nothing Then
                cpCalc.Dispose()
            End If

            ' Totals, column widths and redraw are restored whatever way the loop ended, and
            ' progress.End is reached last.
            ComputeTotal()
            fgResult.AutoSizeCols()
            fgResult.EndUpdate()
            If progress IsNot Nothing Then
                progress.End()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Worker that replaces each selected row's average purchase price with a chosen reference and
    ''' mirrors the change in the database. The reference is the purchase price, one of the five
    ''' resale prices, or the current average scaled by a percentage. When at least one row changed,
    ''' the operation is logged for every selected store.
    ''' </summary>
    Private Sub ProcessPAMThread(ByVal status As Object)

        Dim progress As slTools.IProgressCallback = CType(status, slTools.IProgressCallback)

        Dim idx As Integer

        Dim gridRow As C1.Win.C1FlexGrid.Row
        Dim ptr As Integer
        Dim dr As SqlDataReader = Nothing
        Dim cpReset As New cProcExec("UpdateStockResetPAM")
        Dim i As Integer = 0

        Select Case CurrentCumul
            Case CumulEnum.none
                cpReset.AddParam("idArt", 0L)
            Case CumulEnum.couleur
                cpReset.AddParam("idCoul", 0)
                cpReset.AddParam("idMod", 0)
            Case CumulEnum.model
                cpReset.AddParam("idMod", 0)
        End Select
        ' The server receives the same reference number, and the percentage when relevant, so it
        ' applies the rule used for the grid.
        cpReset.AddParam("paRef", frmPrix.PAMRef)

        ' PAMRef 0 is the purchase price, 6 the current average, and 1 to 5 a resale price. Resale
        ' columns sit two apart because each is followed by its coefficient, so PAMRef 3 gives pr1
        ' + 4.
        Select Case frmPrix.PAMRef
            Case 0
                ptr = colDef.pa
            Case 6
                ptr = colDef.pam
                cpReset.AddParam("percent", frmPrix.PercentPAM)
            Case Else
                ptr = colDef.pr1 + ((frmPrix.PAMRef - 1) * 2)
        End Select

        fgResult.BeginUpdate()

        Try
            progress.Begin(firstDataRow, lastDataRow)
            For idx = firstDataRow To lastDataRow

                If progress.IsAborting Then
                    Return
                End If

                progress.StepTo(idx)
                System.Threading.Thread.Sleep(0)

                If frmPrix.ApplyToSelection = False OrElse (frmPrix.ApplyToSelection And CBool(fgResult.Item(idx, colDef.sel))) Then

                    If fgResult.Rows(idx).IsNode = False Then

                        gridRow = fgResult.Rows(idx)

                        progress.SetText("Calcul modèle: " & CStr(gridRow.Item(colDef.model)))
                        ' Scaling uses the old average, e.g. pam 10 with PercentPAM 1.1 gives 11.
                        If ptr = colDef.pam Then
                            gridRow.Item(colDef.pam) = CDbl(gridRow.Item(ptr)) * frmPrix.PercentPAM
                        Else
                            gridRow.Item(colDef.pam) = gridRow.Item(ptr)
                        End If

                        gridRow.Item(colDef.pat) = CDbl(gridRow.Item(ptr)) * CDec(gridRow.Item(colDef.qtt))
                        Select Case CurrentCumul
                            Case CumulEnum.none
                                cpReset.ChangeParamValue("idArt", gridRow.Item(colDef.idArt))
                            Case CumulEnum.couleur
                                cpReset.ChangeParamValue("idCoul", gridRow.Item(colDef.idCoul))
                                cpReset.ChangeParamValue("idMod", gridRow.Item(colDef.idMod))
                            Case CumulEnum.model
                                cpReset.ChangeParamValue("idMod", gridRow.Item(colDef.idMod))
                        End Select

                        cpReset.Exec()

                        ' Counts rows actually updated, to decide whether to log and how many to
                        ' report.
                        i += 1

                        ComputeMargeRemise(gridRow)

                    End If

                End If

            Next

        Catch ex As ThreadAbortException
            Exit Sub
        Catch ex As ThreadInterruptedException
            Exit Sub
        Catch ex As Exception
            If frmPrix IsNot Nothing Then
                SyvozaMessage.Show(My.Resources.ErrorErreurInattendueLorsDeLaModificationDesPrix, _
                                    cTools.GetFullExceptionText(ex), _
                                    My.Resources.TitleModificationDesPrix, _
                                    SyvozaMessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
            End If
            Exit Sub
        Finally
            If progress.IsAborting Then
                SyvozaMessage.Show(My.Resources.ErrorLOperationAEteInterrompueSeuleUnePartieDesArticlesA, _
                                    My.Resources.TitleModificationDesPrix, _
                                    SyvozaMessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
            End If
            If dr IsNot Nothing AndAlso dr.IsClosed = False Then
                dr.Close()
            End If

            cpReset.Dispose()
            cpReset = Nothing

            ' The log message combines the price type, the row count and the grouping level. One
            ' entry is written per store in gMagSelector.
            If i <> 0 Then
                Dim typePrix As String
                Dim what As String = ""
                Dim msg As String
                Select Case frmPrix.PAMRef
                    Case 0
                        typePrix = My.Resources.TxtPrixDAchat
                    Case 6
                        typePrix = My.Resources.TxtPrixDAchatMoyen
                    Case Else
                        typePrix = String.Format(My.Resources.TxtFormatPrixDeRevente0, frmPrix.PAMRef)
                End Select

                Select Case CurrentCumul
                    Case CumulEnum.none
                        what = My.Resources.TxtArticles
                    Case CumulEnum.couleur
                        what = My.Resources.TxtCouleursDansDesModeles
                    Case CumulEnum.model
                        what = My.Resources.TxtModeles
                End Select

                msg = String.Format(My.Resources.TxtFormatRemplacementDesPAMParLes0_typePrix_Pour1_nombre_2_artMod, typePrix, i, what)
                For idx = 1 To gMagSelector.SelectedElemList.Count
                    slCommun.Utils.LogOperation(CInt(gMagSelector.SelectedElemList.Item(idx - 1).Item("id")), _
                                    msg, 0.0, 0D, _
                                    TypeOperation.MajPAM, 0, False, False)
                Next

            End If

            ComputeTotal()
            fgResult.AutoSizeCols()
            fgResult.EndUpdate()

            If progress IsNot Nothing Then
                progress.End()
            End If
        End Try

    End Sub
#End Region

#Region "Traitement de la revente"

    ''' <summary>
    ''' Entry point for setting a resale price. Only resale prices whose formula depends on the unit
    ''' can be chosen. If exactly one qualifies it is taken without asking; if several do, the user
    ''' picks from a list.
    ''' </summary>
    Private Sub ProcessRevente()

        Dim dlgResult As DialogResult
        Dim dol As List(Of ListItem)

        If Not HasRowChecked() Then
            SyvozaMessage.Show(My.Resources.VousDevezSélectionnerAuMoinsUneLigne, _
                               My.Resources.DoubleCliquezSurLeTitreDeLaColonneDeSélectionPourSélectionnerToutesLesLignes, _
                               My.Resources.TitleModificationDesPrix)
            Exit Sub
        End If

        dol = New List(Of ListItem)

        ' numPR is reset so that a cancelled choice can be detected below.
        numPR = 0

        For i As Integer = 1 To 5
            If gPrixReventeMgr.FormuleRevente(i).Dependency = TypePrixRevente.Unite Then
                dol.Add(New ListItem(String.Format(My.Resources.TxtFormatPrixDeRevente0, i), i))
            End If
        Next

        ' When all five resale prices depend on a formula, nothing can be set, and the method
        ' stops with an error.
        If dol.Count = 0 Then
            SyvozaMessage.Show(My.Resources.ErrorOperationImpossible, _
                               My.Resources.ErrorLes5PrixDeReventeUtilisentUneFormuleIlsNePeuventDonc, _
                               My.Resources.TitleModificationDesPrix, _
                               SyvozaMessageBoxButtons.OK, _
                               MessageBoxIcon.Error)
            Exit Sub
        ElseIf dol.Count = 1 Then
            numPR = dol.Item(0).ID
        Else
            Using frmListElem As New frmList
                dlgResult = frmListElem.ShowDialog(My.Resources.TitleSelectionDuPrixDeReventeADefinir, dol)
                If dlgResult = System.Windows.Forms.DialogResult.OK Then
                    numPR = CInt(frmListElem.ResultValue)
                End If
            End Using
            ' Cancelling the list leaves numPR at 0 and ends the operation.
            If numPR = 0 Then
                Exit Sub
            End If
        End If

        frmPVR = New frmPVRevente()

        ' frmPVR stays in a field so ProcessPVRThread can read its options while the progress
        ' dialog blocks here.
        dlgResult = frmPVR.ShowDialog(numPR, HasRowChecked)

        If dlgResult = System.Windows.Forms.DialogResult.OK Then
            Dim progress As New ProgressWindow

            progress.Text = My.Resources.TxtCalculDesPrixDeRevente
            progress.DisplayIcon(slTools.ProgressWindow.progressIcon.ProgressOnly)
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ProcessPVRThread, progress)
            progress.ShowDialog()
            progress.Dispose()
            progress = Nothing
        End If
        frmPVR.Dispose()
        frmPVR = Nothing
    End Sub

#End Region


End Class
