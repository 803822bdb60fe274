' Shows the theoretical stock of one selected store, as of the date the inventory was prepared, in
' a grid grouped by supplier and category. PreProcessSearch first reads the preparation date and
' stops the search if the store has none. FillGrid then fills the dataset, whose BeforeFill
' handler adds the product filter and the store condition, and copies each row into the grid.
' PostProcessSearch builds the tree and subtotals. The print hooks hide or restore the sale price
' columns, and the criteria toggle state is saved and reloaded with the dialog options.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect
Imports C1.Data
Imports System.Linq
Imports C1.Win.C1FlexGrid
Imports Syvoza.slBaseGrid
Imports C1.Win.C1Ribbon

Public Class frmInventStock
    Inherits frmBaseRech

    ''' <summary>
    ''' Column indexes into fgResult; the order must match the entries of myColList, since each
    ''' value is used directly as a column number.
    ''' </summary>
    Private Enum colDef
        fourn = 0
        cat
        scat
        model
        criteres
        pam
        pvm
        qttTheo
        patTheo
        pvtTheo
        lastCol
    End Enum

#Region "Variables membres"

    ''' <summary>
    ''' Column descriptions handed to the base grid through ColList, listed in the same order as
    ''' colDef.
    ''' </summary>
    Private myColList As List(Of cGridColDesc) = New List(Of cGridColDesc) _
        From {New cGridColDesc(My.Resources.ButtonFournisseur, cGridColDesc.gridColType.grid_ColText),
              New cGridColDesc(My.Resources.ButtonCategorie, cGridColDesc.gridColType.grid_ColText),
              New cGridColDesc(My.Resources.ButtonSousCategorie, cGridColDesc.gridColType.grid_ColText),
              New cGridColDesc(My.Resources.TxtModele, cGridColDesc.gridColType.grid_ColText),
              New cGridColDesc(My.Resources.ButtonCriteres, cGridColDesc.gridColType.grid_ColText, 1),
              New cGridColDesc(My.Resources.ButtonPAMoyen, cGridColDesc.gridColType.grid_ColMoney),
              New cGridColDesc(My.Resources.ButtonPV, cGridColDesc.gridColType.grid_ColMoney),
              New cGridColDesc(My.Resources.ButtonStock, cGridColDesc.gridColType.grid_ColInt, 2),
              New cGridColDesc(My.Resources.ButtonPATotal, cGridColDesc.gridColType.grid_ColMoney, 2),
              New cGridColDesc(My.Resources.ButtonPVTotal, cGridColDesc.gridColType.grid_ColMoney, 2)
              }

    Dim dtPrep As Date
    ''' <summary>
    ''' Cache of criteria text per model id, filled lazily in FillGrid so each model is looked up
    ''' once; it survives between searches and is only emptied in CloseForm.
    ''' </summary>
    Dim hashModCrit As New Dictionary(Of Integer, String)

    Private WithEvents cmd_ShowCritCol As New RibbonToggleButton

    Dim hidePVOnPrint As Boolean = False

#End Region

