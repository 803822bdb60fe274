' Runs report stored procedures through cProcExec and writes the returned rows into a C1FlexGrid,
' either as sales statistics (the cBaseStatReport family) or as stock and order figures (the
' cBaseStockReport family). Each subclass picks the procedure name and, through an
' AddExtendedParam override, its extra filter parameters. The base FillGrid adds the common
' parameters and calls AddExtendedParam only when the constructor's extended value is not -1. It
' then runs the reader and turns each row into grid cells. Grid positions come from colDef plus
' statColDef or stockColDef, and reader positions come from the statRetCols, stockRetCols and
' stockCommRetCols enums, so these must match the procedures' column order. Stat reports also add
' purchase and selling totals into public fields, and a compare run fills comparison columns on
' rows that an earlier run has added.
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports C1.Win.C1FlexGrid

'Requetes dans 3 modes : defaut, aggregat TypeStatEnum(0 - 1) et aggregat TypeStatEnum(2) : default x % ;aggregat1 x % + gain+taux ACH ;  aggregAT2 : vente + HT
Public Class cBaseStatReport

    ''' <summary>
    ''' Command for the stored procedure named in the constructor; FillGrid adds every parameter to
    ''' it, runs it and disposes it at the end.
    ''' </summary>
    Protected pr As cProcExec
    ''' <summary>
    ''' Extra filter value given by a subclass, such as a category, supplier or station id; -1 means
    ''' AddExtendedParam is never called.
    ''' </summary>
    Protected extParam As Integer

    '0 no filtering; else on idTypeBouton
    Protected idSCat As Integer

    '0 no filter; 1 on idtypebouton
    Protected filterCrit As Byte

    '0 all vendeurs; >0 only this one
    Protected idVendeur As Integer = -1

    ''' <summary>
    ''' Running totals of purchase, selling and selling-excluding-tax amounts. FillGrid and the
    ''' hourly override only add to them and no method here resets them, so they accumulate over
    ''' every run on the same instance.
    ''' </summary>
    Public PV As Double = 0
    Public PA As Double = 0
    Public PVHT As Double = 0

    ''' <summary>
    ''' True sends filtercrit 0 (no filter) and False sends 1; filterCrit is 0 when this is never
    ''' set.
    ''' </summary>
    Public WriteOnly Property useAllCrit() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                filterCrit = 0
            Else
                filterCrit = 1
            End If
        End Set
    End Property
    ''' <summary>
    ''' set vendeur or -1 for all vendeur
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property setIdVendeur() As Integer
        Set(ByVal value As Integer)
            idVendeur = value
        End Set
    End Property
    ''' <summary>
    ''' procName selects the stored procedure. Leaving extendedParam at -1 means no subclass filter
    ''' parameters are sent; sCat is kept for AddExtendedParam.
    ''' </summary>
    Public Sub New(ByVal procName As String, Optional ByVal extendedParam As Integer = -1, Optional ByVal sCat As Integer = -1)
        pr = New cProcExec(procName)
        extParam = extendedParam
        idSCat = sCat
    End Sub

    Protected Overridable Sub AddExtendedParam()
        ' The sub-category is optional: 0 or any negative value, including the default -1, leaves
        ' idSCat out of the call.
        If (idSCat > 0) Then pr.AddParam("idSCat", idSCat)
    End Sub
    ''' <summary>
    ''' Fills Grid
    ''' </summary>
    ''' <param name="fGrid">flex grid to fill</param>
    ''' <param name="ctrlDate">select daterange</param>
    ''' <param name="stat">which stat</param>
    ''' <param name="compareMode">if compareMode Then reads 2 dates</param>
    ''' <returns>number of rows processed</returns>
    ''' <remarks></remarks>
    Public Overridable Function FillGrid(ByVal fGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal ctrlDate As ucDateRange, _
                                    ByVal stat As TypeStatEnum, ByVal compareMode As Boolean, ByVal compareAVMode As Boolean) As Integer
        ' Stays 0 in compare mode, where only existing rows are updated, so the return value
        ' counts rows only for a normal run.
        Dim nbRow As Integer = 0
        pr.AddParam("user", gDBConfigMgr.userId)
        pr.AddParam("filtercrit", filterCrit)
        pr.AddParam("datedebut", ctrlDate.StartDateStr())
        pr.AddParam("datefin", ctrlDate.EndDateStr())
        pr.AddParam("typestat", stat)
        ' typestat carries the TypeStatEnum value, and idVendeur carries the value given through
        ' setIdVendeur, -1 by default.
        pr.AddParam("idVendeur", idVendeur)
        ' Subclass parameters such as idCat are added only when the constructor received an
        ' extended value other than -1, so idSCat is also skipped in that case.
        If (extParam <> -1) Then
            AddExtendedParam()
        End If
        Dim myReader As SqlClient.SqlDataReader = pr.ExecReader()

        'Process data
        'if mode : modify, else line added
        If (compareMode) Then
            While (myReader.Read())
                ' The search starts at row 1 in column statRetCols.Label + 1, which is
                ' colDef.libelle (1). The match ignores case, needs the full text and wraps around
                ' the grid.
                Dim myRow As Integer = fGrid.FindRow(myReader.GetString(statRetCols.Label), 1, statRetCols.Label + 1, False, True, True)
                If (myRow <> -1) Then
                    With fGrid.Rows(myRow)
                        .Item(statColDef.qteComp) = myReader.GetDecimal(statRetCols.Quantite)
                        ' With compareAVMode the comparison amount is the selling total for
                        ' aggregat1 and the purchase total for any other stat, instead of Montant.
                        If (compareAVMode) Then
                            'test si prix vente
                            If (stat = TypeStatEnum.aggregat1) Then
                                .Item(statColDef.mntComp) = myReader.GetDecimal(statRetCols.PrixVente)
                            Else
                                .Item(statColDef.mntComp) = myReader.GetDecimal(statRetCols.PrixAchat)
                            End If

                        Else
                            .Item(statColDef.mntComp) = myReader.GetDecimal(statRetCols.Montant)
                        End If

                        ' These totals come from the matched comparison rows. Unlike AddLine, rows
                        ' labelled -DIVERS- are included here, and PVHT is not summed.
                        PA += myReader.GetDecimal(statRetCols.PrixAchat)
                        PV += myReader.GetDecimal(statRetCols.PrixVente)

                        ' The comparison ratio is selling over purchase, rounded to 2 places, so
                        ' 150 / 100 gives 1.5. With a zero purchase total, tauxComp is left as it
                        ' was.
                        If (myReader.GetDecimal(statRetCols.PrixAchat) <> 0) Then
                            .Item(statColDef.tauxComp) = Math.Round(myReader.GetDecimal(statRetCols.PrixVente) / myReader.GetDecimal(statRetCols.PrixAchat), 2)
                        End If
                    End With
                End If
            End While

            ' The difference columns are computed only after every comparison value is in place.
            ProcessDifferenceCols(fGrid, stat, compareAVMode)

        Else
            'read all data
            While (myReader.Read() = True)
                AddLine(fGrid, myReader, stat)
                nbRow += 1
            End While
        End If
        myReader.Close()
        pr.Dispose()
        Return nbRow
    End Function

    ''' <summary>
    ''' Appends one grid row per reader row, writes its label, amount and quantity, adds to the
    ''' running totals and derives the ratio and gain columns.
    ''' </summary>
    Private Sub AddLine(ByVal fGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal myReader As SqlClient.SqlDataReader, ByVal stat As TypeStatEnum)
        ' rang is the row count minus 2 after the add. For example, a grid that had 2 rows before
        ' the add (count 3) numbers the new row 1.
        Dim newRow As Row = fGrid.Rows.Add()
        'numero
        newRow.Item(colDef.rang) = fGrid.Rows.Count - 2
        'libelle
        newRow.Item(colDef.libelle) = myReader.GetString(statRetCols.Label)
        'sum CM
        newRow.Item(colDef.montant) = myReader.GetDecimal(statRetCols.Montant)
        'sum of quantite
        newRow.Item(colDef.quantite) = myReader.GetDecimal(statRetCols.Quantite)
        ' Rows labelled -DIVERS- (exact, case-sensitive text) stay out of PA and PV but still
        ' count in PVHT below.
        If CStr(newRow.Item(colDef.libelle)) <> "-DIVERS-" Then
            PA += myReader.GetDecimal(statRetCols.PrixAchat)
            PV += myReader.GetDecimal(statRetCols.PrixVente)


        End If
        PVHT += myReader.GetDecimal(statRetCols.PrixVenteHT)

        ' taux is selling over purchase, and gain is selling excluding tax minus purchase, both
        ' rounded to 2 places. For example, PV 150, PVHT 125 and PA 100 give taux 1.5 and gain 25.
        ' A zero purchase total sets both to 0.
        If (myReader.GetDecimal(statRetCols.PrixAchat) <> 0) Then
            newRow.Item(statColDef.taux) = Math.Round(myReader.GetDecimal(statRetCols.PrixVente) / myReader.GetDecimal(statRetCols.PrixAchat), 2)
            newRow.Item(statColDef.gain) = Math.Round(myReader.GetDecimal(statRetCols.PrixVenteHT) - myReader.GetDecimal(statRetCols.PrixAchat), 2)
        Else
            newRow.Item(statColDef.taux) = 0
            newRow.Item(statColDef.gain) = 0
        End If
    End Sub
    'process colmuns 
    Private Sub ProcessDifferenceCols(ByVal fGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal stat As TypeStatEnum, ByVal compareStatMode As Boolean)
        ' Writes qteDiff and mntDiff for every non-fixed row from the current and comparison
        ' columns. Rows that received no comparison value have empty cells, which CType and CDbl
        ' turn into 0.
        Dim i As Integer
        For i = fGrid.Rows.Fixed To fGrid.Rows.Count - 1
            With fGrid.Rows(i)
                ' The sign depends on the mode. Normally it is current minus comparison, so
                ' quantite 10 and qteComp 7 give 3. With compareAVMode and a stat other than
                ' aggregat2 it is comparison minus current, giving -3.
                If (compareStatMode = False OrElse stat = TypeStatEnum.aggregat2) Then
                    .Item(statColDef.qteDiff) = CType(.Item(colDef.quantite), Decimal) - CType(.Item(statColDef.qteComp), Decimal)
                    .Item(statColDef.mntDiff) = CDbl(.Item(colDef.montant)) - CDbl(.Item(statColDef.mntComp))
                Else
                    .Item(statColDef.qteDiff) = CType(.Item(statColDef.qteComp), Decimal) - CType(.Item(colDef.quantite), Decimal)
                    .Item(statColDef.mntDiff) = CDbl(.Item(statColDef.mntComp)) - CDbl(.Item(colDef.montant))
                End If


            End With
        Next
    End Sub
