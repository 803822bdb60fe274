' An inventory-count dialog: after the user picks an inventory type (or immediate mode), an
' optional filter and a store, article codes are scanned, typed or imported into the fgSaisie
' grid. Each code is checked by CheckArtCode through the reused GetArtInfo procedure and the
' active filter, then AjoutLigne copies that procedure's outputs and the stock figure into the row
' and appends a new blank row, so data rows are always 1 to Rows.Count - 2. SaveData sums the
' counted quantities per article and writes them to the database; in immediate mode
' UpdateStockImmediat then forces the stock inside a transaction and mails a CSV summary.
' ShowDialog must run first, since it sets invType, the filter ids and idMag and builds prArt and
' prInventSto. While loadingArtList is set, errors are gathered into errorList and the grid event
' handlers do nothing.
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports System.IO
Imports C1.Win.C1FlexGrid

Public Class frmInvent
    Inherits frmBaseDlg

    ''' <summary>
    ''' Column indexes of fgSaisie. Only codeB and qte stay visible during entry; idArt up to pam
    ''' hold per-row article data and are hidden. lastCol is only a loop bound, used as "lastCol -
    ''' 1" when hiding columns.
    ''' </summary>
    Private Enum coldef
        codeB = 0
        qte
        idArt
        fournStr
        modStr
        catStr
        sCatStr
        coulStr
        tailStr
        longStr
        stockTheo
        crit
        imageFile
        obsMod
        pam
        lastCol
    End Enum

    ''' <summary>
    ''' Store id chosen in GetMag and passed to every stored procedure the form runs.
    ''' </summary>
    Private idMag As Integer
    ''' <summary>
    ''' Article id resolved by the most recent successful CheckArtCode; AjoutLigne reads it, so
    ''' AjoutLigne is only valid right after CheckArtCode returns True.
    ''' </summary>
    Private currentIdArt As Long
    ''' <summary>
    ''' GetArtInfo call built once in InitArtProc and executed again for each code; its output
    ''' parameters from the last Exec are what AjoutLigne copies into a row. Disposed in
    ''' frmInvent_Closed.
    ''' </summary>
    Private prArt As cProcExec
    ''' <summary>
    ''' Stock lookup for one article: GetStockArt in immediate mode, InventGetStockTheo otherwise,
    ''' selected in InitArtProc.
    ''' </summary>
    Private prInventSto As cProcExec
    ''' <summary>
    ''' Inventory preparation date read in GetMag; shown in the title and the print header. GetMag
    ''' does not read it in immediate mode.
    ''' </summary>
    Private dtPrep As Date
    ''' <summary>
    ''' Error lines collected by DisplayError during bulk loads and shown together by
    ''' DisplayAllErrors.
    ''' </summary>
    Private errorList As String = ""
    ''' <summary>
    ''' True while FillExistingInvent or LoadFile adds rows. It sends errors to errorList, makes the
    ''' grid edit and RowColChange handlers exit early, and stops AjoutLigne from moving the cursor
    ''' or marking the data unsaved.
    ''' </summary>
    Private loadingArtList As Boolean
    ''' <summary>
    ''' Set to False by any interactive add, delete or file import and to True by SaveData;
    ''' frmInvent_Closing asks for confirmation only when it is False and the grid holds at least
    ''' one data row.
    ''' </summary>
    Private successfullySaved As Boolean = True
    ''' <summary>
    ''' True during PrintGrid so the row and column changes made for printing do not refresh the
    ''' article panel.
    ''' </summary>
    Private printing As Boolean
    ''' <summary>
    ''' Filter ids stay at -1 unless SelectInventFilter stores the one that matches invType;
    ''' CompareStock and FillExistingInvent read only that one.
    ''' </summary>
    Private idFourn As Integer = -1
    Private idCat As Integer = -1
    Private idMod As Integer = -1
    Private idCrit As Integer = -1
    ''' <summary>
    ''' Cache of model id to its criteria string from GetModCrit, filled on first use by
    ''' CheckArtCode or AjoutLigne so each model is fetched once per dialog.
    ''' </summary>
    Private modCritHash As New Hashtable
    Private invType As TypeInventaire
    Private inventInstantane As Boolean = False

    ''' <summary>
    ''' When chkVarQtt is unchecked, each scanned code counts as quantity 1 and the cursor jumps to
    ''' the next code cell instead of opening the quantity editor.
    ''' </summary>
    Private ReadOnly Property SkipQtt() As Boolean
        Get
            Return Not Me.chkVarQtt.Checked
        End Get
    End Property


    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.fgSaisie.Cols(coldef.qte).DataType = slCommun.defs.gGlobalOptions.QttType
        ' Counted and theoretical quantities both use the global quantity type and format, so the
        ' two columns show the same precision.
        Me.fgSaisie.Cols(coldef.qte).Format = slCommun.defs.gGlobalOptions.QttStringFormat
        Me.fgSaisie.Cols(coldef.stockTheo).DataType = slCommun.defs.gGlobalOptions.QttType
        Me.fgSaisie.Cols(coldef.stockTheo).Format = slCommun.defs.gGlobalOptions.QttStringFormat
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
    End Sub

    ''' <summary>
    ''' Entry point that replaces the base ShowDialog. Order matters: choose the type, then the
    ''' filter, then the store, and only then build the procedures and load rows. Any cancelled step
    ''' returns Abort without showing the form. With modeSaisie False the grid is never shown and
    ''' the stock comparison opens directly.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal modeSaisie As Boolean, Optional ByVal inventInstantane As Boolean = False) As System.Windows.Forms.DialogResult
        Me.inventInstantane = inventInstantane
        Me.SetIcon(My.Resources.Invent_Saisie_16)

        If inventInstantane Then
            ' The immediate inventory mails its result, so mail settings are required first; it is
            ' always a partial inventory with no filter.
            If Not cMailSend.CheckMailConfigFilled() Then
                SyvozaMessage.Show(My.Resources.VousDevezSaisirLesParamètresDEnvoiDeMailAvantDePouvoirUtiliserCetteFonction, My.Resources.OutilsOptionsAvancées, My.Resources.Attention)
                Return Windows.Forms.DialogResult.Abort
            Else
                Me.invType = TypeInventaire.partiel
                Me.lblStockPrep.Text = My.Resources.Stock
            End If
        Else
            Using stFrm As New frmInventType
                If stFrm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Return Windows.Forms.DialogResult.Abort
                Else
                    Me.invType = stFrm.Result
                End If
            End Using
        End If

        If Not SelectInventFilter() Then
            Return Windows.Forms.DialogResult.Abort
        End If

        If Not GetMag() Then
            Return Windows.Forms.DialogResult.Abort
        End If

        If modeSaisie Then
            ' Header row plus the single blank entry row.
            Me.fgSaisie.Rows.Count = 2
            Dim i As Integer
            For i = coldef.idArt To coldef.lastCol - 1
                Me.fgSaisie.Cols(i).Visible = False
            Next

            Me.lblLong.Visible = slCommun.defs.gGlobalOptions.UseLongueur
            Me.lblLongT.Visible = slCommun.defs.gGlobalOptions.UseLongueur

            Me.lblFournArt.Visible = slCommun.Utils.CanShowFourn()
            Me.lblFournArtT.Visible = slCommun.Utils.CanShowFourn()

            ' Printing needs either the on-screen preview or an installed printer.
            If Not slBase.defs.MyPoste.DispPrintPrev AndAlso Not slCommun.Utils.HasPrinterInstalled Then
                Me.btPrint.Enabled = False
            End If

            ClearError()
            ' Must precede FillExistingInvent, whose CheckArtCode calls run prArt.
            InitArtProc()

            ' Immediate mode loads no saved counts, hides the comparison and relabels OK as a
            ' stock update.
            If Not Me.inventInstantane Then
                FillExistingInvent()
                Me.Text &= " - " & String.Format(My.Resources.TxtFormatStockAu0, Me.dtPrep.ToShortDateString)
            Else
                Me.Text = My.Resources.InventaireImmédiat
                Me.btCompare.Visible = False
                Me.btOK.Text = My.Resources.MAJStocks
            End If

            Return MyBase.ShowDialog()
        Else
            ' CompareStock sets Me.DialogResult to OK only when the comparison was confirmed;
            ' otherwise the form's initial value is returned.
            CompareStock()
            Return Me.DialogResult
        End If
    End Function

    Protected Overrides Sub SetVisualStyle()
        MyBase.SetVisualStyle()
        ' The error box takes the form's background colour so it looks like a label.
        Me.rtbError.BackColor = BackColor
    End Sub

    ''' <summary>
    ''' Central posts pick a store from the selector; other posts use their own store. Outside
    ''' immediate mode it also reads the preparation date and returns False if the store has none or
    ''' the user rejects an old one.
    ''' </summary>
    Private Function GetMag() As Boolean
        Dim nomMag As String = Nothing

        If slBase.defs.MyPoste.IsCentral Then
            If Not slCommun.defs.gMagSelector.SelectOneElem(nomMag, idMag) Then
                Return False
            Else
                Me.lblMagT.Text = nomMag
            End If
        Else
            idMag = slBase.defs.MyPoste.IdMag
            Me.lblMagT.Text = slBase.defs.MyPoste.MagName
        End If

        If Not Me.inventInstantane Then
            Using pr As New cProcExec("InventGetDate")
                pr.AddParam("idMag", idMag)
                pr.AddParam("datePrep", dtPrep, ParameterDirection.Output)
                pr.Exec()
                dtPrep = pr.DateParamValue("datePrep")

                ' InventGetDate yields Date.MinValue when no preparation exists for this store.
                If dtPrep = Date.MinValue Then
                    SyvozaMessage.Show(My.Resources.ErrorLInventaireNAPasEtePreparePourCeMagasin, My.Resources.TitleInventaire, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                ' A preparation more than one month old needs confirmation: prepared on the 10th
                ' of one month and opened on the 15th of the next, the date plus one month is
                ' already past, so the user is asked.
                If dtPrep.AddMonths(1) < Now() AndAlso SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLaPreparationDInventaireDateDu0, dtPrep.ToShortDateString), _
                    My.Resources.TxtConfirmezVousLEditionDeLInventairePourLaPreparation, My.Resources.TitleInventaire, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Return False
                End If
            End Using
        End If

        Return True
    End Function

    ''' <summary>
    ''' Loads id/name pairs with the given query and lets the user pick one in frmCombo. Returns 0
    ''' with a beep when the list is empty (nom left unchanged) or 0 with nom empty on cancel; the
    ''' queries exclude id 0, so callers read 0 as "nothing chosen". Any failure is rethrown wrapped
    ''' in a SyvozaException.
    ''' </summary>
    Private Function GetId(ByVal title As String, ByVal request As String, ByRef nom As String) As Integer
        Dim resultList As List(Of ListItem)

        Try
            resultList = SqlUtils.GetListOfListItemFromDB(request)
            If resultList.Count = 0 Then
                Beep()
                Return 0
            End If

            Using cbFrm As New frmCombo
                If cbFrm.ShowDialog(title, resultList) = Windows.Forms.DialogResult.OK Then
                    nom = cbFrm.Result
                    Return CInt(cbFrm.ResultValue)
                Else
                    nom = ""
                    Return 0
                End If
            End Using
        Catch ex As Exception
            Throw New cTools.SyvozaException(My.Resources.ErrorErreurDeRecuperationDeLaListe, ex)
        End Try
    End Function

    ''' <summary>
    ''' Total and partial inventories need no filter. For the other types, the chosen id goes to the
    ''' matching field and its name to lblFiltreT, which CheckArtCode error messages and PrintGrid
    ''' titles reuse. Returning False aborts ShowDialog.
    ''' </summary>
    Private Function SelectInventFilter() As Boolean
        Dim id As Integer
        Dim nom As String = ""

        Select Case Me.invType
            Case TypeInventaire.total, TypeInventaire.partiel
                Me.lblFiltre.Visible = False
                Me.lblFiltreT.Visible = False
                Return True

            Case TypeInventaire.fourn
                id = GetId(My.Resources.TitleSelectionDuFournisseur, _
                    "select id, raison_sociale from fournmag where type = 1 and id <> 0 order by raison_sociale", _
                    nom)

                If id <> 0 Then
                    Me.idFourn = id
                    Me.lblFiltre.Text = My.Resources.ButtonFournisseur
                    Me.lblFiltreT.Text = nom
                    Return True
                Else
                    Return False
                End If

            Case TypeInventaire.cat
                id = GetId(My.Resources.TitleSelectionDeLaCategorie, _
                    "select id, nom from categorie where id <> 0 order by nom", _
                    nom)

                If id <> 0 Then
                    Me.idCat = id
                    Me.lblFiltre.Text = My.Resources.ButtonCategorie
                    Me.lblFiltreT.Text = nom
                    Return True
                Else
                    Return False
                End If

            Case TypeInventaire.model
                id = GetId(My.Resources.TitleSelectionDuModele, _
                    "select id, nom from model where id <> 0 order by nom", _
                    nom)

                If id <> 0 Then
                    Me.idMod = id
                    Me.lblFiltre.Text = My.Resources.TxtModele
                    Me.lblFiltreT.Text = nom
                    Return True
                Else
                    Return False
                End If

            ' For criteria, the name kept in lblFiltreT is what CheckArtCode matches against each
            ' model's criteria list, not the id.
            Case TypeInventaire.crit
                id = GetId(My.Resources.TitleSelectionDuCritere, _
                    "select id, nom from critere where id <> 0 order by nom", _
                    nom)

                If id <> 0 Then
                    Me.idCrit = id
                    Me.lblFiltre.Text = My.Resources.ButtonCriteres
                    Me.lblFiltreT.Text = nom
                    Return True
                Else
                    Return False
                End If

        End Select

        Return True
    End Function

    ''' <summary>
    ''' idArt and codeEAN are InputOutput so each CheckArtCode call can set them and then read back
    ''' the id the procedure resolved; the string sizes bound the output texts.
    ''' </summary>
    Private Sub InitArtProc()
        Me.prArt = New cProcExec("GetArtInfo")
        Me.prArt.AddParam("idMag", idMag)
        Me.prArt.AddParam("idArt", 0L, ParameterDirection.InputOutput)
        Me.prArt.AddParam("codeEAN", "", 15, ParameterDirection.InputOutput)
        Me.prArt.AddParam("qteStock", 0D, ParameterDirection.Output)
        Me.prArt.AddParam("pv", 0D, ParameterDirection.Output)
        Me.prArt.AddParam("pvs", 0D, ParameterDirection.Output)
        Me.prArt.AddParam("pam", 0D, ParameterDirection.Output)
        Me.prArt.AddParam("dernierPA", 0D, ParameterDirection.Output)
        Me.prArt.AddParam("idFourn", 0, ParameterDirection.Output)
        Me.prArt.AddParam("nomFourn", "", 32, ParameterDirection.Output)
        Me.prArt.AddParam("idMod", 0, ParameterDirection.Output)
        Me.prArt.AddParam("nomMod", "", 50, ParameterDirection.Output)
        Me.prArt.AddParam("nomSCat", "", 50, ParameterDirection.Output)
        Me.prArt.AddParam("idCat", 0, ParameterDirection.Output)
        Me.prArt.AddParam("nomCat", "", 50, ParameterDirection.Output)
        Me.prArt.AddParam("couleur", "", 25, ParameterDirection.Output)
        Me.prArt.AddParam("taille", "", 10, ParameterDirection.Output)
        Me.prArt.AddParam("longueur", "", 10, ParameterDirection.Output)
        Me.prArt.AddParam("tva", 0D, ParameterDirection.Output)
        Me.prArt.AddParam("imageFile", "", 256, ParameterDirection.Output)
        Me.prArt.AddParam("obs", "", 255, ParameterDirection.Output)

        If Me.inventInstantane Then
            Me.prInventSto = New cProcExec("GetStockArt")
        Else
            Me.prInventSto = New cProcExec("InventGetStockTheo")
        End If

        Me.prInventSto.AddParam("idArt", 0L)
        Me.prInventSto.AddParam("idMag", idMag)
        Me.prInventSto.AddParam("qtt", 0D, ParameterDirection.Output)
    End Sub

    ''' <summary>
    ''' Reloads the counts already saved for this store's inventory, sending the filter parameter
    ''' that matches invType. Each returned article id goes through CheckArtCode and AjoutLigne like
    ''' a scanned code, then the stored quantity replaces the default 1. successfullySaved is not
    ''' changed, since these rows already come from the database.
    ''' </summary>
    Private Sub FillExistingInvent()
        Me.loadingArtList = True
        ClearError()

        Using pr As New cProcExec("InventDebutSaisie", True)
            pr.AddParam("idMag", idMag)

            Select Case Me.invType
                Case TypeInventaire.cat
                    pr.AddParam("idCat", Me.idCat)

                Case TypeInventaire.crit
                    pr.AddParam("idCrit", Me.idCrit)

                Case TypeInventaire.fourn
                    pr.AddParam("idFourn", Me.idFourn)

                Case TypeInventaire.model
                    pr.AddParam("idMod", Me.idMod)
            End Select

            Dim wait As New frmStatus
            wait.Show(My.Resources.ChargementDeLInventaireEnCours)
            Me.Cursor = Cursors.WaitCursor

            Dim dr As SqlClient.SqlDataReader = pr.ExecReader()

            Dim idArt As Long
            Dim qte As Decimal
            Dim newRow As Integer

            While dr.Read()
                idArt = dr.GetInt64(0)
                qte = dr.GetDecimal(1)

                Try
                    ' The article id itself is passed as the code; rows that fail validation are
                    ' skipped and their messages collected.
                    If CheckArtCode(CStr(idArt)) Then
                        newRow = Me.fgSaisie.Rows.Count - 1

                        Me.fgSaisie(newRow, coldef.codeB) = idArt
                        AjoutLigne(newRow)
                        ' Set after AjoutLigne because AjoutLigne writes a default quantity of 1.
                        Me.fgSaisie(newRow, coldef.qte) = qte
                    End If
                Catch ex As Exception
                    DisplayError(ex.Message)
                End Try
            End While

            dr.Close()
            wait.Hide()
            Me.Cursor = Cursors.Default
        End Using

        Me.loadingArtList = False

        ' If the cursor is already on the last row it is refreshed directly; otherwise moving it
        ' there raises fgSaisie_RowColChange, which refreshes the panel now that loadingArtList is
        ' False.
        If Me.fgSaisie.Row = Me.fgSaisie.Rows.Count - 1 Then
            RefreshArtInfo()
        Else
            Me.fgSaisie.Row = Me.fgSaisie.Rows.Count - 1
        End If

        DisplayAllErrors()
    End Sub

    ''' <summary>
    ''' Validates one code and leaves currentIdArt and prArt's outputs ready for AjoutLigne. The
    ''' trimmed code must be a non-zero integer; GetIdArtFromCode and GetArtInfo then resolve it,
    ''' with -1 meaning unknown and 0 the generic article allowed only with the ArticleDiv right.
    ''' The article must match the active filter, and in immediate mode must not already be in the
    ''' grid. Every rejection goes through DisplayError and returns False.
    ''' </summary>
    Private Function CheckArtCode(ByVal codeB As String) As Boolean
        codeB = codeB.Trim()
        If Not cTools.IsInteger(codeB) Then
            DisplayError(My.Resources.ErrorFormatDeCodeBarreInvalide)
            Return False
        ElseIf CLng(codeB) = 0 Then
            DisplayError(My.Resources.ErrorCodeDIVERSInvalide)
            Return False
        End If

        Dim codeEAN As String = Nothing
        Me.currentIdArt = slCommun.Utils.GetIdArtFromCode(codeB, codeEAN)

        Me.prArt.ChangeParamValue("idArt", Me.currentIdArt)
        Me.prArt.ChangeParamValue("codeEAN", codeEAN)
        Me.prArt.Exec()

        Me.currentIdArt = Me.prArt.LngParamValue("idArt")

        If Me.currentIdArt = -1 Then
            DisplayError(String.Format(My.Resources.TxtFormatCodeBarreInvalide0, codeB))
            Return False
        ElseIf Me.currentIdArt = 0 AndAlso Not slCommun.defs.gAdminOptMgr.HasRight(PosteAccess.ArticleDiv) Then
            DisplayError(My.Resources.ErrorCodeDIVERSInvalide)
            Return False
        End If

        Select Case Me.invType
            Case TypeInventaire.fourn
                If Me.idFourn <> Me.prArt.IntParamValue("idFourn") Then
                    DisplayError(String.Format(My.Resources.TxtFormatLeCode0NeCorrespondPasAuFournisseur1, codeB, Me.lblFiltreT.Text))
                    Return False
                End If

            Case TypeInventaire.cat
                If Me.idCat <> Me.prArt.IntParamValue("idCat") Then
                    DisplayError(String.Format(My.Resources.TxtFormatLeCode0NeCorrespondPasALaCategorie1, codeB, Me.lblFiltreT.Text))
                    Return False
                End If

            Case TypeInventaire.model
                If Me.idMod <> Me.prArt.IntParamValue("idMod") Then
                    DisplayError(String.Format(My.Resources.TxtFormatLeCode0NeCorrespondPasAuModele1, codeB, Me.lblFiltreT.Text))
                    Return False
                End If

            Case TypeInventaire.crit
                ' Criteria are a ";"-separated list compared exactly with the filter name: a list
                ' "A;B" passes for filter "B" but not for "b"; a model with no list always fails.
                If Not Me.modCritHash.Contains(Me.prArt.IntParamValue("idMod")) Then
                    Me.modCritHash(Me.prArt.IntParamValue("idMod")) = slCommun.Utils.GetModCrit(Me.prArt.IntParamValue("idMod"))
                End If

                Dim isInCrit As Boolean = False
                Dim crit As String = Me.modCritHash(Me.prArt.IntParamValue("idMod"))

                If crit IsNot Nothing Then
                    Dim arrCrit() As String = crit.Split(";")

                    For i As Integer = 0 To arrCrit.Length - 1
                        If arrCrit(i) = Me.lblFiltreT.Text Then
                            isInCrit = True
                            Exit For
                        End If
                    Next
                End If

                If Not isInCrit Then
                    DisplayError(String.Format(My.Resources.TxtFormatLeCode0NeCorrespondPasAuCritere1, codeB, Me.lblFiltreT.Text))
                    Return False
                End If
        End Select

        ' Only immediate mode rejects repeats; in normal mode the same article may appear on
        ' several rows and SaveData adds them up. The loop skips the trailing blank row.
        If Me.inventInstantane Then
            For i As Integer = 1 To Me.fgSaisie.Rows.Count - 2
                If Me.currentIdArt = CLng(Me.fgSaisie(i, coldef.idArt)) Then
                    DisplayError(String.Format("Ce code existe deja dans la grille: {0}", Me.currentIdArt))
                    Return False
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills row rowIdx from prArt's outputs and the stock procedure, with a default quantity of 1,
    ''' then appends a new blank row so one empty entry row always stays last. Interactive calls
    ''' then either keep quantity 1 and move to the next code cell or open the quantity editor, and
    ''' mark the grid unsaved.
    ''' </summary>
    Private Sub AjoutLigne(ByVal rowIdx As Integer)
        Dim r As Row = Me.fgSaisie.Rows(rowIdx)

        r(coldef.qte) = 1
        r(coldef.idArt) = Me.currentIdArt
        r(coldef.fournStr) = Me.prArt.StrParamValue("nomFourn")
        r(coldef.modStr) = Me.prArt.StrParamValue("nomMod")
        r(coldef.catStr) = Me.prArt.StrParamValue("nomCat")
        r(coldef.sCatStr) = Me.prArt.StrParamValue("nomSCat")
        r(coldef.coulStr) = Me.prArt.StrParamValue("couleur")
        r(coldef.tailStr) = Me.prArt.StrParamValue("taille")
        r(coldef.longStr) = Me.prArt.StrParamValue("longueur")
        r(coldef.imageFile) = Me.prArt.StrParamValue("imageFile")
        r(coldef.obsMod) = Me.prArt.StrParamValue("obs")
        r(coldef.pam) = Me.prArt.StrParamValue("pam")

        If Not Me.modCritHash.Contains(Me.prArt.IntParamValue("idMod")) Then
            Me.modCritHash(Me.prArt.IntParamValue("idMod")) = slCommun.Utils.GetModCrit(Me.prArt.IntParamValue("idMod"))
        End If

        r(coldef.crit) = Me.modCritHash(Me.prArt.IntParamValue("idMod"))

        Me.prInventSto.ChangeParamValue("idArt", Me.currentIdArt)
        Me.prInventSto.Exec()

        ' Theoretical stock of the prepared inventory, or the current stock in immediate mode,
        ' depending on which procedure InitArtProc chose.
        r(coldef.stockTheo) = Me.prInventSto.DecParamValue("qtt")

        Me.fgSaisie.Rows.Add()

        If Not Me.loadingArtList Then
            If SkipQtt Then
                Me.fgSaisie(rowIdx, coldef.qte) = 1
                Me.fgSaisie.Select(rowIdx + 1, coldef.codeB)
            Else
                Me.fgSaisie.StartEditing(rowIdx, coldef.qte)
            End If

            Me.successfullySaved = False
        End If
    End Sub

    ''' <summary>
    ''' After a quantity is entered, the cursor moves to the next row's code cell, which is the
    ''' blank row when the last entry was edited.
    ''' </summary>
    Private Sub ModifQte(ByVal rowIdx As Integer)
        Me.fgSaisie.Select(rowIdx + 1, coldef.codeB)
    End Sub

    ''' <summary>
    ''' Only rows with a code can be deleted; on the blank row nothing happens. The article's
    ''' counted stock is set to 0 in the database at once, so if the same article is still on
    ''' another row the database holds 0 until the next SaveData writes the new sum.
    ''' </summary>
    Private Sub DeleteLine(ByVal rowIdx As Integer)
        If Me.fgSaisie(rowIdx, coldef.codeB) IsNot Nothing Then
            Using pr As New cProcExec("InventUpdateStockInv")
                pr.AddParam("idArt", Me.fgSaisie(rowIdx, coldef.idArt))
                pr.AddParam("idMag", idMag)
                pr.AddParam("stoInv", 0D)
                pr.Exec()
            End Using

            Me.fgSaisie.Rows.Remove(rowIdx)
            Me.successfullySaved = False

            RefreshArtInfo()
        End If
    End Sub

    ''' <summary>
    ''' On the blank row the panel shows the row just above, the last entered article, when there is
    ''' one: with a header, one article and the blank row, Rows.Count is 3 and the cursor on row 2
    ''' shows row 1. With no data row the panel is cleared.
    ''' </summary>
    Private Sub RefreshArtInfo()
        If Me.fgSaisie(Me.fgSaisie.Row, coldef.codeB) Is Nothing Then
            If Me.fgSaisie.Rows.Count > 2 Then
                DisplayArtInfo(Me.fgSaisie.Row - 1)
            Else
                CleanArtInfo()
            End If

            Exit Sub
        End If

        DisplayArtInfo(Me.fgSaisie.Row)
    End Sub

    Private Sub CleanArtInfo()
        Me.lblFournArtT.Text = ""
        Me.lblCatT.Text = ""
        Me.lblSCatT.Text = ""
        Me.lblModeleT.Text = ""
        Me.lblCoulT.Text = ""
        Me.lblTailT.Text = ""
        Me.lblCritT.Text = ""
        ' The tooltip repeats the criteria text shown in the label.
        Me.tTip.SetToolTip(Me.lblCritT, Me.lblCritT.Text)

        Me.lblStockPrepT.Text = ""
        Me.lblLongT.Text = ""
    End Sub

    Private Sub DisplayArtInfo(ByVal rowIdx As Integer)
        Dim r As Row = Me.fgSaisie.Rows(rowIdx)

        Me.lblFournArtT.Text = CStr(r(coldef.fournStr))
        Me.lblCatT.Text = CStr(r(coldef.catStr))
        Me.lblSCatT.Text = CStr(r(coldef.sCatStr))
        Me.lblModeleT.Text = CStr(r(coldef.modStr))
        Me.lblCoulT.Text = CStr(r(coldef.coulStr))
        Me.lblTailT.Text = CStr(r(coldef.tailStr))
        Me.lblCritT.Text = CStr(r(coldef.crit))
        Me.tTip.SetToolTip(Me.lblCritT, Me.lblCritT.Text)

        Me.lblStockPrepT.Text = CStr(r(coldef.stockTheo))

        ' CStr of an empty cell gives "", so articles without a length hide both length labels.
        If CStr(r(coldef.longStr)) = "" Then
            Me.lblLong.Visible = False
            Me.lblLongT.Visible = False
        Else
            Me.lblLong.Visible = True
            Me.lblLongT.Visible = True
            Me.lblLongT.Text = CStr(r(coldef.longStr))
        End If
    End Sub

    ''' <summary>
    ''' Imports codes and quantities from a file whose layout comes from the post's inventory
    ''' format, or from the global one when the post has none. Lines are read until end of file or
    ''' the first empty line, and each goes through CheckArtCode and AjoutLigne like a scanned code.
    ''' Per-line rejections are collected; any other read failure is reported with lineNbr, the
    ''' number of the line being processed. The Finally block resets the loading state even after
    ''' the Exit Sub in the Catch.
    ''' </summary>
    Private Sub LoadFile()
        Dim code As String
        Dim qte As Decimal
        Dim line As String
        Dim newRow As Integer
        Dim lineNbr As Integer = 1
        Dim invFormat As New cFormatInventaire

        If MyPoste.FormatInventaire = "" Then
            invFormat.Initialize(gGlobalOptions.FormatInventaire)
        Else
            invFormat.Initialize(MyPoste.FormatInventaire)
        End If

        Dim filename As String = invFormat.OpenFile()

        ' OpenFile returns Nothing when the user cancels the file choice.
        If filename Is Nothing Then
            Exit Sub
        End If

        Dim sr As StreamReader

        Try
            sr = New StreamReader(filename)
        Catch ex As Exception
            SyvozaMessage.Show(My.Resources.ErrorErreurDeLectureDuFichierVerifiezQueLeFichierNEstPas, ex.Message, My.Resources.TitleSaisieDeCodes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Me.loadingArtList = True
        ClearError()

        Try
            Using wait As New frmStatus
                wait.Show(My.Resources.TxtImportationDeLaListeDesCodes)
                Me.Cursor = Cursors.WaitCursor

                Me.fgSaisie.BeginUpdate()

                While sr.Peek() >= 0
                    line = sr.ReadLine()

                    ' Lines after the first empty one are ignored.
                    If line.Length = 0 Then    'fin de fichier
                        Exit While
                    End If

                    code = invFormat.Code(line)
                    qte = invFormat.Qte(line)

                    Try
                        If CheckArtCode(code) Then
                            newRow = Me.fgSaisie.Rows.Count - 1
                            Me.fgSaisie(newRow, coldef.codeB) = code
                            AjoutLigne(newRow)
                            ' The quantity read from the file replaces AjoutLigne's default of 1.
                            Me.fgSaisie(newRow, coldef.qte) = qte
                        End If
                    Catch ex As Exception
                        DisplayError(ex.Message)
                    End Try

                    lineNbr += 1
                End While
            End Using
        Catch ex As Exception
            SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurDeLectureDuFichierLigne01, lineNbr, ex.Message), _
                My.Resources.TitleSaisieDeCodes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            sr.Close()
            sr = Nothing
            Me.loadingArtList = False
            Me.successfullySaved = False
            Me.fgSaisie.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try

        ' Same refresh rule as in FillExistingInvent, but on the first data row.
        If Me.fgSaisie.Row = 1 Then
            RefreshArtInfo()
        Else
            Me.fgSaisie.Row = 1
        End If

        Me.Cursor = Cursors.Default
        DisplayAllErrors()
    End Sub

    Private Sub SaveFile()
        ' Passes the grid with the idArt and qte column indexes and Rows.Count - 2, the number of
        ' data rows, to ExportToPHL.
        slCommun.Utils.ExportToPHL(Me.fgSaisie, coldef.idArt - 1, Me.fgSaisie.Rows.Count - 2, coldef.idArt, coldef.qte, Nothing, -1, False, False)
    End Sub

    ''' <summary>
    ''' Adds the counted quantities per article and writes one InventUpdateStockInv per article: an
    ''' article on two rows with 3 and 2 is saved as 5. Only articles present in the grid are
    ''' written; rows removed by DeleteLine were already set to 0. Immediate mode then goes on to
    ''' update the stock.
    ''' </summary>
    Private Sub SaveData()
        Dim hash As New Hashtable

        Dim wait As New frmStatus
        wait.Show(My.Resources.SauvegardeDesDonnéesEnCours)
        Me.Cursor = Cursors.WaitCursor

        Dim i As Integer
        Dim idArt As Long
        Dim qte As Decimal

        For i = 1 To Me.fgSaisie.Rows.Count - 2
            idArt = CLng(Me.fgSaisie(i, coldef.idArt))
            qte = CDec(Me.fgSaisie(i, coldef.qte))

            If hash.Contains(idArt) Then
                ' Hashtable values are Objects, so this addition is late-bound on the stored
                ' Decimals.
                hash(idArt) += qte
            Else
                hash.Add(idArt, qte)
            End If
        Next

        Using pr As New cProcExec("InventUpdateStockInv")
            pr.AddParam("idArt", 0L)
            pr.AddParam("idMag", idMag)
            pr.AddParam("stoInv", 0D)

            For Each id As Long In hash.Keys
                pr.ChangeParamValue("idArt", id)
                pr.ChangeParamValue("stoInv", CDec(hash(id)))
                pr.Exec()
            Next
        End Using

        hash.Clear()
        hash = Nothing

        wait.Hide()
        Me.Cursor = Cursors.Default
        successfullySaved = True

        If Me.inventInstantane Then
            UpdateStockImmediat()
        End If
    End Sub

    ''' <summary>
    ''' Runs inside one transaction: it creates an inventory log, then for each row forces the stock
    ''' by the gap between theoretical and counted quantity and adds one CSV line, then logs the
    ''' totals and commits. For theoretical 10, counted 7 and pam 4, the gap is 3 and the value
    ''' total grows by 12. Any exception rolls back and is rethrown wrapped.
    ''' </summary>
    Private Sub UpdateStockImmediat()
        Dim idLog As Integer
        Dim sbCsv As New Text.StringBuilder
        ' Header of the mailed CSV; its columns follow the order of the AddElement calls below.
        sbCsv.AppendLine("id;Fournisseur;Modèle;Observation;qté inventoriée;qté théorique;écart qté;PA")

        Dim sp As New cStringSeparator(";")

        Try
            gTxMgr.StartTransaction()

            Using pr As New cProcExec("InventLogCreate")
                pr.AddParam("idMag", idMag)
                pr.AddParam("dateOp", Now)
                pr.AddParam("desc", "Inventaire instantané", 50, ParameterDirection.Input)
                pr.AddParam("id", 0, ParameterDirection.Output)
                pr.Exec()
                idLog = pr.IntParamValue("id")
            End Using

            Dim ecartTotal As Decimal = 0
            Dim paTotal As Decimal = 0

            Using pr As New cProcExec("InventForceStock")
                pr.AddParam("idMag", idMag)
                pr.AddParam("idArt", 0L)
                pr.AddParam("ecart", 0D)
                pr.AddParam("idLog", idLog)

                ' Each row is processed on its own; gaps are not combined per article the way
                ' SaveData combines quantities.
                For i As Integer = 1 To Me.fgSaisie.Rows.Count - 2
                    Dim ecartQte As Decimal = CDec(Me.fgSaisie(i, coldef.stockTheo)) - CDec(Me.fgSaisie(i, coldef.qte))
                    ecartTotal += ecartQte
                    paTotal += ecartQte * CDec(Me.fgSaisie(i, coldef.pam))

                    pr.ChangeParamValue("idArt", CLng(Me.fgSaisie(i, coldef.idArt)))
                    pr.ChangeParamValue("ecart", ecartQte)
                    pr.Exec()

                    sp.Clean()
                    sp.AddElement(Me.fgSaisie(i, coldef.idArt))
                    sp.AddElement(Me.fgSaisie(i, coldef.fournStr))
                    sp.AddElement(Me.fgSaisie(i, coldef.modStr))
                    sp.AddElement(Me.fgSaisie(i, coldef.obsMod))
                    sp.AddElement(Me.fgSaisie(i, coldef.qte))
                    sp.AddElement(Me.fgSaisie(i, coldef.stockTheo))
                    sp.AddElement(ecartQte)
                    sp.AddElement(Me.fgSaisie(i, coldef.pam))
                    sbCsv.AppendLine(sp.Build(False))
                Next
            End Using

            slCommun.Utils.LogOperation(idMag, String.Format("Inventaire instantané {0} références", Me.fgSaisie.Rows.Count - 2), paTotal, ecartTotal, TypeOperation.inventory, idLog, True, False)

            gTxMgr.CommitTransaction()

            If Not String.IsNullOrEmpty(gGlobalOptions.mailInventInstantane) Then
                ' A temporary name is reused with a .csv extension; the .tmp file is deleted and
                ' the CSV is deleted after sending, even if sending fails.
                Dim tmpFile As String = My.Computer.FileSystem.GetTempFileName()
                Dim csvFile As String = tmpFile.Replace(".tmp", ".csv")
                My.Computer.FileSystem.DeleteFile(tmpFile)
                My.Computer.FileSystem.WriteAllText(csvFile, sbCsv.ToString, False)

                Try
                    cMailSend.SendMail(gGlobalOptions.mailInventInstantane,
                        String.Format("Inventaire instantané {0}", slBase.defs.MyPoste.MagName),
                        String.Format("Inventaire instantané {0} références.{1}Ecart: {2}", Me.fgSaisie.Rows.Count - 2, vbCrLf, ecartTotal),
                        csvFile, "", False)
                Finally
                    My.Computer.FileSystem.DeleteFile(csvFile)
                End Try
            End If

            SyvozaMessage.Show(My.Resources.TxtLeStockAEteMisAJourAvecSucces, My.Resources.TitleMiseAJourDuStockApresInventaire, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            gTxMgr.RollbackTransaction()
            Throw New cTools.SyvozaException(My.Resources.ErrorErreurDeMiseAJourDuStock, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the stock comparison with the id of the filter that matches invType, or -1 for total
    ''' and partial inventories. Confirming it sets this form's DialogResult to OK, which closes the
    ''' dialog when it is shown modally.
    ''' </summary>
    Private Sub CompareStock()
        Dim idFilter As Integer = -1

        Select Case Me.invType
            Case TypeInventaire.fourn
                idFilter = Me.idFourn

            Case TypeInventaire.cat
                idFilter = Me.idCat

            Case TypeInventaire.model
                idFilter = Me.idMod

            Case TypeInventaire.crit
                idFilter = Me.idCrit
        End Select

        Using stFrm As New frmInventComp
            If stFrm.ShowDialog(Me.idMag, Me.invType, idFilter) = Windows.Forms.DialogResult.OK Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End Using
    End Sub

    ''' <summary>
    ''' During bulk loads each message is added as one line of errorList; otherwise it replaces the
    ''' error box text and beeps.
    ''' </summary>
    Private Sub DisplayError(ByVal errTxt As String)
        If Me.loadingArtList Then
            Me.errorList &= errTxt & vbCrLf
        Else
            Me.rtbError.Clear()
            Me.rtbError.SelectedText = errTxt
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Both bulk loaders set loadingArtList before calling this, which is what empties errorList
    ''' between imports.
    ''' </summary>
    Private Sub ClearError()
        If Me.loadingArtList Then
            Me.errorList = ""
        Else
            Me.rtbError.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Shows the errors gathered during a bulk load, all in one window, telling the user these
    ''' codes were not added.
    ''' </summary>
    Private Sub DisplayAllErrors()
        If Me.errorList.Length <> 0 Then
            Using mFrm As New frmExtendedMessage
                mFrm.Add(Me.errorList, frmExtendedMessage.MessageLevel.Error)
                mFrm.ShowDialog(My.Resources.TitleSaisieDeCodes, My.Resources.ErrorDesErreurSeSontProduitesDurantLaLectureDuFichier & vbCrLf & _
                    My.Resources.ErrorLesCodesNOntPasEteAjoutes)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Temporarily reshapes the grid for printing: the description and stock columns are shown, a
    ''' second fixed header row is inserted with a merged description caption, and the quantity
    ''' column is moved next to the theoretical stock. The title adds the store, preparation date
    ''' and filter. After printing every change is undone, and printing stays True so RefreshArtInfo
    ''' does not run meanwhile. forcePreview comes from the Shift key.
    ''' </summary>
    Private Sub PrintGrid(ByVal forcePreview As Boolean)
        Me.printing = True
        Me.fgSaisie.BeginUpdate()

        'On affiche la désignation et le stock
        Me.fgSaisie.Cols(coldef.catStr).Visible = True
        Me.fgSaisie.Cols(coldef.coulStr).Visible = True
        Me.fgSaisie.Cols(coldef.fournStr).Visible = True
        Me.fgSaisie.Cols(coldef.modStr).Visible = True
        Me.fgSaisie.Cols(coldef.sCatStr).Visible = True
        Me.fgSaisie.Cols(coldef.stockTheo).Visible = True
        Me.fgSaisie.Cols(coldef.tailStr).Visible = True

        If slCommun.defs.gGlobalOptions.UseLongueur Then
            Me.fgSaisie.Cols(coldef.longStr).Visible = True
        End If

        Me.fgSaisie.HighLight = HighLightEnum.Never
        Me.fgSaisie.Cols(coldef.qte).Caption = My.Resources.ButtonInvent

        'On met la ligne d'entête
        Me.fgSaisie.Rows.Insert(0)
        ' The inserted row 0 becomes the top header and the former header moves to row 1; both
        ' stay fixed.
        Me.fgSaisie.Rows.Fixed = 2

        With Me.fgSaisie.Rows(0)
            .AllowMerging = True
            .TextAlign = TextAlignEnum.CenterCenter
            .Style.Font = New Font(.Style.Font, FontStyle.Bold)
        End With

        Dim rng As CellRange

        ' One range from fournStr to longStr carries the description caption in the new top row.
        rng = Me.fgSaisie.GetCellRange(0, coldef.fournStr, 0, coldef.longStr)
        rng.Data = My.Resources.TxtDesignation
        Me.fgSaisie(0, coldef.stockTheo) = My.Resources.ButtonStock
        Me.fgSaisie(0, coldef.qte) = My.Resources.ButtonStock
        ' Moving qte to index stockTheo shifts the columns between them left by one, so
        ' stockTheo's index now holds the quantity column; the restore below moves that index back
        ' to qte.
        Me.fgSaisie.Cols(coldef.qte).Move(coldef.stockTheo)
        Me.fgSaisie.AutoSizeCols()

        Dim titre As String = My.Resources.TitleInventaire & " " & Me.lblMagT.Text & vbTab & _
            String.Format(My.Resources.TxtFormatStockAu0, Me.dtPrep.ToShortDateString) & vbCrLf

        Select Case Me.invType
            Case TypeInventaire.fourn
                titre &= String.Format(My.Resources.TxtFormatFournisseur0, Me.lblFiltreT.Text) & vbCrLf
            Case TypeInventaire.cat
                titre &= String.Format(My.Resources.TxtFormatCategorie0, Me.lblFiltreT.Text) & vbCrLf
            Case TypeInventaire.model
                titre &= String.Format(My.Resources.TxtFormatModele0, Me.lblFiltreT.Text) & vbCrLf
            Case TypeInventaire.crit
                titre &= String.Format(My.Resources.TxtFormatCritere0, Me.lblFiltreT.Text) & vbCrLf
        End Select

        Dim gPrt As New CGridPrinter
        gPrt.AddTitle(titre)
        gPrt.AddGrid(Me.fgSaisie)

        If forcePreview Then
            gPrt.LaunchPrintDoc(My.Resources.TitleInventaire, True, 1)
        Else
            gPrt.LaunchPrintDoc(My.Resources.TitleInventaire, MyPoste.DispPrintPrev, 1)
        End If

        gPrt = Nothing

        ' Restores the single header row, the column order, the quantity caption, highlighting and
        ' the hidden data columns as set in ShowDialog.
        Me.fgSaisie.Rows.Remove(0)
        Me.fgSaisie.Rows.Fixed = 1
        Me.fgSaisie.Cols(coldef.stockTheo).Move(coldef.qte)
        Me.fgSaisie.Cols(coldef.qte).Caption = My.Resources.ButtonQuantite
        Me.fgSaisie.HighLight = HighLightEnum.Always
        Dim i As Integer
        For i = coldef.idArt To coldef.lastCol - 1
            Me.fgSaisie.Cols(i).Visible = False
        Next

        Me.fgSaisie.EndUpdate()
        Me.fgSaisie.AutoSizeCols()
        Me.printing = False
    End Sub


#Region "Events"
    ''' <summary>
    ''' The code cell is editable only on the blank row and the quantity cell only on rows that have
    ''' a code; any other attempt beeps and is refused.
    ''' </summary>
    Private Sub fgSaisie_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgSaisie.StartEdit
        If Me.loadingArtList Then Exit Sub

        ClearError()

        If e.Col = coldef.codeB And Me.fgSaisie(e.Row, coldef.codeB) IsNot Nothing Then
            Beep()
            e.Cancel = True
        End If

        If e.Col = coldef.qte And Me.fgSaisie(e.Row, coldef.codeB) Is Nothing Then
            Beep()
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' An empty editor is rejected. A code is validated with CheckArtCode; on failure its text is
    ''' selected and the editor stays open so the next scan replaces it. Quantities get no check
    ''' here beyond the numeric key filter.
    ''' </summary>
    Private Sub fgSaisie_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgSaisie.ValidateEdit
        If Me.loadingArtList Then Exit Sub

        If Me.fgSaisie.Editor.Text.Length = 0 Then
            e.Cancel = True
            Exit Sub
        End If

        Try
            Select Case e.Col
                Case coldef.codeB
                    If Me.fgSaisie.Editor.Text.Length >= 1 Then
                        If Not CheckArtCode(Me.fgSaisie.Editor.Text) Then
                            CType(Me.fgSaisie.Editor, Windows.Forms.TextBox).SelectAll()
                            e.Cancel = True
                        End If
                    End If

                Case coldef.qte
            End Select
        Catch ex As Exception
            DisplayError(My.Resources.ErrorSaisieInvalide)
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs after ValidateEdit accepted a code, so AjoutLigne uses the prArt values that
    ''' CheckArtCode just loaded.
    ''' </summary>
    Private Sub fgSaisie_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgSaisie.AfterEdit
        If Me.loadingArtList Then Exit Sub
        Select Case e.Col
            Case coldef.codeB
                AjoutLigne(e.Row)
                ClearError()

            Case coldef.qte
                ModifQte(e.Row)
        End Select
    End Sub

    ''' <summary>
    ''' Applies to both editable columns: keys not accepted by IsGridCharNumeric are dropped.
    ''' </summary>
    Private Sub fgSaisie_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) Handles fgSaisie.KeyPressEdit
        If Not cTools.IsGridCharNumeric(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub fgSaisie_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgSaisie.RowColChange
        If Not Me.loadingArtList AndAlso Not Me.printing Then
            RefreshArtInfo()
        End If
    End Sub

    ''' <summary>
    ''' F2 deletes the current row, F3 imports a file, F8 saves then compares when the comparison
    ''' button is visible, and F5 prints with Shift forcing the preview. Escape cancels the dialog
    ''' only when no cell editor is open.
    ''' </summary>
    Private Sub frmInvent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F2
                DeleteLine(Me.fgSaisie.Row)
                e.Handled = True

            Case Keys.F3    'Charger Fichier
                LoadFile()
                e.Handled = True

            Case Keys.F8    'Comparaison inventaire
                If Me.btCompare.Visible Then
                    SaveData()
                    CompareStock()
                    e.Handled = True
                End If

            Case Keys.F5    'impression
                If Me.btPrint.Enabled Then
                    PrintGrid((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
                End If

                e.Handled = True

            Case Keys.Escape
                If Me.fgSaisie.Editor Is Nothing Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                End If
        End Select
    End Sub

    Private Sub btLoadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLoadFile.Click
        LoadFile()
    End Sub

    Private Sub btSaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSaveFile.Click
        SaveFile()
    End Sub

    ''' <summary>
    ''' Saves first so the comparison works on the counts just entered.
    ''' </summary>
    Private Sub btCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCompare.Click
        SaveData()
        CompareStock()
    End Sub

    ''' <summary>
    ''' Asks before closing only when data rows exist and are unsaved; answering No keeps the form
    ''' open.
    ''' </summary>
    Private Sub frmInvent_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Me.fgSaisie.Rows.Count > 2 And Not successfullySaved AndAlso _
            SyvozaMessage.Show(My.Resources.TxtVoulezVousAbandonnerLaSaisieSansSauvegarder, _
            My.Resources.TitleInventaire, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            e.Cancel = True
        End If
    End Sub

    Private Sub frmInvent_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Releases the GetArtInfo procedure built in InitArtProc.
        If Me.prArt IsNot Nothing Then
            Me.prArt.Dispose()
            Me.prArt = Nothing
        End If
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        PrintGrid((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        SaveData()
    End Sub

    Private Sub btDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteLine.Click
        DeleteLine(Me.fgSaisie.Row)
    End Sub
#End Region


    ''' <summary>
    ''' Persists the state of chkVarQtt, which drives SkipQtt, in the dialog options.
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        slBase.defs.gDialogOptMgr.SetOption(Me, Me.chkVarQtt)
    End Sub

    ''' <summary>
    ''' Restores chkVarQtt from the saved dialog options, passing True as the third argument.
    ''' </summary>
    Protected Overrides Sub LoadDialogOptions()
        slBase.defs.gDialogOptMgr.GetOption(Me, Me.chkVarQtt, True)
    End Sub
End Class
