' Builds a grid dialog that lays out values by due-date period and by store. Rows form three
' blocks (days 1–10, 11–20, 21 onward), each with one row per selected store, and twelve numeric
' columns hold consecutive months starting at the reference date. SetGridDisplay must run before
' GetGridLine and GetGridCol, because both rely on the row layout, captions and magCount it sets.
' The other members override base-class hooks for styling, totals, headers and printing.
Imports Syvoza.slCommun

Public Class frmBaseEch

    Protected Enum coldef
        lblEch = 0
        nomMag = 1
        idMag = 2
        rangeNumber = 3
        m1 = 4
        m2 = 5
        m3 = 6
        m4 = 7
        m5 = 8
        m6 = 9
        m7 = 10
        m8 = 11
        m9 = 12
        m10 = 13
        m11 = 14
        m12 = 15
    End Enum

    ''' <summary>
    ''' Descriptor order must match the coldef values, since cells and columns are addressed by enum
    ''' index.
    ''' </summary>
    Private myColList As List(Of cGridColDesc) = New List(Of cGridColDesc) From {
    New cGridColDesc("Echéance", cGridColDesc.gridColType.wTextBox),              ' col 0
    New cGridColDesc("Magasin", cGridColDesc.gridColType.wTextBox),              ' col 1
    New cGridColDesc("idMag", cGridColDesc.gridColType.wLabel, 1),              ' col 2
    New cGridColDesc("rangeNumber", cGridColDesc.gridColType.wLabel, 1),              ' col 3
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 4
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 5
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 6
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 7
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 8
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 9
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 10
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 11
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 12
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 13
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2),              ' col 14
    New cGridColDesc("m", cGridColDesc.gridColType.wNumeric, 2)              ' col 15
    }

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        Me.ColList = myColList
        ' One header row, so data rows start at index 1; the row arithmetic in GetGridLine depends
        ' on this.
        Me.fixedRows = 1

        canSaveRequest = False
        fgAllowEdit = True
        fgAllowGrouping = True
        showSort = False
    End Sub

    Public Overloads Function ShowDialog() As DialogResult
        setIcon(My.Resources.Ech_16)
        dtpRef.Value = Now
        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()

        fgResult.Styles("Alternate").BackColor = Color.FromKnownColor(KnownColor.Window)
        fgResult.Styles("Fixed").BackColor = Color.FromKnownColor(KnownColor.Control)
        fgResult.Styles("Frozen").BackColor = Color.FromKnownColor(KnownColor.Control)


        fgResult.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free

        fgResult.Cols(coldef.idMag).Visible = False
        fgResult.Cols(coldef.rangeNumber).Visible = False
        fgResult.Cols(coldef.nomMag).Visible = True
        fgResult.Cols(coldef.lblEch).AllowMerging = True
        ' Keeps the period label and store name visible while scrolling through the month columns.
        fgResult.Cols.Frozen = 2


        ' The tree hangs on the period column, and free merging on that column lets each block of
        ' rows sharing the same label display as one group.
        fgResult.Tree.Column = coldef.lblEch
        IsTreeMode = True
    End Sub

    Protected magCount As Integer


    Protected Sub SetGridDisplay()

        magCount = gMagSelector.SelectedElemCount

        ' Clears every data row but keeps the fixed header row.
        fgResult.Rows.RemoveRange(fixedRows, fgResult.Rows.Count - fixedRows)

        'create three merged row blocks to handle 10, 20 and 30 days periodes
        Dim magList As C1.Data.C1DataView = gMagSelector.SelectedElemList()

        For i As Integer = 1 To 3

            For mag As Integer = 0 To magCount - 1
                Dim aRow As C1.Win.C1FlexGrid.Row = fgResult.Rows.Add()
                ' Labels are "10", "20" and "30", one per block, repeated on each store row of
                ' that block.
                aRow(coldef.lblEch) = i & "0"
                aRow(coldef.nomMag) = magList.Item(mag).Item("raison_sociale")
                aRow(coldef.idMag) = magList.Item(mag).Item("id")
                aRow(coldef.rangeNumber) = i
            Next
        Next

        For j As Integer = 4 To 15
            ' Column j shows the reference month plus j−4, so the year rolls over when the months
            ' pass December.
            fgResult.Cols(j).Caption = PrepareCaption(CDate(dtpRef.Value).AddMonths(j - 4))
        Next

    End Sub


    Protected Overrides Sub ComputeTotal(clearGrid As Boolean)
        RefreshTotal("{0}", 0)
        ' Node rows are the group total rows; their store cell is relabelled with the block label
        ' before the base totals run.
        For i = 1 To fgResult.Rows.Count - 1
            If fgResult.Rows(i).IsNode Then
                fgResult.Item(i, coldef.nomMag) = "Total au " & CStr(fgResult.Item(i, coldef.lblEch))
            End If
        Next
        MyBase.ComputeTotal(False)
    End Sub

    Private Function PrepareCaption(aDate As Date) As String
        ' Month is not zero-padded, so month 3 gives "3/" followed by the year; GetGridCol matches
        ' on this exact text.
        Return aDate.Month & "/" & aDate.Year
    End Function

    ''' <summary>
    ''' Compute the grid line according to date (echeance) and magasin id
    ''' </summary>
    Protected Function GetGridLine(dateEch As Date, idMag As Integer) As Integer
        Dim result As Integer
        Dim rangeNumber As Integer
        'determine range (10, 20, 30)
        If dateEch.Day <= 10 Then
            rangeNumber = 1
        ElseIf dateEch.Day <= 20 Then
            rangeNumber = 2
        Else
            rangeNumber = 3
        End If

        ' With one store each block is a single row, so rows 1, 2 and 3 are the blocks.
        If magCount = 1 Then
            result = rangeNumber
        Else
            Dim idmagCol As Integer = coldef.idMag

            ' Block k spans rows 1+magCount·(k−1) to magCount·k; for example, with 3 stores and
            ' day 15 (block 2), rows 4 to 6 are searched. If the store id is absent, result stays
            ' 0.
            For row As Integer = 1 + magCount * (rangeNumber - 1) To magCount * rangeNumber
                If CInt(fgResult.Item(row, idmagCol)) = idMag Then
                    result = row
                    Exit For
                End If
            Next

        End If
        Return result
    End Function

    Protected Function GetGridCol(dateEch As Date) As Integer
        Dim result As Integer
        Dim stringEchance As String = PrepareCaption(dateEch)
        ' A date outside the twelve displayed months matches no caption and returns 0.
        For j As Integer = 4 To 15
            If fgResult.Cols(j).Caption = stringEchance Then
                result = j
                Exit For
            End If
        Next
        Return result
    End Function

    Protected Overrides Sub PrepareHeaders()
        SetDefaultHeaderTable(Nothing)

    End Sub

    Protected Overrides Function GetTextReportHeader() As String
        Return Me.Text
    End Function

    Protected Overrides Sub PrepareGridForPrint()
        ' The period column is hidden only for printing; EndProcessPrintGrid shows it again, so
        ' these two overrides run as a pair.
        fgResult.Cols(coldef.lblEch).Visible = False
        MyBase.PrepareGridForPrint()


    End Sub

    Protected Overrides Sub EndProcessPrintGrid()
        fgResult.Cols(coldef.lblEch).Visible = True
        MyBase.EndProcessPrintGrid()
    End Sub

End Class