End Class

Public Class cStatFourn
    Inherits cBaseStatReport
    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        ' idCat becomes the extended value, and idSCat is kept as the optional sub-category.
        MyBase.New("R_RepartStatFournCat", idCat, idSCat)
    End Sub

    ''' <summary>
    ''' Sends idCat first, then lets the base add idSCat when it is above 0; none of this is sent
    ''' when idCat is -1.
    ''' </summary>
    Protected Overrides Sub AddExtendedParam()
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class

Public Class cStatGroupe
    Inherits cBaseStatReport
    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStatGroupeCat", idCat, idSCat)
    End Sub

    ''' <summary>
    ''' Same parameter pattern as cStatFourn: idCat, then the base's optional idSCat.
    ''' </summary>
    Protected Overrides Sub AddExtendedParam()
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class
Public Class cStatCat
    Inherits cBaseStatReport
    ''' <summary>
    ''' idFourn < 0 for no fourn selectced
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer)
        ' Only one value is taken, so idSCat stays at its default of -1.
        MyBase.New("R_RepartStatCatFourn", idFourn)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Does not call the base, so no idSCat parameter is ever sent for this report.
        pr.AddParam("idFourn", extParam)
    End Sub

End Class
Public Class cStatSousCat
    Inherits cBaseStatReport

    Public Sub New(ByVal idCat As Integer)
        MyBase.New("R_RepartStatSousCatCat", idCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Only idCat is sent; this report takes no sub-category.
        pr.AddParam("idCat", extParam)
    End Sub

End Class
''' <summary>
''' idCat < 0 for no cat selected
''' </summary>
''' <remarks></remarks>
Public Class cStatCouleur
    Inherits cBaseStatReport

    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStatCoulCat", idCat, idSCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' idCat first, then the base adds idSCat when it is above 0.
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class
''' <summary>
''' idCat < 0 for no cat selected
''' </summary>
''' <remarks></remarks>
Public Class cStatTaille
    Inherits cBaseStatReport

    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStatTailleCat", idCat, idSCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Same idCat and optional idSCat pattern as the colour report.
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class
Public Class cStatModelFourn
    Inherits cBaseStatReport

    ''' <summary>
    ''' idFourn < 0 for no fourn selected
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer)
        MyBase.New("R_RepartStatModFourn", idFourn)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Only idFourn is sent, with no base call.
        pr.AddParam("idFourn", extParam)
    End Sub

End Class
Public Class cStatModelCat
    Inherits cBaseStatReport

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStatModCat", idCat, idSCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' idCat first, then the base adds idSCat when it is above 0.
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub

End Class
Public Class cStatBoutique
    Inherits cBaseStatReport

    Public Sub New()
        ' PosteId becomes the extended value. There is no AddExtendedParam override, so the
        ' inherited one applies and idSCat keeps its default of -1.
        MyBase.New("R_RepartStatBoutique", MyPoste.PosteId)
    End Sub
End Class
Public Class cStatBoutiqueFourn
    Inherits cBaseStatReport

    ''' <summary>
    ''' idFourn < 0 for no cat selected
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer)
        ' Shares its procedure with cStatBoutiqueCat, which fills the opposite filter.
        MyBase.New("R_RepartStatBoutiqueFournCat", idFourn)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' idCat is fixed to 0 here so that only the supplier filters the shared procedure.
        pr.AddParam("idFourn", extParam)
        pr.AddParam("idCat", 0)
    End Sub
End Class
Public Class cStatBoutiqueCat
    Inherits cBaseStatReport

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStatBoutiqueFournCat", idCat, idSCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        pr.AddParam("idFourn", 0)
        ' idFourn is fixed to 0 here, while idCat and the optional idSCat carry the filter.
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class
Public Class cStatReportClient
    Inherits cBaseStatReport

    Public Sub New()
        ' PosteId becomes the extended value; the inherited AddExtendedParam applies, and idSCat
        ' keeps its default of -1.
        MyBase.New("R_RepartStatVClient", MyPoste.PosteId)
    End Sub
End Class
Public Class cStatHoraire
    Inherits cBaseStatReport

    ''' <summary>
    ''' True groups rows into hour ranges read from the BornesHoraires table; False falls back to
    ''' the base FillGrid unchanged.
    ''' </summary>
    Private useBornes As Boolean

    Public Sub New(ByVal useBorne As Boolean)
        ' No extended value is given, so AddExtendedParam is never called for this report.
        MyBase.New("R_RepartStatHeure")
        useBornes = useBorne
    End Sub
    Public Overrides Function FillGrid(ByVal fGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal ctrlDate As ucDateRange, _
                                    ByVal stat As TypeStatEnum, ByVal compareMode As Boolean, ByVal compareAVMode As Boolean) As Integer
        If (useBornes) Then
            Dim nbRow As Integer = 0
            pr.AddParam("user", gDBConfigMgr.userId)
            pr.AddParam("filtercrit", filterCrit)
            pr.AddParam("datedebut", ctrlDate.StartDateStr())
            pr.AddParam("datefin", ctrlDate.EndDateStr())
            pr.AddParam("typestat", stat)
            pr.AddParam("idVendeur", idVendeur)
            If (extParam <> -1) Then
                AddExtendedParam()
            End If
            Dim myReader As SqlClient.SqlDataReader = pr.ExecReader()

            'Process data
            'if mode : modify, else line added
            If (compareMode) Then
            Else
                'read all data
                Dim c As Integer = 0
                Dim posVal As Integer
                Dim valMin, valMax As Integer

                Dim myQuantite As Decimal
                Dim myMontant As Decimal
                Dim myTaux As Decimal
                Dim myGainTaux As Decimal
                Dim myMntVHT As Decimal
                Dim newRow As Row

                ' Data context for the BornesHoraires table, opened on the configured connection
                ' string and disposed when the grouping is done.
                Using dcBornes As New dcBornesDataContext(gDBConfigMgr.cxString)
                    ' With no rows, nothing is added and 0 is returned.
                    If (myReader.Read) Then
                        ' Label holds the hour as text and is converted to Integer on assignment.
                        ' Rows must come in ascending hour order, since the range is only ever
                        ' advanced.
                        posVal = myReader.GetString(statRetCols.Label)

                        ' For example, ranges 0-10 and 10-14 with rows for hours 8, 9 and 11 give
                        ' one row for 8 and 9 labelled 0 <= H < 10, then one row for 11 labelled
                        ' 10 <= H < 14. The loop stops when the reader ends or after range 6, even
                        ' if rows remain.
                        Do
                            ' Moves to the next range until the current hour falls below its upper
                            ' bound. valMax starts at 0, so the first row always loads range 1.
                            ' Ranges with no rows are passed over without a grid row. First throws
                            ' InvalidOperationException when no range has id c.
                            While (posVal >= valMax)
                                'bornes (c) 1->6
                                c += 1
                                valMin = (From b In dcBornes.BornesHoraires Where b.id = c).First.valeurMin
                                valMax = (From b In dcBornes.BornesHoraires Where b.id = c).First.valeurMax
                            End While

                            'add values
                            myQuantite = 0
                            myMontant = 0
                            myTaux = 0
                            myGainTaux = 0
                            myMntVHT = 0

                            ' Sums consecutive rows until the reader ends, which sets posVal to
                            ' -1, or until an hour reaches the current upper bound.
                            Do
                                ' myTaux sums selling totals and myGainTaux sums purchase totals.
                                myQuantite += myReader.GetDecimal(statRetCols.Quantite)
                                myMontant += myReader.GetDecimal(statRetCols.Montant)
                                myTaux += myReader.GetDecimal(statRetCols.PrixVente)
                                myGainTaux += myReader.GetDecimal(statRetCols.PrixAchat)
                                myMntVHT += myReader.GetDecimal(statRetCols.PrixVenteHT)

                                PA += myReader.GetDecimal(statRetCols.PrixAchat)
                                PV += myReader.GetDecimal(statRetCols.PrixVente)
                                PVHT += myReader.GetDecimal(statRetCols.PrixVenteHT)
                                If Not myReader.Read Then
                                    posVal = -1
                                    Exit Do
                                End If
                                posVal = myReader.GetString(statRetCols.Label)
                                If (posVal >= valMax) Then
                                    Exit Do
                                End If

                            Loop


                            '###########################
                            newRow = fGrid.Rows.Add()
                            ' nbRow counts ranges written, not reader rows, and rang is not set on
                            ' these rows.
                            nbRow += 1
                            'libelle
                            newRow.Item(colDef.libelle) = String.Format("{0} <= H < {1}", valMin, valMax)

                            'sum of quantite
                            newRow.Item(colDef.quantite) = myQuantite
                            'sum CM
                            newRow.Item(colDef.montant) = myMontant

                            ' Same ratio and gain rules as AddLine, applied to the range sums.
                            If (myGainTaux <> 0) Then
                                newRow.Item(statColDef.taux) = Math.Round(myTaux / myGainTaux, 2)
                                newRow.Item(statColDef.gain) = Math.Round(myMntVHT - myGainTaux, 2)
                            Else
                                newRow.Item(statColDef.taux) = 0
                                newRow.Item(statColDef.gain) = 0
                            End If
                            '###########################

                            'end fill value
                        Loop Until posVal = -1 Or c = 6
                    End If
                End Using

            End If
            myReader.Close()
            pr.Dispose()
            Return nbRow
        Else
            ' Without ranges, the base builds one row per reader row, or fills comparison columns
            ' in compare mode.
            Return MyBase.FillGrid(fGrid, ctrlDate, stat, compareMode, compareAVMode)
        End If
    End Function
End Class
'###############################################################################
'############################ STOCK REPORT #############################
'###############################################################################

Public Class cBaseStockReport

    ''' <summary>
    ''' Same command and extended-value scheme as cBaseStatReport, but the base adds no date, stat
    ''' or seller parameters.
    ''' </summary>
    Protected pr As cProcExec
    Protected extParam As Integer


    '0 no filtering; else on idTypeBouton
    Protected idSCat As Integer

    '0 no filter; 1 on idtypebouton
    Private filterCrit As Byte

    ''' <summary>
    ''' filterCrit is private here, so subclasses cannot read it; True sends 0 and False sends 1.
    ''' </summary>
    Public WriteOnly Property useAllCrit() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                filterCrit = 0
            Else
                filterCrit = 1
            End If
        End Set
    End Property
    Public Sub New(ByVal procName As String, Optional ByVal extendedParam As Integer = -1, Optional ByVal sCat As Integer = -1)
        pr = New cProcExec(procName)
        extParam = extendedParam
        idSCat = sCat
    End Sub
    Protected Overridable Sub AddExtendedParam()
        ' idSCat is sent only when it is above 0, and only if extParam is not -1, since FillGrid
        ' gates this call.
        If (idSCat > 0) Then pr.AddParam("idSCat", idSCat)
    End Sub
    ''' <summary>
    ''' Fills Grid
    ''' </summary>
    ''' <param name="fGrid">flex grid to fill</param>
    ''' <returns>number of rows processed</returns>
    ''' <remarks></remarks>
    Public Function FillGrid(ByVal fGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal typeStock As Boolean) As Integer
        ' nbRow counts every reader row in both modes.
        Dim nbRow As Integer = 0
        pr.AddParam("user", gDBConfigMgr.userId)
        ' Only user and filtercrit are common to all stock reports; the order reports add their
        ' dates and flags through their overrides.
        pr.AddParam("filtercrit", Me.filterCrit)


        If (extParam <> -1) Then
            AddExtendedParam()
        End If
        Dim myReader As SqlClient.SqlDataReader = pr.ExecReader()

        'read all data
        While (myReader.Read() = True)
            nbRow += 1
            ' typeStock True writes stock rows through AddLine. False writes order rows through
            ' AddLineCommande, which reads the stockCommRetCols layout instead.
            If (typeStock) Then
                AddLine(fGrid, myReader)
            Else
                'commande
                AddLineCommande(fGrid, myReader)
            End If
        End While
        myReader.Close()
        pr.Dispose()
        Return nbRow
    End Function

    Private Sub AddLine(ByVal fGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal myReader As SqlClient.SqlDataReader)
        ' Ranks rows with the same count-minus-2 rule as the stat AddLine.
        Dim newRow As Row = fGrid.Rows.Add()
        'numero
        newRow.Item(colDef.rang) = fGrid.Rows.Count - 2

        'libelle
        newRow.Item(colDef.libelle) = myReader.GetString(stockRetCols.Label)
        'sum of quantite en stock
        newRow.Item(colDef.quantite) = myReader.GetDecimal(stockRetCols.Quantite)

        ' Users allowed to see purchase prices get the Montant column; others get the PV column in
        ' the same grid cell.
        If (slCommun.Utils.CanViewPA()) Then
            newRow.Item(colDef.montant) = myReader.GetDecimal(stockRetCols.Montant)
        Else
            newRow.Item(colDef.montant) = myReader.GetDecimal(stockRetCols.PV)
        End If

    End Sub
    Private Sub AddLineCommande(ByVal fGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal myReader As SqlClient.SqlDataReader)
        ' Writes the ordered, still-to-receive and received values for amounts and quantities, the
        ' selling and purchase totals, and a forecast ratio.
        Dim newRow As Row = fGrid.Rows.Add()
        'numero
        newRow.Item(colDef.rang) = fGrid.Rows.Count - 2

        'libelle
        newRow.Item(colDef.libelle) = myReader.GetString(stockCommRetCols.Label)
        newRow.Item(colDef.montant) = myReader.GetDecimal(stockCommRetCols.Montant)

        'sum of montant 
        newRow.Item(stockColDef.mntComm) = myReader.GetDecimal(stockCommRetCols.MntComm)
        newRow.Item(stockColDef.mntARec) = myReader.GetDecimal(stockCommRetCols.MntARec)
        ' The received value is derived rather than read: ordered minus still to receive, so 500
        ' ordered and 200 to receive give 300. Quantities below follow the same rule.
        newRow.Item(stockColDef.mntRecu) = CDbl(newRow.Item(stockColDef.mntComm)) - CDbl(newRow.Item(stockColDef.mntARec))

        'sum of quantite en stock
        newRow.Item(stockColDef.qteComm) = myReader.GetDecimal(stockCommRetCols.QteComm)
        newRow.Item(stockColDef.qteARec) = myReader.GetDecimal(stockCommRetCols.QteARec)
        newRow.Item(stockColDef.qteRecu) = CDbl(newRow.Item(stockColDef.qteComm)) - CDbl(newRow.Item(stockColDef.qteARec))

        newRow.Item(stockColDef.pv) = myReader.GetDecimal(stockCommRetCols.PrixVente)
        newRow.Item(stockColDef.pa) = myReader.GetDecimal(stockCommRetCols.PrixAchat)

        ' margePrev is selling over purchase rounded to 2 places, so 240 / 100 gives 2.4; a zero
        ' purchase total gives 0.
        If (myReader.GetDecimal(stockCommRetCols.PrixAchat) = 0) Then
            newRow.Item(stockColDef.margePrev) = 0
        Else
            newRow.Item(stockColDef.margePrev) = Math.Round(myReader.GetDecimal(stockCommRetCols.PrixVente) / myReader.GetDecimal(stockCommRetCols.PrixAchat), 2)
        End If

    End Sub
 End Class