#Region "Methodes publiques"

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        'En mode design on ne remplace pas le filtre de produit
        If Not Me.DesignMode Then

            ' The designer filter control is taken out of the sizer and replaced by the quick or
            ' full filter variant, built from the old instance, then added back so the sizer lays
            ' out the new one.
            Me.szDialog.Controls.Remove(UcProdFilter1)

            If MyPoste.LoadSimpleProductFilter Then
                Me.UcProdFilter1 = New slStVt.ucProdFilterQuick(Me.UcProdFilter1)
            Else
                Me.UcProdFilter1 = New slStVt.ucProdFilter(Me.UcProdFilter1)
            End If

            Me.szDialog.Controls.Add(UcProdFilter1)

        End If

        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid

        cmd_ShowCritCol.SmallImage = My.Resources.Criteres_16
        cmd_ShowCritCol.Text = My.Resources.ButtonAfficherLesCriteres
        Me.stBarMenu.Items.Insert(8, cmd_ShowCritCol)

        'liste des colonnes de cette grille
        Me.ColList = myColList

        ' The sort range spans supplier to category, the same two columns that get subtotals in
        ' PostProcessSearch.
        Me.firstSortCol = colDef.fourn
        Me.lastSortCol = colDef.cat

    End Sub

    Protected Overrides Sub InitializeDialog()
        MyBase.InitializeDialog()
        Me.SetIcon(My.Resources.Invent_Edit_16)

        'Filtre de produit.
        UcProdFilter1.Init(True)

    End Sub

    'On vide le cache avec les critères par modèle à la fermeture de la fenetre 
    Protected Overrides Sub CloseForm()
        MyBase.CloseForm()
        hashModCrit.Clear()
    End Sub

    Protected Overrides Sub PrepareGrid()

        MyBase.PrepareGrid()

        'On masque les colonnes de prix d'achat
        Me.fgResult.Cols(colDef.pam).Visible = slCommun.Utils.CanViewPA()
        Me.fgResult.Cols(colDef.patTheo).Visible = slCommun.Utils.CanViewPA()

        Me.fixedRows = 1

        ' FillGrid only loads criteria text while this column is visible, so the cells hold values
        ' only for searches run with the toggle pressed.
        Me.fgResult.Cols(colDef.criteres).Visible = Me.cmd_ShowCritCol.Pressed

        Me.fgResult.AutoSizeCols()


    End Sub

    Protected Overrides Function PreProcessSearch() As Boolean

        ' The procedure returns the preparation date through an output parameter;
        ' DateTime.MinValue means the inventory was never prepared for this store, and returning
        ' False cancels the search.
        Using proc As New Syvoza.slConnect.cProcExec("InventGetDate")
            proc.AddParam("idMag", Me.elemSel.MonoSelectionId)
            proc.AddParam("datePrep", Me.dtPrep, System.Data.ParameterDirection.Output)
            proc.Exec()
            Me.dtPrep = proc.DateParamValue("datePrep")
            If dtPrep = DateTime.MinValue Then
                SyvozaMessage.Show(My.Resources.ErrorLInventaireNAPasEtePreparePourCeMagasin, My.Resources.TitleEditionDuStock, Syvoza.slTools.SyvozaMessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return False
            End If

        End Using

        ' The window title carries the preparation date.
        Me.Text = System.String.Format(My.Resources.TxtFormatEditionDuStockAu0, Me.dtPrep.ToShortDateString)
        Return True

    End Function

    Protected Overrides Function FillGrid() As Integer

        ' Fill raises BeforeFill, where the product filter and the store condition are added.
        Me.BeginDatabaseSearch()
        Me.DSInventStock.Fill()
        Me.EndDatabaseSearch()

        If Me.dvInventRechStock.Count = 0 Then
            Return 0
        End If


        For i As Integer = 0 To Me.dvInventRechStock.Count - 1
            ' In VB the / operator gives a Double, so for example row 50 of 200 reports 0.25.
            Me.StepProgressBar(i / Me.dvInventRechStock.Count)
            Dim dvrow As C1.Data.C1DataRow = Me.dvInventRechStock(i)

            With fgResult.Rows.Add()

                .Item(colDef.fourn) = dvrow("fourn")
                .Item(colDef.model) = dvrow("nomMod")

                .Item(colDef.cat) = dvrow("cat")
                .Item(colDef.scat) = dvrow("SCat")

                .Item(colDef.qttTheo) = dvrow("qtt")
                .Item(colDef.patTheo) = dvrow("PAT")
                .Item(colDef.pvtTheo) = dvrow("PVT")

                ' The average purchase price is the total divided by the quantity, for example 150
                ' / 4 = 37.5. A zero quantity would divide by zero, so the stored PAM value is
                ' used instead.
                If CType(dvrow("qtt"), Decimal) <> 0 Then
                    .Item(colDef.pam) = CV.CMoney((CType(dvrow("PAT"), Double) / Convert.ToDouble(CType(dvrow("qtt"), Decimal))))
                Else
                    .Item(colDef.pam) = CV.CMoney(dvrow("PAM"))
                End If

                .Item(colDef.pvm) = CV.CMoney(dvrow("PVM"))


                If Me.fgResult.Cols(colDef.criteres).Visible Then

                    Dim idMod As Integer = CInt(dvrow("idMod"))

                    ' The criteria are fetched only for a model id not yet in the cache; later
                    ' rows of the same model reuse the text.
                    If Not Me.hashModCrit.ContainsKey(idMod) Then
                        Me.hashModCrit(idMod) = slCommun.Utils.GetModCrit(CInt(dvrow("idMod")))
                    End If

                    .Item(colDef.criteres) = Me.hashModCrit(idMod)

                End If

            End With

        Next


        ' The row count returned tells the base class how many results were found.
        Return Me.dvInventRechStock.Count

    End Function

    Protected Overrides Function PostProcessSearch() As Boolean
        ' The tree is drawn on the supplier column, with subtotals first per supplier and then per
        ' category, each labelled with the group value through "{0}".
        Me.fgResult.Tree.Column = colDef.fourn
        Me.RefreshTotal("{0}", colDef.fourn)
        Me.RefreshTotal("{0}", colDef.cat)
        Return True
    End Function

    'Titre du rapport imprimé
    Protected Overrides Function GetTextReportHeader() As String
        ' The printed title joins the preparation date and the selected store name.
        Return System.String.Format(My.Resources.TxtFormatStockAu0, Me.dtPrep.ToShortDateString) + " " + Me.elemSel.MonoSelectionName
    End Function

    'Tableau d'entête du rapport imprimé
    Protected Overrides Sub PrepareHeaders()

        ' With an active product filter, the header table describes that filter; otherwise an
        ' empty header table is prepared.
        If Me.UcProdFilter1.HasFilter Then
            Me.filterTable = Me.UcProdFilter1.GetFilterHeader(Me.cp)
        Else
            Me.filterTable = Me.cp.PrepareHeaderTable()
        End If

    End Sub

    'Demande si l'on veut afficher les prix de vente
    Protected Overrides Function DisplayPrintOptionDialog() As Boolean

        ' Only the answer No hides the sale price columns; any other answer keeps them.
        If SyvozaMessage.Show(My.Resources.VoulezVousImprimerLesColonnesDePrixDeVente, My.Resources.ImpressionInventaire, Syvoza.slTools.SyvozaMessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
            Me.hidePVOnPrint = True
        Else
            Me.hidePVOnPrint = False
        End If

        Return True

    End Function

    'Enlève les colonnes avec les prix de vente si l'utilisateur le demande
    Protected Overrides Sub PrepareGridForPrint()

        ' Visibility is set before the base print preparation so the printed grid omits the hidden
        ' columns.
        Me.fgResult.Cols(colDef.pvm).Visible = Not Me.hidePVOnPrint
        Me.fgResult.Cols(colDef.pvtTheo).Visible = Not Me.hidePVOnPrint

        MyBase.PrepareGridForPrint()
    End Sub

    'Remet les colonnes avec les prix de vente après l'impression
    Protected Overrides Sub EndProcessPrintGrid()
        ' Both sale price columns are made visible again after printing, whatever the answer given
        ' before; purchase price columns are not touched here.
        Me.fgResult.Cols(colDef.pvm).Visible = True
        Me.fgResult.Cols(colDef.pvtTheo).Visible = True

        MyBase.EndProcessPrintGrid()
    End Sub

#End Region

#Region "Gestionnaires d'evenements"

    'Changement de filtre
    Private Sub UcProdFilter1_FilterChanged(sender As Object, e As System.EventArgs) Handles UcProdFilter1.FilterChanged
        ' Changing the filter disables the action buttons, so actions cannot run on results that
        ' no longer match the filter.
        Me.EnableActionButtons(False)
    End Sub

    'Bouton "pression" du bouton pour afficher les critères
    Private Sub cmd_ShowCritCol_PressedChanged(sender As Object, e As EventArgs) Handles cmd_ShowCritCol.PressedChanged
        Me.fgResult.Cols(colDef.criteres).Visible = Me.cmd_ShowCritCol.Pressed
    End Sub

    'FILTRAGE PAR IDMAG
    Private Sub DSInventStock_BeforeFill(sender As Object, e As C1.Data.FillEventArgs) Handles DSInventStock.BeforeFill

        Dim filter As String = UcProdFilter1.Filter

        ' A non-zero length converts to True, so an empty filter adds no condition.
        If filter.Length Then
            e.Filter.Add(New C1.Data.FilterCondition(DSInventStock, dvInventRechStock.TableViewName, filter))
        End If
        ' Every fill is restricted to the selected store, whose id is appended to the condition
        ' text.
        e.Filter.Add(New C1.Data.FilterCondition(DSInventStock, dvInventRechStock.TableViewName, "idMag = " & Me.elemSel.MonoSelectionId))

    End Sub

#End Region

#Region "Gestion des options du dialogue"

    Protected Overrides Sub SaveDialogOptions()
        ' The toggle state is stored as the text "True" or "False".
        gDialogOptMgr.SetOption(Me, "ShowCritCol", Me.cmd_ShowCritCol.Pressed.ToString)
    End Sub

    Protected Overrides Sub LoadDialogOptions()
        ' The default "False" keeps the criteria column hidden on first use; the stored text is
        ' converted implicitly to Boolean.
        Me.cmd_ShowCritCol.Pressed = gDialogOptMgr.GetOption(Me, "ShowCritCol", "False")
    End Sub

#End Region

End Class
