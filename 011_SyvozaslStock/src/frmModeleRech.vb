'-----------------------------------------------------------------------------------------------------------------------------------
Imports Syvoza
Imports Syvoza.slCommun
Imports C1.Data

Partial Public Class frmModeleRech
    Inherits slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Cette énumération décrit les colonnes affichées dans la liste des modèles.
    ''' </summary>
    Private Enum colDef
        ''' <summary>
        ''' The values are used as grid column indices and must stay in the same order as myColList.
        ''' </summary>
        fourn = 0
        cat
        scat
        model
        qtt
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
        idMod
        lastCol
    End Enum

    ''' <summary>
    ''' Tracing object
    ''' </summary>
    ''' <remarks></remarks>
    Private tr As slTools.CBaseTrace = slTools.CBaseTrace.GetTracePtr

    ''' <summary>
    ''' One entry per colDef value, in enum order; the idMod column is an Int.
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) _
       From {New cGridColDesc(My.Resources.ButtonFournisseur, cGridColDesc.gridColType.Str),
             New cGridColDesc(My.Resources.ButtonCategorie, cGridColDesc.gridColType.Str),
             New cGridColDesc(My.Resources.ButtonSousCategorie, cGridColDesc.gridColType.Str),
             New cGridColDesc(My.Resources.TxtModele, cGridColDesc.gridColType.Str),
             New cGridColDesc(My.Resources.ButtonQte, cGridColDesc.gridColType.Long2, 2),
             New cGridColDesc(My.Resources.ButtonPAMoyen, cGridColDesc.gridColType.Curr),
             New cGridColDesc(My.Resources.ButtonDernierPA, cGridColDesc.gridColType.Curr),
             New cGridColDesc(My.Resources.ButtonTotal, cGridColDesc.gridColType.Curr, 2),
             New cGridColDesc(My.Resources.ButtonPV, cGridColDesc.gridColType.Curr),
             New cGridColDesc(My.Resources.ButtonTotal, cGridColDesc.gridColType.Curr, 2),
             New cGridColDesc(My.Resources.ButtonMarge, cGridColDesc.gridColType.Coef),
             New cGridColDesc(My.Resources.ButtonPVS, cGridColDesc.gridColType.Curr),
             New cGridColDesc(My.Resources.ButtonTotal, cGridColDesc.gridColType.Curr, 2),
             New cGridColDesc(My.Resources.ButtonMarge, cGridColDesc.gridColType.Coef),
             New cGridColDesc(My.Resources.ButtonRemise, cGridColDesc.gridColType.Percent),
             New cGridColDesc("idMod", cGridColDesc.gridColType.Int, 1)}

    ''' <summary>
    ''' Indique si on cherche des stocks pour une vente
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModeVente() As Boolean
        Get
            Return _modeVente
        End Get
        Set(ByVal value As Boolean)
            ' The zero-stock choice for sale mode is read here, with False as the default.
            _modeVente = value
            'Affiche le stock nul par défaut
            Me.chkDisplayStockZero.Checked = CBool(slBase.defs.gDialogOptMgr.GetOption(Me, "DisplayStockZeroModeVente", "False"))
        End Set
    End Property
    Private _modeVente As Boolean

    ''' <summary>
    ''' Indique quel modèle à été selectionné par l'utilisateur. 0 si aucun
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedArtCode() As Long
        Get
            Return _selectedArtCode
        End Get
        Private Set(ByVal value As Long)
            _selectedArtCode = value
        End Set
    End Property
    ''' <summary>
    ''' Stays 0 until an article is chosen.
    ''' </summary>
    Private _selectedArtCode As Long


    ''' <summary>
    ''' Indique si on bascule en mode recherche de stock pour 
    ''' une saisie de ligne de vente
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModeSaisieLigneVente() As Boolean
        Get
            Return _modeSaisieLigneVente
        End Get
        Set(ByVal value As Boolean)
            _modeSaisieLigneVente = True
            _modeVente = True
            'Affiche le stock nul par défaut
            Me.chkDisplayStockZero.Checked = True
        End Set
    End Property
    Private _modeSaisieLigneVente As Boolean

    ''' <summary>
    ''' Permet de préciser le magasin par defaut à interroger
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PresetMag() As Integer
        Get
            Return _PresetMag
        End Get
        Set(ByVal value As Integer)
            _PresetMag = value
        End Set
    End Property
    Private _PresetMag As Integer = 0

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        ' Replaces the None set by the designer.
        Me.szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        MyBase.ColList = Me.myColList
        'Colonnes PV, totPV, marge
        MyBase.AddAverageCol(colDef.pam, colDef.pat, colDef.qtt)
        MyBase.AddAverageCol(colDef.pvm, colDef.pvt, colDef.qtt)
        MyBase.AddAverageCol(colDef.margePV, colDef.pvt, colDef.pat)
        'Colonnes PVS, totPVS, marge
        MyBase.AddAverageCol(colDef.pvsm, colDef.pvst, colDef.qtt)
        MyBase.AddAverageCol(colDef.margePVS, colDef.pvst, colDef.pat)
        'Desactive l'édition de la grille
        MyBase.fgAllowEdit = False
        'La moyenne est calculée sur le calcul du nombre de lignes (donc + le nombre de lignes
        '      correspondant au TOTAL ET ENTETE GRILLE)
        MyBase.fixedRows = 2
        'Indique le numéro de colonne contenant l'Id du modèle
        MyBase.modelCol = colDef.idMod
    End Sub


    ''' <summary>
    ''' Affiche le formulaire pour la selection du modèle passé en parametre.
    ''' </summary>
    ''' <param name="modelName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Function ShowDialog(ByVal modelName As String) As DialogResult
        ' The name is set before showing so the automatic search uses it.
        Me.AutoSearch = True
        Me.tbModel.Text = modelName
        Return Me.ShowDialog()
    End Function

    ''' <summary>
    ''' Affiche le formulaire
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult

        'Positionne l'icone du formulaire
        Me.SetIcon(My.Resources.StockMod_16)

        Return MyBase.ShowDialog()
    End Function

    Protected Overrides Sub InitializeDialog()

        MyBase.InitializeDialog()

        ' A preset shop takes priority over the shop of a cash-register workstation. In both cases
        ' the selector is locked to that one shop. PresetMag 0 means no preset.
        If PresetMag <> 0 Then
            slCommun.defs.gMagSelector.MonoSelection = PresetMag
            Me.elemSel.SingleSelection = True
            Me.elemSel.InitSelectionMode()
            Me.elemSel.Enabled = False
        ElseIf slBase.defs.MyPoste.IsCaisse Then
            'Par defaut, affiche uniquement le magasin lié
            'à la caisse
            slCommun.defs.gMagSelector.MonoSelection = slBase.defs.MyPoste.IdMag
            Me.elemSel.SingleSelection = True
            Me.elemSel.InitSelectionMode()
            Me.elemSel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Prépare la grille
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub PrepareGrid()

        'Masque ou non la colonne fournisseur (vide en consultation simplifiée, contient le fournisseur en consult. avancée)
        MyBase.ColList(colDef.fourn).Visible = slCommun.Utils.CanShowFourn()

        ' Supplier visibility is set on the column description before the base builds the grid.
        ' The price columns below are hidden on the grid afterwards.
        MyBase.PrepareGrid()

        'Centre le texte de la première ligne de la grille
        'Et fusion des cellules pour les info stocks
        With Me.fgResult.Rows(0)
            ' Row 0 is the group header row; merging joins the equal labels set on each range
            ' below.
            .AllowMerging = True
            .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Style.Font = New Font(.Style.Font, FontStyle.Bold)
        End With

        'Ajoute les libellés de regroupements des colonnes de prix
        With Me.fgResult.GetCellRange(0, CInt(colDef.pam), 0, CInt(colDef.pat))
            .Data = My.Resources.TxtPrixDAchat
        End With
        With Me.fgResult.GetCellRange(0, CInt(colDef.pvm), 0, CInt(colDef.margePV))
            .Data = My.Resources.TxtPrixDeVente
        End With
        ' The clearance group runs from pvsm through remise, so it includes the discount column.
        With Me.fgResult.GetCellRange(0, CInt(colDef.pvsm), 0, CInt(colDef.remise))
            .Data = My.Resources.TxtPrixDeVenteSolde
        End With
        With Me.fgResult.GetCellRange(0, CInt(colDef.fourn), 0, CInt(colDef.model))
            .Data = My.Resources.TxtDesignation
        End With

        'Masque ou non les prix d'achat
        Me.fgResult.Cols(CInt(colDef.pam)).Visible = slCommun.Utils.CanViewPA()
        Me.fgResult.Cols(CInt(colDef.pa)).Visible = slCommun.Utils.CanViewPA()
        Me.fgResult.Cols(CInt(colDef.pat)).Visible = slCommun.Utils.CanViewPA()
        ' Margins are hidden with the purchase prices because each margin is a sale price divided
        ' by pam, which would reveal it.
        Me.fgResult.Cols(CInt(colDef.margePV)).Visible = slCommun.Utils.CanViewPA()
        Me.fgResult.Cols(CInt(colDef.margePVS)).Visible = slCommun.Utils.CanViewPA()

        'Ajuste la largeur des colonnes
        Me.fgResult.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Remplit la grille avec les données
    ''' </summary>
    ''' <returns>Le nombre de lignes affichées</returns>
    ''' <remarks></remarks>
    Protected Overrides Function FillGrid() As Integer

        tr.TraceFunctionEntry(False)

        'Lance une recherche dans la base
        Me.BeginDatabaseSearch()

        'Débute le compte à rebours temporel
        tr.TraceTime("Debut recherche")

        'Vide le dataset
        DSStockArt.Clear()

        ' Only the RechStock view is filled; DSStockArt_BeforeFill adds the name and quantity
        ' filters.
        Dim myTblList(0) As String
        myTblList(0) = Me.dvRechStock.TableViewName
        DSStockArt.Fill(myTblList)

        'Termine le compte à rebours temporel
        tr.TraceTime("Fin recherche.")

        'Termine la recherche dans la base
        Me.EndDatabaseSearch()

        If Me.dvRechStock.Count = 0 Then
            tr.TraceFunctionExit("0")
            Return 0
        End If

        Dim idx As Integer
        Dim row As C1DataRow
        For idx = 0 To Me.dvRechStock.Count - 1

            'Ajoute une ligne à la grille
            'Met à jour le progress bar. Attention a ne lancer que tous les 5% pour ne pas pénaliser la recheche
            '==> Simplification du calcul !
            Me.StepProgressBar(idx / Me.dvRechStock.Count)

            row = Me.dvRechStock(idx)
            Dim qt As Decimal = CType(row("qtt"), Decimal)

            Dim gridRow As C1.Win.C1FlexGrid.Row = Me.fgResult.Rows.Add()
            With gridRow
                ' Add row to datagrid
                ' - Fournisseur
                .Item(colDef.fourn) = row("fourn")
                ' - Modele
                .Item(colDef.model) = row("nomMod")
                ' - Categorie
                .Item(colDef.cat) = row("cat")
                ' - Sous Categorie
                .Item(colDef.scat) = row("SCat")
                ' - Quantité
                .Item(CInt(colDef.qtt)) = qt
                ' - Prix d'achat total
                '***********************
                .Item(CInt(colDef.pat)) = row("PA")
                ' - Prix de vente total
                '********************
                .Item(CInt(colDef.pvt)) = row("PV")
                ' - Prix de vente soldé total
                '**************************
                .Item(CInt(colDef.pvst)) = row("PVS")

                'Pour les calculs des prix moyen d'achat et
                'de vente, teste si la quantité est différente
                'de 0 ou pas, pour ne pas avoir de problème de
                'division par 0, les prix moyen unitaire ne 
                'sont pas calculés
                If CInt(row.Item("qtt")) <> 0 Then
                    ' - Prix d'achat moyen
                    '***********************
                    .Item(CInt(colDef.pam)) = slCommun.CV.CMoney(CDbl(row.Item("PA")) / CDbl(qt))
                    ' - Prix de vente moyen
                    '********************
                    .Item(CInt(colDef.pvm)) = slCommun.CV.CMoney(CDbl(row.Item("PV")) / CDbl(qt))
                    ' - Prix de vente soldé moyen
                    '**************************
                    .Item(CInt(colDef.pvsm)) = slCommun.CV.CMoney(CDbl(row.Item("PVS")) / CDbl(qt))
                Else
                    ' With zero quantity the totals can't be divided, so unit prices come from the
                    ' view's PAM, PVM and PVSM fields. Otherwise a total of 120 over qtt 4 gives
                    ' 30.
                    .Item(CInt(colDef.pam)) = slCommun.CV.CMoney(row.Item("PAM"))
                    .Item(CInt(colDef.pvm)) = slCommun.CV.CMoney(row.Item("PVM"))
                    .Item(CInt(colDef.pvsm)) = slCommun.CV.CMoney(row.Item("PVSM"))
                End If
                'Calcule la marge + Remise
                ComputeMargeRemise(gridRow)

                'Ajoute l'ID DU MODELE en 16ème colonne
                .Item(CInt(colDef.idMod)) = row("idMod")

            End With

        Next

        tr.TraceFunctionExit(CStr(Me.dvRechStock.Count))
        Return Me.dvRechStock.Count
    End Function

    ''' <summary>
    ''' Needs pam, pvm and pvsm already set on the row. For example, pam 30, pvm 75 and pvsm 60 give
    ''' margePV 2.5, margePVS 2 and remise 1 - 60/75 = 0.2.
    ''' </summary>
    Private Shared Sub ComputeMargeRemise(ByVal gridRow As C1.Win.C1FlexGrid.Row)
        'Calcul la marge en ligne
        If CDbl(gridRow(CInt(colDef.pam))) = 0 Then
            ' A zero purchase price gives margins of 0 instead of dividing by zero.
            gridRow(CInt(colDef.margePV)) = 0
            gridRow(CInt(colDef.margePVS)) = 0
        Else
            gridRow(CInt(colDef.margePV)) = CDbl(gridRow(CInt(colDef.pvm))) / CDbl(gridRow(CInt(colDef.pam)))
            gridRow(CInt(colDef.margePVS)) = CDbl(gridRow(CInt(colDef.pvsm))) / CDbl(gridRow(CInt(colDef.pam)))
        End If

        'Calcul le % de remise en ligne
        'Si le PV n'est pas renseigné, impossible de calculer
        If CDbl(gridRow(CInt(colDef.pvm))) = 0 Or CDbl(gridRow(CInt(colDef.pvsm))) = 0 Then
            ' If either sale price is 0, the discount is shown as 0.
            gridRow(CInt(colDef.remise)) = 0
        Else
            gridRow(CInt(colDef.remise)) = 1 - CDbl(gridRow(CInt(colDef.pvsm))) / CDbl(gridRow(CInt(colDef.pvm)))
        End If
    End Sub

    ''' <summary>
    ''' Calcule le total et efface eventuellement le contenu de la grille
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ComputeTotal(ByVal clearGrid As Boolean)
        ' The base call runs first so the total row already holds the summed pvt and pvst.
        MyBase.ComputeTotal(clearGrid)

        With Me.fgResult.Rows(totalRow)
            'Calcul le % de remise en ligne
            'Si le PV n'est pas renseigné, impossible de calculer
            If CDbl(.Item(CInt(colDef.pvt))) = 0 Or CDbl(.Item(CInt(colDef.pvst))) = 0 Then
                .Item(CInt(colDef.remise)) = 0
            Else
                ' The total discount comes from the summed totals, not from the line discounts.
                ' For example, pvt 1000 and pvst 850 give 0.15.
                .Item(CInt(colDef.remise)) = 1 - (CDbl(.Item(CInt(colDef.pvst))) / CDbl(.Item(CInt(colDef.pvt))))
            End If
        End With

    End Sub

    ''' <summary>
    ''' Renvoi True si la boite de dialogue doit être affichée après la recherche
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function PostProcessSearch() As Boolean

        ' With an automatic search and a single result, the model opens directly and returning
        ' False keeps the list from being shown.
        If Me.AutoSearch AndAlso Me.dataRows = 1 Then
            'Zoom automatique sur l'article 
            Me.ZoomGrid(Me.fgResult.Rows(MyBase.firstDataRow))
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Zoom sur une ligne
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ZoomGrid(ByVal gridRow As C1.Win.C1FlexGrid.Row)

        Dim an As C1.Win.C1FlexGrid.Row = gridRow

        If Me.ModeSaisieLigneVente Then
            ' In sale-line mode a model with exactly one article is picked without opening
            ' frmStockConsult. With none or several, the consult dialog opens.
            Using dc As New dcModArtDataContext(slConnect.defs.gDBConfigMgr.cxString)
                Dim lstArtIds = (From a In dc.Articles
                                Where a.idMod = CInt(an.Item(CInt(colDef.idMod))) _
                                Select a.id).ToList()

                If lstArtIds.Count = 1 Then
                    Me.SelectedArtCode = lstArtIds.First()
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    Exit Sub
                End If
            End Using
        End If

        Using DlgProd As New frmStockConsult

            DlgProd.SetModelData(CInt(an.Item(CInt(colDef.idMod))))

            'Affiche le mode vente ou non
            DlgProd.ModeVente = Me.ModeVente

            Me.Cursor = Cursors.Arrow

            'Affiche la fenetre en utilisant les magasins selectionnés
            If DlgProd.ShowDialog(slCommun.defs.gMagSelector.AllElemSelected) = Windows.Forms.DialogResult.OK Then
                'Affiche la ligne concernée
                If DlgProd.SelectedArtCode <> 0 Then
                    Me.SelectedArtCode = DlgProd.SelectedArtCode
                    'Si aucun choix n'A ete fait, affiche le resultat
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    ' OK with no article code searches again and keeps this dialog open. Any other
                    ' result leaves the grid as it is.
                    Me.ProcessStartSearch()
                End If
            End If
        End Using

    End Sub

    Protected Overrides Function GetTextReportHeader() As String

        'Par défaut
        '----------
        Return String.Format(My.Resources.TxtFormatDetailDesStocksAu0, Now.Date.ToShortDateString)
    End Function
    Protected Overrides Sub PrepareHeaders()

        Me.SetDefaultHeaderTable(Nothing)

        'Affiche le filtre modèle
        '---------------------

        Me.cp.AddText(String.Format(My.Resources.TxtFormatModeles0, Me.tbModel.Text))

        If Me.chkDisplayStockZero.Checked Then
            Me.cp.AddText(My.Resources.TxtIncluLesStocksA0)
        End If
    End Sub

    Private Sub DSStockArt_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSStockArt.BeforeFill

        'Appliquer le filtre si necessaire
        If Trim(Me.tbModel.Text).Length <> 0 Then
            If ModeSaisieLigneVente Then
                ' In sale-line mode the model name must match exactly, and single quotes are
                ' doubled for the SQL literal. In other modes it is a contains search. Blank or
                ' whitespace-only text adds no name filter, so every model is returned.
                e.Filter.Add(New C1.Data.FilterCondition(Me.DSStockArt, Me.dvRechStock.TableViewName, $"[nommod] = '{Trim(Me.tbModel.Text).Replace("'", "''")}'"))
            Else
                e.Filter.Add(New C1.Data.FilterCondition(Me.DSStockArt, Me.dvRechStock.TableViewName, slTools.cTools.PrepareSQLLikeSearch("[nomMod]", slTools.cTools.SearchMode.Contains, Me.tbModel.Text)))
            End If
        End If

        If Not chkDisplayStockZero.Checked Then
            ' Only exactly zero quantities are dropped; negative stock is still listed.
            e.Filter.Add(New C1.Data.FilterCondition(Me.DSStockArt, Me.dvRechStock.TableViewName, "qtt <> 0"))
        End If

    End Sub
    Private Sub frmModeleRech_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter in the model box starts the search, and the key is marked handled so it goes no
        ' further.
        If CStr(e.KeyChar) = vbCr AndAlso Me.ActiveControl Is Me.tbModel Then
            ProcessStartSearch()
            e.Handled = True
        End If
    End Sub
    Protected Overrides Sub SaveDialogOptions()
        ' Sale-line mode forces the checkbox on, so saving here would store that forced value as
        ' the user's choice.
        If ModeSaisieLigneVente Then Exit Sub   ' on n'enregistre pas l'option 'Afficher les stocks a 0'

        ' Sale mode stores the option under its own key, which the ModeVente setter reads. Other
        ' modes store the checkbox state, which LoadDialogOptions reads.
        If Me.ModeVente Then
            slBase.defs.gDialogOptMgr.SetOption(Me, "DisplayStockZeroModeVente", Me.chkDisplayStockZero.Checked.ToString)
        Else
            slBase.defs.gDialogOptMgr.SetOption(Me, Me.chkDisplayStockZero)
        End If

    End Sub
    Protected Overrides Sub LoadDialogOptions()

        'Affiche les articles à 0
        If Not Me.ModeVente Then
            ' In sale mode the value already set by the ModeVente setter is kept.
            slBase.defs.gDialogOptMgr.GetOption(Me, Me.chkDisplayStockZero, False)
        End If
    End Sub

#Region " Specific types and Members "

#End Region

End Class
'-----------------------------------------------------------------------------------------------------------------------------------