Public Class cStockFourn
    Inherits cBaseStockReport
    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idscat As Integer)
        MyBase.New("R_RepartStockFournCat", idCat, idscat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' idCat first, then the base adds idSCat when it is above 0.
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub

End Class
Public Class cStockGroupe
    Inherits cBaseStockReport
    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idscat As Integer)
        MyBase.New("R_RepartStockGroupeCat", idCat, idscat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Same idCat and optional idSCat pattern as cStockFourn.
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub

End Class
''' <summary>
''' idCat < 0 for no cat selected
''' </summary>
''' <remarks></remarks>
Public Class cStockSousCat
    Inherits cBaseStockReport

    Public Sub New(ByVal idCat As Integer)
        MyBase.New("R_RepartStockSousCatCat", idCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Takes no sub-category and does not call the base, so only idCat is sent.
        pr.AddParam("idCat", extParam)
    End Sub

End Class

Public Class cStockTaille
    Inherits cBaseStockReport
    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idsCat As Integer)
        MyBase.New("R_RepartStockTailleCat", idCat, idsCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' idCat first, then the base adds idSCat when it is above 0.
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class
Public Class cStockCoul
    Inherits cBaseStockReport
    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStockCoulCat", idCat, idSCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class
Public Class cStockBoutFourn
    Inherits cBaseStockReport
    ''' <summary>
    ''' idFourn < 0 for no fourn selected
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer)
        ' Shares its procedure with cStockBoutCat, which fills the opposite filter.
        MyBase.New("R_RepartStockBoutique", idFourn)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' idCat is sent as 0 so that only the supplier filters the shared procedure.
        pr.AddParam("idFourn", extParam)
        pr.AddParam("idCat", 0)
    End Sub

End Class
Public Class cStockBoutCat
    Inherits cBaseStockReport
    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStockBoutique", idCat, idSCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' idFourn is fixed to 0, with idCat and the optional idSCat as filters.
        pr.AddParam("idFourn", 0)
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub
End Class
Public Class cStockModelFourn
    Inherits cBaseStockReport

    ''' <summary>
    ''' idFourn < 0 for no fourn selected
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer)
        MyBase.New("R_RepartStockModFourn", idFourn)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        pr.AddParam("idFourn", extParam)
    End Sub

