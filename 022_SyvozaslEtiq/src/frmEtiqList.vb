' Lists pending label-print entries in a grid and lets the user delete some, add new ones for a
' single store, and ask for printing. FillGrid reloads DSEtiqPrint, which DSEtiqPrint_BeforeFill
' may restrict to this station. It then copies each row of dvEtiqPrintList into fgResult with
' status Normal. DeleteEtiq runs a stored procedure per checked row and keeps the row, struck out
' and marked Deleted, which ValidateEdit reads to block re-checking it. AddEtiq builds an
' article-id-to-quantity dictionary from a code range or an input file, hands it to
' Utils.AddEtiqToPrint, then restarts the search.
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slBase
Public Class frmEtiqList
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Member values serve as grid column indexes, so their order must match the descriptors in
    ''' myColList.
    ''' </summary>
    Private Enum colDef
        sel
        idArt
        nomMag
        Fourn
        Cat
        SCat
        Model
        Coul
        Taille
        PA
        PV
        Qtt
        id
        idMag
        status
        lastCol
    End Enum

    ''' <summary>
    ''' Values written into the hidden status column; ValidateEdit reads it back to tell deleted
    ''' rows apart.
    ''' </summary>
    Private Enum statusEnum
        Normal
        Deleted
        Created
    End Enum
    ''' <summary>
    ''' Row styles registered on fgResult in the constructor and assigned to whole rows by the
    ''' handlers.
    ''' </summary>
    Private STDeleted As C1.Win.C1FlexGrid.CellStyle
    Private STCreated As C1.Win.C1FlexGrid.CellStyle
    ''' <summary>
    ''' One descriptor per colDef member before lastCol, in the same order; the last three hold the
    ''' record id, store id and status that the handlers read back from each row.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {New cGridColDesc(My.Resources.TxtSel, cGridColDesc.gridColType.BooleanYN, 4), _
                                                      New cGridColDesc(My.Resources.TxtNum, cGridColDesc.gridColType.LongNum), _
                                                      New cGridColDesc(My.Resources.TxtMagasin, cGridColDesc.gridColType.StringText), _
                                                      New cGridColDesc(My.Resources.TxtFournisseur, cGridColDesc.gridColType.StringText), _
                                                      New cGridColDesc(My.Resources.TxtCategorie, cGridColDesc.gridColType.StringText), _
                                                      New cGridColDesc(My.Resources.TxtSousCategorie, cGridColDesc.gridColType.StringText), _
                                                      New cGridColDesc(My.Resources.TxtModele, cGridColDesc.gridColType.StringText), _
                                                      New cGridColDesc(My.Resources.TxtCouleur, cGridColDesc.gridColType.StringText), _
                                                      New cGridColDesc(My.Resources.TxtTaille, cGridColDesc.gridColType.StringText), _
                                                      New cGridColDesc(My.Resources.TxtPA, cGridColDesc.gridColType.MoneyDec), _
                                                      New cGridColDesc(My.Resources.TxtPV, cGridColDesc.gridColType.MoneyDec), _
                                                      New cGridColDesc(My.Resources.TxtQuantite, cGridColDesc.gridColType.DecimalNum), _
                                                       New cGridColDesc("id", cGridColDesc.gridColType.DecimalNum, 1), _
                                                       New cGridColDesc("idMag", cGridColDesc.gridColType.DecimalNum, 1), _
                                                       New cGridColDesc("status", cGridColDesc.gridColType.DecimalNum, 1)}
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ColList = myColList
        fgAllowEdit = True
        ' With colDef's order, the first two grid columns are sel and idArt.
        frozenCols = 2
        'add row style
        STDeleted = fgResult.Styles.Add("Deleted")
        ' Each font is built from the grid's Normal font, so only the strikeout or bold differs
        ' from ordinary rows.
        STDeleted.Font = New Font(fgResult.Styles.Normal.Font, FontStyle.Strikeout)
        STCreated = fgResult.Styles.Add("Created")
        STCreated.Font = New Font(fgResult.Styles.Normal.Font, FontStyle.Bold)
        STCreated.ForeColor = Color.Red
        ' The sort range spans idArt to nomMag, grid columns 1 to 2.
        firstSortCol = colDef.idArt
        lastSortCol = colDef.nomMag
        hasTotalRow = False
        ' Sorting the view on id makes FillGrid add rows in id order.
        dvEtiqPrintList.Sort = "id"
    End Sub

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        SetIcon(My.Resources.EtiqList_16)

        ' Delete and print wait for EnableActionButtons; add waits for a completed search in
        ' FillGrid.
        btDelEtiq.Enabled = False
        btPrintEtiq.Enabled = False
        btAddArt.Enabled = False

        ' On a till station the store is fixed to the station's own, which satisfies AddEtiq's
        ' single-store check, and the search starts automatically.
        If MyPoste.IsCaisse Then
            gMagSelector.MonoSelection = MyPoste.IdMag
            elemSel.SingleSelection = True
            elemSel.InitSelectionMode()
            elemSel.Enabled = False
            AutoSearch = True
        End If
    End Sub

    Protected Overrides Sub PrepareGrid()
        MyBase.PrepareGrid()
        'cacher les colonnes non pertinantes
        fgResult.Cols(colDef.PA).Visible = slCommun.Utils.CanViewPA()
        fgResult.Cols(colDef.Fourn).Visible = slCommun.Utils.CanShowFourn()

    End Sub

    Protected Overrides Function FillGrid() As Integer
        'cacher col Magasin si un seul mag
        If gMagSelector.SelectedElemCount = 1 Then
            fgResult.Cols(colDef.nomMag).Visible = False
        Else
            fgResult.Cols(colDef.nomMag).Visible = True
        End If

        ' Adding is allowed only after a search; OnElemChanged turns it off again, so AddEtiq
        ' always uses the selection the grid was loaded with.
        btAddArt.Enabled = True
        BeginDatabaseSearch()

        ' Clearing before Fill keeps earlier results from piling up; BeforeFill adds the station
        ' filter at this point.
        DSEtiqPrint.Clear()
        DSEtiqPrint.Fill()
        EndDatabaseSearch()

        ' An empty result returns 0 without touching the grid rows.
        If dvEtiqPrintList.Count() = 0 Then
            Return 0
        End If

        Dim i As Integer
        Dim rData As C1.Data.C1DataRow
        With fgResult
            For i = 0 To dvEtiqPrintList.Count() - 1
                ' Progress is the fraction of rows done: with 4 rows it steps 0, 0.25, 0.5, 0.75.
                StepProgressBar(i / dvEtiqPrintList.Count())
                rData = dvEtiqPrintList.Item(i)
                Dim nr As C1.Win.C1FlexGrid.Row = .Rows.Add()
                nr(colDef.sel) = False
                nr(colDef.id) = rData("id")
                nr(colDef.idArt) = rData("idArt")
                nr(colDef.idMag) = rData("idMag")
                nr(colDef.nomMag) = rData("nomMag")
                nr(colDef.Fourn) = rData("nomFourn")
                nr(colDef.Cat) = rData("nomCat")
                nr(colDef.Coul) = rData("nomCoul")
                nr(colDef.Model) = rData("nomMod")
                nr(colDef.PA) = rData("PA")
                nr(colDef.PV) = rData("PV")
                nr(colDef.Qtt) = rData("quantite")
                nr(colDef.SCat) = rData("nomSCat")
                nr(colDef.Taille) = rData("nomTail")
                ' Every loaded row starts unchecked and Normal, whatever its earlier on-screen
                ' state.
                nr(colDef.status) = statusEnum.Normal

            Next
        End With
        Return dvEtiqPrintList.Count
    End Function

    ''' <summary>
    ''' Delete and print follow the base class's enable state; the add button is left to FillGrid
    ''' and OnElemChanged.
    ''' </summary>
    Protected Overrides Sub EnableActionButtons(ByVal enable As Boolean)
        MyBase.EnableActionButtons(enable)
        btDelEtiq.Enabled = enable
        btPrintEtiq.Enabled = enable
    End Sub


    Protected Overrides Sub PrepareHeaders()
        SetDefaultHeaderTable(Nothing)
    End Sub


    Private Sub DeleteEtiq(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelEtiq.Click
        ' One command is built with a placeholder id of 0, and only the parameter value changes
        ' for each row.
        Dim DelEtiqProc As New cProcExec("DeleteEtiqPrint")
        DelEtiqProc.AddParam("id", 0)

        ' Each checked row is deleted in the database, then kept in the grid struck out, marked
        ' Deleted and unchecked, so it cannot be deleted twice and disappears only after the next
        ' search.
        For Each r As C1.Win.C1FlexGrid.Row In CheckedRows()
            DelEtiqProc.ChangeParamValue("id", CLng(r(colDef.id)))
            DelEtiqProc.Exec()
            r.Style = STDeleted
            r(colDef.status) = statusEnum.Deleted
            r(colDef.sel) = False
        Next
        DelEtiqProc.Dispose()
        DelEtiqProc = Nothing

    End Sub

    Private Sub AddEtiq(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddArt.Click
        ' Entries are added for exactly one store; with zero or several selected, only an
        ' information message is shown.
        If gMagSelector.SelectedElemCount = 1 Then
            Using FourMdlSel As New frmEtiqArtSelection
                If FourMdlSel.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim Idmag As Integer = gMagSelector.SelectedElemId
                    If FourMdlSel.rbCode.Checked Then
                        'saisie de code article
                        Dim cl As New Dictionary(Of Long, Integer)
                        Dim idArt As Long
                        ' The range is inclusive and every article gets the same quantity:
                        ' FirstArt 100 and LastArt 102 give 100, 101 and 102. If FirstArt is above
                        ' LastArt the loop never runs and an empty dictionary is passed on.
                        For idArt = FourMdlSel.FirstArt To FourMdlSel.LastArt Step 1
                            cl.Add(idArt, FourMdlSel.Quantite)
                        Next
                        Utils.AddEtiqToPrint(Idmag, cl)
                    Else
                        Dim ItemList As New Dictionary(Of String, Integer)
                        'lecture du fichier source
                        Using dt As New cFileConverter
                            With dt
                                .allowEmptyItems = False
                                .inputIsFixedFormat = False
                                .addToValueIfExists = True
                                .inputFile = FourMdlSel.UcFileSelector1.FileName
                                .itemList.Add("code", New cItemDesc(ItemTypes.Text))
                                .itemList.Add("qtt", New cItemDesc(ItemTypes.Numeric))
                                .ProcessOutput(ItemList, New String() {"code", "qtt"})
                            End With
                        End Using
                        Dim cl As New Dictionary(Of Long, Integer)
                        'must conv in Dic(of long, int)
                        Using msg As New frmExtendedMessage, dc As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)

                            For Each itm As KeyValuePair(Of String, Integer) In ItemList
                                Dim codef As String = itm.Key
                                ' Codes under 12 characters are taken as article ids ("1234"
                                ' becomes article 1234); longer ones are looked up by EAN barcode.
                                ' A non-numeric code, or two codes giving the same id, makes
                                ' cl.Add or CLng throw and logs an error line.
                                If codef.Length < 12 Then
                                    'ean8
                                    'ean13
                                    Try
                                        cl.Add(CLng(codef), itm.Value)
                                    Catch ex As Exception
                                        msg.AddLineFormat("Code {0} invalide.", codef)
                                    End Try
                                Else
                                    'rechercher l'article par code ean
                                    Try
                                        ' First throws when no article has this barcode, which
                                        ' lands in the catch as an invalid EAN.
                                        Dim idArt As Long = (From art In dc.Articles Where art.codeB_EAN = codef).First.id
                                        cl.Add(idArt, itm.Value)
                                    Catch ex As Exception
                                        msg.AddLineFormat("Code EAN {0} invalide.", codef)
                                    End Try
                                End If

                            Next
                            ' Any bad line cancels the whole import: nothing is added, and Exit
                            ' Sub disposes msg and dc and skips the new search.
                            If msg.HasMessage Then
                                msg.Title = "Erreur"
                                msg.Description = "Le fichier d'entrée contient des erreurs:"
                                msg.ShowDialog()
                                Exit Sub
                            End If
                            Utils.AddEtiqToPrint(Idmag, cl)
                        End Using
                    End If
                    ' Searching again reloads the grid so the added entries appear.
                    ProcessStartSearch()
                End If
            End Using
            'refaire la recherche

        Else
            'saisir un article à la fois
            SyvozaMessage.Show(My.Resources.ErrorLAjoutDArticlesNEstAutoriseQuePourUnMagasinALaFois, My.Resources.TitleAjoutDEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)

        End If


    End Sub

    Protected Overrides Function ValidateEdit(ByVal r As Integer, ByVal c As Integer, ByVal cbState As C1.Win.C1FlexGrid.CheckEnum) As Boolean
        ' Only the selection checkbox of a deleted row is locked; other cells and rows stay
        ' editable.
        If c = colDef.sel AndAlso CInt(fgResult(r, colDef.status)) = statusEnum.Deleted Then
            Return False
        End If
        Return True
    End Function

    Protected Overrides Sub OnElemChanged()
        ' A change of store or elements invalidates the loaded grid, so adding stays off until the
        ' next FillGrid.
        btAddArt.Enabled = False
        MyBase.OnElemChanged()
    End Sub

    Private Sub btPrintEtiq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrintEtiq.Click
        ' Setting DialogResult closes the modal form; holding Shift returns Yes instead of Retry,
        ' and the caller acts on which value it gets.
        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            DialogResult = Windows.Forms.DialogResult.Yes
        Else
            DialogResult = Windows.Forms.DialogResult.Retry
        End If

    End Sub

    Private Sub DSEtiqPrint_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSEtiqPrint.BeforeFill
        'filter EtiqPrint based on poste
        If MyPoste.EtiqPrintOnlyMyPoste Then
            e.Filter.Add(New C1.Data.FilterCondition(DSEtiqPrint, dvEtiqPrintList.TableViewName, "idPoste=" & MyPoste.PosteId))
        End If

    End Sub
End Class
