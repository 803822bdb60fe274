' Part of the article search form: it declares the enums that index the result grid's columns and
' select the cumulation, quantity filter, grouping and price views, and it fills the resale price
' (PR) columns. FillPRCols computes five resale prices for each data row through gPrixReventeMgr.
' ProcessPVRThread runs with an IProgressCallback, applying one price chosen in frmPVR to each
' eligible row through the UpdatePVR command and then mirroring it into the grid. Both methods
' skip group node rows, store each price next to its ratio to the purchase price, and write a zero
' ratio when the purchase price is zero.
#Region "Imports"
Imports System.Threading
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slCommun.defs
Imports Syvoza.slConnect
Imports Syvoza.slTools
#End Region

Partial Public Class frmArticleRecherche
    Inherits frmBaseRech

#Region "Declarations"
#End Region

#Region "Properties"
#End Region

#Region "Consts & Enums"
    Private Enum CumulEnum
        model
        couleur
        none
    End Enum

    ''' <summary>
    ''' withQTPV and withoutQTPV share the values of Deleted (7) and CanDelete (8), so a Select Case
    ''' on this enum cannot tell the aliases apart.
    ''' </summary>
    Friend Enum FiltreQttEnum
        All
        Zero
        Positif
        Negatif
        LessThan
        MoreThan
        Soldes
        Deleted
        CanDelete
        ' Other names of the two reference views (hidden, hideable).
        withQTPV = Deleted
        withoutQTPV = CanDelete
    End Enum

    Private Enum GroupColsEnum
        none
        fourn
        fournCat
        cat
        catFourn
    End Enum

    ''' <summary>
    ''' Member order is the grid column index. pr1 through mr5 must stay alternating price/ratio
    ''' pairs, because code addresses price k at pr1 + 2k and its ratio in the next column.
    ''' </summary>
    Private Enum colDef
        sel
        idArt
        ean
        fourn
        cat
        image
        scat
        model
        couleur
        taille
        longueur
        observation
        reference
        designationArt
        criteres
        qtt
        emplacement
        pam
        pa
        pat
        pvm
        pvt
        margePV
        pvsm
        pvst
        margePVS
        remise
        pr1
        mr1
        pr2
        mr2
        pr3
        mr3
        pr4
        mr4
        pr5
        mr5
        idMod
        idCoul
        idTail
        idLong
        idCat
        idFourn
        poids
        lastCol
    End Enum

    ''' <summary>
    ''' PAMoyen has the same value as All (0).
    ''' </summary>
    Private Enum VisuPrixEnum
        All
        None
        PA
        PV
        PR
        PVPVS
        PAPV
        ' The view with every price, average purchase price included.
        PAMoyen = All
    End Enum

#End Region

#Region "Methods"

#Region "Thread PR"

    Private Sub ProcessPVRThread(status As Object)
        Dim o As IProgressCallback, i As Integer, r As Row
        Dim prxRevente As Double
        ' Gets the callbacks object
        o = status
        ' pr1 is column 27, so for numPR = 3 this gives 27 + 4 = 31, the pr3 column, with mr3 at
        ' 32.
        Dim colIdx As Integer = colDef.pr1 + (numPR - 1) * 2
        Dim p As New cProcExec("UpdatePVR")
        ' The parameters get placeholder values here so that ChangeParamValue can set them for
        ' each row. Which ids are sent depends on the current cumulation level.
        Select Case CurrentCumul
            Case CumulEnum.none
                p.AddParam("idArt", CLng(0))
            Case CumulEnum.couleur
                p.AddParam("idCoul", 0)
                p.AddParam("idMod", 0)
            Case CumulEnum.model
                p.AddParam("idMod", 0)
        End Select
        p.AddParam("numPR", numPR)
        p.AddParam("value", CDec(0))
        ' Suspends the grid repainting
        fgResult.BeginUpdate()

        Try
            ' Begins the update process
            o.Begin(firstDataRow, lastDataRow)
            ' The progress range matches the row range, so StepTo(i) reports the row number
            ' directly.
            For i = firstDataRow To lastDataRow
                If o.IsAborting Then
                    Exit For
                End If
                o.StepTo(i)
                ' Allows the Abort message to be processed
                Thread.Sleep(0)

                ' With ApplyToSelection set, only rows whose sel column is checked are updated.
                ' Otherwise every data row is updated.
                If frmPVR.ApplyToSelection = False OrElse (frmPVR.ApplyToSelection And CBool(fgResult(i, colDef.sel))) Then
                    If Not fgResult.Rows(i).IsNode Then
                        r = fgResult.Rows(i)
                        o.SetText(String.Format(My.Resources.TxtFormatCalculModele0, CStr(r.Item(colDef.model))))
                        Select Case CurrentCumul
                            Case CumulEnum.none
                                p.ChangeParamValue("idArt", r.Item(colDef.idArt))
                            Case CumulEnum.couleur
                                p.ChangeParamValue("idCoul", r.Item(colDef.idCoul))
                                p.ChangeParamValue("idMod", r.Item(colDef.idMod))
                            Case CumulEnum.model
                                p.ChangeParamValue("idMod", r.Item(colDef.idMod))
                        End Select
                        ' PA adds a markup to the purchase price; for example, Value 0.2 and pa 50
                        ' round 60. PV takes a discount off pvm, and FixedPrice uses Value as is.
                        If frmPVR.PA Then
                            prxRevente = frmPVR.ComputeArrondi((1 + frmPVR.Value) * CDbl(r.Item(colDef.pa)))
                        ElseIf frmPVR.PV Then
                            prxRevente = frmPVR.ComputeArrondi((1 - frmPVR.Value) * CDbl(r.Item(colDef.pvm)))
                        ElseIf frmPVR.FixedPrice Then
                            prxRevente = frmPVR.Value
                        End If
                        p.ChangeParamValue("value", prxRevente)
                        ' The command runs for the row before the grid cells are changed.
                        p.Exec()
                        r(colIdx) = prxRevente
                        ' The ratio column holds price / pa, so 60 / 50 gives 1.2.
                        If CDbl(r.Item(colDef.pa)) = 0 Then
                            r(colIdx + 1) = 0
                        Else
                            r(colIdx + 1) = prxRevente / CDbl(r.Item(colDef.pa))
                        End If
                    End If
                End If
            Next

        Catch ThreadAbortEx As ThreadAbortException
            ' When a thread is aborting, it receives a ThreadAbortException. 
            ' If handled, the next statement is executed before the thread really terminates
        Catch ThreadIntEx As ThreadInterruptedException
            ' If ever the thread is interrupted (by Sleep or Wait method), it can handle
            ' the ThreadInterruptedException for finishing gracefully
        Finally
            ' The command is disposed, and the grid is resized and repainted, even when the loop
            ' ends early through abort or interruption.
            If Not (p Is Nothing) Then
                p.Dispose()
                p = Nothing
            End If
            fgResult.AutoSizeCols()
            ' Enables the list and hence repaints the entire view
            fgResult.EndUpdate()
            If Not (o Is Nothing) Then
                o.End()
            End If
        End Try

    End Sub

    Private Sub FillPRCols()
        Dim i As Integer
        Dim k As Integer
        ' The array has six elements (0 to 5). ComputePR fills it, and only indices 1 to 5 are
        ' read below.
        Dim prix(5) As Double
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        For i = firstDataRow To lastDataRow
            If Not fgResult.Rows(i).IsNode Then
                ' The ComputePR overload depends on the cumulation: the article id as a Long,
                ' model plus colour, or model with colour 0.
                Select Case CurrentCumul
                    Case CumulEnum.none
                        gPrixReventeMgr.ComputePR(CLng(fgResult(i, colDef.idArt)), _
                                                  CDbl(fgResult(i, colDef.pa)), _
                                                  CDbl(fgResult(i, colDef.pvm)), prix)
                    Case CumulEnum.couleur
                        gPrixReventeMgr.ComputePR(CInt(fgResult(i, colDef.idMod)), _
                                                  CInt(fgResult(i, colDef.idCoul)), _
                                                  CDbl(fgResult(i, colDef.pa)), _
                                                  CDbl(fgResult(i, colDef.pvm)), prix)
                    Case CumulEnum.model
                        gPrixReventeMgr.ComputePR(CInt(fgResult(i, colDef.idMod)), 0, _
                                                  CDbl(fgResult(i, colDef.pa)), _
                                                  CDbl(fgResult(i, colDef.pvm)), prix)
                End Select
                ' Maps prix(1..5) onto the pr1..pr5 columns, each followed by its ratio to pa.
                For k = 0 To 4
                    fgResult(i, colDef.pr1 + k * 2) = prix(k + 1)
                    ' protecte against division by 0
                    If CDbl(fgResult(i, colDef.pa)) = 0 Then
                        fgResult(i, colDef.pr1 + k * 2 + 1) = 0
                    Else
                        fgResult(i, colDef.pr1 + k * 2 + 1) = CDbl(fgResult(i, colDef.pr1 + k * 2)) / CDbl(fgResult(i, colDef.pa))
                    End If
                Next
            End If
        Next
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        fgResult.AutoSizeCols()
        ' Marks the PR columns as computed for the current result.
        PRFilled = True

    End Sub

#End Region

#End Region

End Class