End Class
Public Class cStockModelCat
    Inherits cBaseStockReport

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer)
        MyBase.New("R_RepartStockModCat", idCat, idSCat)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        pr.AddParam("idCat", extParam)
        MyBase.AddExtendedParam()
    End Sub

End Class
Public Class cStockCat
    Inherits cBaseStockReport
    ''' <summary>
    ''' idFourn < 0 for no Fourn selected
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer)
        MyBase.New("R_RepartStockCatFourn", idFourn)
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Only idFourn is sent; no sub-category applies to this report.
        pr.AddParam("idFourn", extParam)
    End Sub

End Class

Public Class cStockCommFourn
    Inherits cBaseStockReport
    ''' <summary>
    ''' The date range and flags are kept as given and sent only from AddExtendedParam, so they
    ''' reach the procedure only when idCat is not -1.
    ''' </summary>
    Private myDateDebut As String
    Private myDateFin As String
    Private datelivcom As Integer
    ''' <summary>
    ''' The booleans from the constructor are stored as 1 or 0 for the procedure.
    ''' </summary>
    Private aRecevoir As Integer

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer, ByVal datedebut As String, ByVal datefin As String, ByVal dateLivraison As Boolean, ByVal aRecevoir As Boolean)
        MyBase.New("R_RepartStockCommandeFourn", idCat, idSCat)
        myDateDebut = datedebut
        myDateFin = datefin
        If (dateLivraison = True) Then
            datelivcom = 1
        Else
            datelivcom = 0
        End If
        If (aRecevoir = True) Then
            Me.aRecevoir = 1
        Else
            Me.aRecevoir = 0
        End If
     End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Parameter order: idCat, the date range, the two flags, then idSCat from the base when it
        ' is above 0.
        pr.AddParam("idCat", extParam)
        pr.AddParam("datedebut", myDateDebut)
        pr.AddParam("datefin", myDateFin)
        pr.AddParam("datelivcom", datelivcom)
        pr.AddParam("aRecevoir", Me.aRecevoir)
        MyBase.AddExtendedParam()
    End Sub

End Class
Public Class cStockCommCat
    Inherits cBaseStockReport
    ''' <summary>
    ''' Same fields as cStockCommFourn; here they are sent only when idFourn is not -1.
    ''' </summary>
    Private myDateDebut As String
    Private myDateFin As String
    Private datelivcom As Integer
    Private aRecevoir As Integer

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer, ByVal datedebut As String, ByVal datefin As String, ByVal dateLivraison As Boolean, ByVal aRecevoir As Boolean)
        MyBase.New("R_RepartStockCommandeCat", idFourn)
        myDateDebut = datedebut
        myDateFin = datefin
        If (dateLivraison = True) Then
            datelivcom = 1
        Else
            datelivcom = 0
        End If
        If (aRecevoir = True) Then
            Me.aRecevoir = 1
        Else
            Me.aRecevoir = 0
        End If

    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Does not call the base, so no idSCat is sent for this report.
        pr.AddParam("idFourn", extParam)
        pr.AddParam("datedebut", myDateDebut)
        pr.AddParam("datefin", myDateFin)
        pr.AddParam("datelivcom", datelivcom)
        pr.AddParam("aRecevoir", Me.aRecevoir)
    End Sub

End Class
Public Class cStockCommCoul
    Inherits cBaseStockReport
    Private myDateDebut As String
    Private myDateFin As String
    Private datelivcom As Integer
    Private aRecevoir As Integer

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer, ByVal datedebut As String, ByVal datefin As String, ByVal dateLivraison As Boolean, ByVal aRecevoir As Boolean)
        MyBase.New("R_RepartStockCommandeCoul", idCat, idSCat)
        myDateDebut = datedebut
        myDateFin = datefin
        If (dateLivraison = True) Then
            datelivcom = 1
        Else
            datelivcom = 0
        End If
        If (aRecevoir = True) Then
            Me.aRecevoir = 1
        Else
            Me.aRecevoir = 0
        End If
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Same parameter list as cStockCommFourn, sent to R_RepartStockCommandeCoul.
        pr.AddParam("idCat", extParam)
        pr.AddParam("datedebut", myDateDebut)
        pr.AddParam("datefin", myDateFin)
        pr.AddParam("datelivcom", datelivcom)
        pr.AddParam("aRecevoir", Me.aRecevoir)
        MyBase.AddExtendedParam()
    End Sub

End Class
Public Class cCommGCFourn
    Inherits cBaseStockReport
    Private myDateDebut As String
    Private myDateFin As String
    Private datelivcom As Integer
    Private aRecevoir As Integer
    ''' <summary>
    ''' Passed through unchanged as idDepot, which is added after the two flags.
    ''' </summary>
    Private idDepot As Integer

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer, ByVal datedebut As String, ByVal datefin As String, ByVal dateLivraison As Boolean, ByVal aRecevoir As Boolean, ByVal idDepot As Integer)
        MyBase.New("R_RepartCommandeGCFourn", idCat, idSCat)
        myDateDebut = datedebut
        myDateFin = datefin
        If (dateLivraison = True) Then
            datelivcom = 1
        Else
            datelivcom = 0
        End If
        If (aRecevoir = True) Then
            Me.aRecevoir = 1
        Else
            Me.aRecevoir = 0
        End If
        Me.idDepot = idDepot
    End Sub

    Protected Overrides Sub AddExtendedParam()
        pr.AddParam("idCat", extParam)
        pr.AddParam("datedebut", myDateDebut)
        pr.AddParam("datefin", myDateFin)
        pr.AddParam("datelivcom", datelivcom)
        pr.AddParam("aRecevoir", Me.aRecevoir)
        pr.AddParam("idDepot", Me.idDepot)
        MyBase.AddExtendedParam()
    End Sub

End Class
Public Class cCommGCCat
    Inherits cBaseStockReport
    Private myDateDebut As String
    Private myDateFin As String
    Private datelivcom As Integer
    Private aRecevoir As Integer
    Private idDepot As Integer

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idFourn"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idFourn As Integer, ByVal datedebut As String, ByVal datefin As String, ByVal dateLivraison As Boolean, ByVal aRecevoir As Boolean, ByVal idDepot As Integer)
        MyBase.New("R_RepartCommandeGCCat", idFourn)
        myDateDebut = datedebut
        myDateFin = datefin
        If (dateLivraison = True) Then
            datelivcom = 1
        Else
            datelivcom = 0
        End If
        If (aRecevoir = True) Then
            Me.aRecevoir = 1
        Else
            Me.aRecevoir = 0
        End If
        Me.idDepot = idDepot
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' No base call, so idSCat is never sent; idDepot ends the list.
        pr.AddParam("idFourn", extParam)
        pr.AddParam("datedebut", myDateDebut)
        pr.AddParam("datefin", myDateFin)
        pr.AddParam("datelivcom", datelivcom)
        pr.AddParam("aRecevoir", Me.aRecevoir)
        pr.AddParam("idDepot", Me.idDepot)
    End Sub

End Class
Public Class cCommGCCoul
    Inherits cBaseStockReport
    Private myDateDebut As String
    Private myDateFin As String
    Private datelivcom As Integer
    Private aRecevoir As Integer
    Private idDepot As Integer

    ''' <summary>
    ''' idCat < 0 for no cat selected
    ''' </summary>
    ''' <param name="idCat"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal idCat As Integer, ByVal idSCat As Integer, ByVal datedebut As String, ByVal datefin As String, ByVal dateLivraison As Boolean, ByVal aRecevoir As Boolean, ByVal idDepot As Integer)
        MyBase.New("R_RepartCommandeGCCoul", idCat, idSCat)
        myDateDebut = datedebut
        myDateFin = datefin
        If (dateLivraison = True) Then
            datelivcom = 1
        Else
            datelivcom = 0
        End If
        If (aRecevoir = True) Then
            Me.aRecevoir = 1
        Else
            Me.aRecevoir = 0
        End If
        Me.idDepot = idDepot
    End Sub

    Protected Overrides Sub AddExtendedParam()
        ' Same list as cCommGCFourn, with idSCat added last by the base when it is above 0.
        pr.AddParam("idCat", extParam)
        pr.AddParam("datedebut", myDateDebut)
        pr.AddParam("datefin", myDateFin)
        pr.AddParam("datelivcom", datelivcom)
        pr.AddParam("aRecevoir", Me.aRecevoir)
        pr.AddParam("idDepot", Me.idDepot)
        MyBase.AddExtendedParam()
    End Sub

End Class

''' <summary>
''' Grid columns shared by every report run rang 0 to pourcMnt 5, with lastCol 6 as the first free
''' position.
''' </summary>
Public Enum colDef
    rang
    libelle
    quantite
    pourcQte
    montant
    pourcMnt
    lastCol
End Enum
Public Enum statColDef
    ''' <summary>
    ''' Starts at 6 so the stat columns follow colDef: taux 6, gain 7, qteComp 8, mntComp 9,
    ''' tauxComp 11, qteDiff 12 and mntDiff 13.
    ''' </summary>
    taux = 6
    gain
    qteComp
    mntComp
    pourMntComp
    tauxComp
    qteDiff
    mntDiff
    pourQttDiff
    pourMntDiff
    lastCol
End Enum
''' <summary>
''' Reader column order for the stat procedures.
''' </summary>
Public Enum statRetCols
    ''' <summary>
    ''' Label is ordinal 0, so adding 1 in the compare search lands on colDef.libelle.
    ''' </summary>
    Label
    Montant
    Quantite
    PrixAchat
    PrixVente
    PrixVenteHT
End Enum
Public Enum stockColDef
    ''' <summary>
    ''' Also starts at 6, after colDef; mntRecu and qteRecu are computed in AddLineCommande rather
    ''' than read.
    ''' </summary>
    mntComm = 6
    mntARec
    mntRecu
    qteComm
    qteARec
    qteRecu
    pourcComm
    pv
    pa
    margePrev
    lastCol 'non defini ,mais pour calcul colonnes
End Enum
Public Enum stockCommRetCols
    ''' <summary>
    ''' Reader positions for order rows run from Label 0 to PrixAchat 8. Quantite comes before
    ''' Montant here, unlike statRetCols, where Montant comes first.
    ''' </summary>
    Label
    Quantite
    Montant
    QteComm
    MntComm
    QteARec
    MntARec
    PrixVente
    PrixAchat
End Enum
'write dans csv a partir de combien de Col => "commande"
Public Enum stockRetCols
    ''' <summary>
    ''' Reader positions for stock rows: PV sits at 2, between Montant and Quantite, and AddLine
    ''' reads either Montant or PV depending on the purchase-price right.
    ''' </summary>
    Label
    Montant
    PV
    Quantite
End Enum
