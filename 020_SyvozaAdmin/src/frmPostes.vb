' Edits the workstations (postes) and the stores (magasins) that own the till postes, holding
' every change in the dvPoste and dvMag views until SaveData writes it. Each grid row mirrors one
' dvPoste row: a poste with a null idMag is a detail poste, and one with an idMag is a till of
' that store, named after it as "<store>_<n>". ShowDialog fills both datasets, checks the licence,
' seeds tills on first launch and only then shows the form. The form's buttons call add, delete
' and rename helpers that update the view and the grid together. SaveData then works inside one
' transaction: it mirrors poste changes as database users, writes deletions, stores and postes,
' and gives the postes of new stores their real store ids. Several helpers set dvPoste.RowFilter
' for a moment and reset it to empty, so no caller can count on a filter surviving a call.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports Syvoza.slSQL
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports C1.Win.C1FlexGrid
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools.cTools
Imports Syvoza.slSQL.def
Imports C1.Data

''' <summary>
''' Interface de gestion de la correspondance postes <-> magasin
''' </summary>
Partial Public Class frmPostes
    Inherits Syvoza.slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Column descriptors handed to the base grid through ColList; their order must match coldef,
    ''' because every fgResult.Item(row, coldef.x) call uses the enum value as the column index (id
    ''' 0, the untitled type image column 1, and so on up to closed 7).
    ''' </summary>
    Private myColList As New List(Of cGridColDesc) From {
           New cGridColDesc("id", cGridColDesc.gridColType.idrec, 1),
           New cGridColDesc("  ", GetType(Object)),
           New cGridColDesc(My.Resources.ButtonNom, cGridColDesc.gridColType.text),
           New cGridColDesc("idMag", cGridColDesc.gridColType.idrec, 1),
           New cGridColDesc(My.Resources.ButtonMagasin, cGridColDesc.gridColType.text),
           New cGridColDesc(My.Resources.ButtonUtilise, cGridColDesc.gridColType.checkBox, 4),
           New cGridColDesc(My.Resources.ButtonDistant, cGridColDesc.gridColType.checkBox, 4),
           New cGridColDesc("Fermé", cGridColDesc.gridColType.checkBox)
    }

    ''' <summary>
    ''' Différents champs de la requête
    ''' </summary>
    Public Enum coldef
        ''' <summary>
        ''' Values double as grid column indexes, in the same order as myColList; lastCol has value
        ''' 8, one past the last real column.
        ''' </summary>
        id

        ''' <summary>
        ''' rank 0: detail, 1: caisse
        ''' </summary>
        [type]
        nom
        idMag
        nomMag
        utilisé
        distant
        closed
        lastCol
    End Enum

    ''' <summary>
    ''' Detail is 0 and Caisse is 1; the value is stored in the type cell and is also the key into
    ''' imageMapTypePoste.
    ''' </summary>
    Private Enum TypePosteEnum
        Detail
        Caisse
    End Enum

    ''' <summary>
    ''' Maps each TypePosteEnum value to its icon; it becomes the ImageMap of the type column in
    ''' PostInitializeDialog and is emptied in CloseForm.
    ''' </summary>
    Private imageMapTypePoste As New Hashtable
    ''' <summary>
    ''' While True, AddCaisse and AddDetailRow add only the dvPoste row and no grid row; it is set
    ''' around bulk creation and reset to False afterwards.
    ''' </summary>
    Private skipAddPoste As Boolean = False
    ''' <summary>
    ''' Old description to new description for renamed postes whose id is above 0; for each pair
    ''' SaveData drops the old database user and creates the new one.
    ''' </summary>
    Private renameList As New Hashtable
    Private tr As CBaseTrace = CBaseTrace.GetTracePtr
    ''' <summary>
    ''' Filled by AddMag and the demo seeding, re-keyed by RenamePoste, and cleared per store by
    ''' DeleteMag or by SaveData once CreateMagStocks has run for that store.
    ''' </summary>
    Private lstAddedMag As New Hashtable ' {nom, idMagRef}

    ''' <summary>
    ''' Store count taken at the end of CheckFirstLaunch; AddMag uses it, not the live count, to
    ''' choose the reference store for every store added in the session.
    ''' </summary>
    Private initialMagCount As Integer = 0
    ''' <summary>
    ''' Id of the single store when exactly one existed at load; otherwise it stays 0.
    ''' </summary>
    Private refMagId As Integer = 0

    ''' <summary>
    ''' Constructeur standard
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Inscrivez toute initialisation à l'intérieur de InitializeComponent().
        fgAllowEdit = True

        hasTotalRow = False
        ColList = myColList
        selectionCol = -1
        fgAllowSorting = AllowSortingEnum.None
        firstSortCol = coldef.nom
        lastSortCol = coldef.nom 'pas de tri

        handleRowColChange = False
        allowGridExport = False

        'enlève le menu
        stBarMenu.Visible = False
        RibbonProgressBar1.Visible = False

        SetStatusInfo("")

        HelpIndex = HelpPage.GestionPostes
    End Sub

    ''' <summary>
    ''' Hides the base ShowDialog so that loading, the licence check and first-launch seeding all
    ''' happen before the form appears.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        SetIcon(My.Resources.Postes_16)
        ' dvMag.Find is keyed on this sort, so the id lookups in AddPosteRow, DeleteMag and
        ' RenamePoste depend on it.
        dvMag.Sort = "id" 'établit un ordre par défaut
        DSMag.Fill()

        ' More stores than allowed tills is refused outright: with MaxCaisse 3 and 4 stores the
        ' call returns Abort and the form is never shown.
        If dvMag.Count > licenseMgr.MaxCaisse Then
            slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLaLicenceQueVousAvezVousPermetDAvoirAuMaximum0Postes, licenseMgr.MaxCaisse), My.Resources.TxtVousNePouvezPasProcederALInitialisation, My.Resources.TxtContactezSyvozaPourObtenirUneExtensionDeLicence, My.Resources.TitleSyvozaAdministration)
            ShowDialog = DialogResult.Abort
        Else
            ' Sorting by description lets dvPoste.Find locate postes by name in RenamePoste,
            ' DeleteCaisse and DeleteDetail.
            dvPoste.Sort = "description"
            DSPoste.Fill()
            ' Runs after both fills, because it reads both views and may save at once.
            CheckFirstLaunch()

            ' Si le nombre de magasins est égal à 0 alors c'est l'initialisation 
            ' de la base on cree un poste si le nombre de poste démo au maximum (ie
            ' on est en version démo)
            If licenseMgr.IsDemo AndAlso dvMag.Count = 0 Then
                ' A demo database with no store gets one store with its till and one detail poste;
                ' the flag keeps AddPosteRow out, and FillGrid adds a row for each dvPoste entry,
                ' these included.
                skipAddPoste = True
                ' Registered before AddMagRow so that SaveData runs CreateMagStocks for the new
                ' store with reference 0; AddMagRow also creates the till DEMO_CAISSE_1 through
                ' AddCaisse.
                lstAddedMag.Add("DEMO_CAISSE", 0)
                AddMagRow("DEMO_CAISSE")
                AddDetailRow("DEMO_DETAIL")
                skipAddPoste = False
            End If
            ShowDialog = MyBase.ShowDialog()
        End If

    End Function

    ''' <summary>
    ''' Hides printing and sets the type column to show only the centred icon chosen by the cell's
    ''' TypePosteEnum value.
    ''' </summary>
    Protected Overrides Sub PostInitializeDialog()
        btPrint.Visible = False
        imageMapTypePoste.Add(TypePosteEnum.Detail, My.Resources.Detail_16)
        imageMapTypePoste.Add(TypePosteEnum.Caisse, My.Resources.Caisse_16)

        fgResult.Cols(coldef.type).ImageMap = imageMapTypePoste
        fgResult.Cols(coldef.type).ImageAndText = False
        fgResult.Cols(coldef.type).ImageAlign = ImageAlignEnum.CenterCenter

    End Sub

    Protected Overrides Sub CloseForm()
        imageMapTypePoste.Clear()
        imageMapTypePoste = Nothing
        MyBase.CloseForm()
    End Sub

    ''' <summary>
    ''' Adds one grid row per dvPoste row in the view's sort order, reporting progress as a fraction
    ''' (4 postes give 0, 0.25, 0.5, 0.75), and returns how many postes were added.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        '1- Poste
        For i As Integer = 0 To dvPoste.Count - 1
            StepProgressBar(i / dvPoste.Count)
            AddPosteRow(dvPoste(i))
        Next
        Return dvPoste.Count
    End Function

    ''' <summary>
    ''' Brings the button states in line with the selection after a reload: with no data rows
    ''' ChangeRowPosition disables them; if the selection is elsewhere, selecting the first data row
    ''' lets the row-change event update them; if it is already there, no event fires, so the method
    ''' is called directly.
    ''' </summary>
    Protected Overrides Function PostProcessSearch() As Boolean
        If dataRows = 0 Then
            'on a eu un problème.  Les infos relatives à la ligne sélectionnée ne sont pas à jour
            ChangeRowPosition()
        ElseIf fgResult.RowSel <> firstDataRow Then
            fgResult.Select(firstDataRow, 0) 'doit déclencher un rowcolchange sur la 1ère ligne.
        Else
            ChangeRowPosition() 'ici il ne s'est rien passé
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies one dvPoste row into a new grid row and returns its index. A null idMag marks a
    ''' detail poste and leaves nomMag empty, which is how ChangeRowPosition and ValidateEdit tell
    ''' the two kinds apart.
    ''' </summary>
    Private Function AddPosteRow(ByVal row As C1.Data.C1DataRow) As Integer
        Dim r As Row

        r = fgResult.Rows.Add()
        r.Item(coldef.id) = row.Item("id")
        r.Item(coldef.idMag) = row.Item("idMag")

        If row.Item("idMag") Is System.DBNull.Value Then
            r.Item(coldef.type) = TypePosteEnum.Detail
            r.Item(coldef.nomMag) = ""
        Else
            r.Item(coldef.type) = TypePosteEnum.Caisse
            'pas de relation -> opération manuelle
            Dim idxMag As Integer = dvMag.Find(CInt(row.Item("idMag")))
            r.Item(coldef.nomMag) = dvMag(idxMag).Item("raison_sociale")
        End If

        r.Item(coldef.nom) = row.Item("description")
        r.Item(coldef.utilisé) = row.Item("assigned")
        r.Item(coldef.distant) = row.Item("distant")
        r.Item(coldef.closed) = row.Item("isClosed")

        ' Column widths are recomputed after every added row.
        fgResult.AutoSizeCols()
        Return r.Index

    End Function

    ''' <summary>
    ''' Removes the first grid row whose id matches, skipping the header row; an id absent from the
    ''' grid removes nothing.
    ''' </summary>
    Private Sub DeletePosteRow(ByVal idPoste As Integer)
        Dim i As Integer
        For i = 1 To fgResult.Rows.Count - 1
            If CInt(fgResult.Item(i, coldef.id)) = idPoste Then
                fgResult.RemoveItem(i)
                Exit For
            End If
        Next
        fgResult.AutoSizeCols()
    End Sub

    ''' <summary>
    ''' A detail row (empty nomMag) allows only detail deletion and renaming. A till row allows
    ''' deleting the till or the store, and allows adding a till or editing the store only while the
    ''' store is not closed. With no data rows all of these buttons are off.
    ''' </summary>
    Protected Overrides Sub ChangeRowPosition()

        If dataRows = 0 Then
            btDelCaisse.Enabled = False
            btAddCaisse.Enabled = False
            btDeleteMag.Enabled = False
            btEditMag.Enabled = False
            btDelDetail.Enabled = False
            btRename1.Enabled = False
        Else
            If CStr(fgResult.Item(fgResult.Row, coldef.nomMag)) = "" Then
                'Cas d'un poste détail 
                btDelCaisse.Enabled = False
                btAddCaisse.Enabled = False
                btEditMag.Enabled = False
                btDeleteMag.Enabled = False
                btDelDetail.Enabled = True
            Else

                If CBool(fgResult.Item(fgResult.Row, coldef.closed)) Then
                    btAddCaisse.Enabled = False
                    btEditMag.Enabled = False
                Else
                    btAddCaisse.Enabled = True
                    btEditMag.Enabled = True
                End If

                btDelCaisse.Enabled = True
                btDeleteMag.Enabled = True
                btDelDetail.Enabled = False

            End If

            btRename1.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Refuses edits of the distant column on till rows, so only detail postes can change it, while
    ''' AddCaisse creates every till as distant; all other cells are accepted.
    ''' </summary>
    Protected Overrides Function ValidateEdit(ByVal r As Integer, ByVal c As Integer, ByVal cbState As C1.Win.C1FlexGrid.CheckEnum) As Boolean

        If c = coldef.distant AndAlso CStr(fgResult.Item(r, coldef.nomMag)) <> "" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' When no till exists yet, creates one till per store and saves at once. The licence checks
    ''' inside AddCaisse pass because ShowDialog already held the store count to at most MaxCaisse:
    ''' with MaxCaisse 3 and 3 stores, the counts seen are 0, 1 and 2.
    ''' </summary>
    Private Sub CheckFirstLaunch()

        dvPoste.RowFilter = "not idMag is NULL"

        If dvPoste.Count = 0 Then
            'il n'y a aucun poste caisse pré-existant
            skipAddPoste = True
            If dvMag.Count <> 0 Then
                For i As Integer = 0 To dvMag.Count - 1
                    AddCaisse(CInt(dvMag(i).Item("id")), CStr(dvMag(i).Item("raison_sociale")))
                Next
                ' The new postes have no grid rows; cutting the grid back to its header also keeps
                ' SaveData's last loop from copying any grid values onto dvPoste.
                fgResult.Rows.Count = 1
                SaveData()
            End If
            skipAddPoste = False
        End If

        ' Recorded after the first-launch work, so AddMag's choice of reference store sees the
        ' stores as loaded.
        initialMagCount = dvMag.Count
        If initialMagCount = 1 Then
            refMagId = CInt(dvMag(0).Item("id")) 'premier magasin
        End If

        dvPoste.RowFilter = ""

    End Sub

    ''' <summary>
    ''' Drops and recreates the database user of every poste in dvPoste, with a progress bar and
    ''' DoEvents keeping the window responsive; it is reached only through Ctrl+Shift+F12. A failed
    ''' creation shows a message and moves on, while an exception stops the loop and names the poste
    ''' at the current index.
    ''' </summary>
    Private Sub CreateAll()
        Dim i As Integer

        Try
            Cursor.Current = Cursors.WaitCursor
            RibbonProgressBar1.Visible = True
            RibbonProgressBar1.Maximum = dvPoste.Count

            For i = 0 To dvPoste.Count - 1
                RibbonProgressBar1.Value = i + 1
                Application.DoEvents()

                tr.TraceMsg("Ajout de l'utilisateur " & CStr(dvPoste(i)("description")), TraceLevel.Verbose)

                ' Deletion comes first, whatever its result, so AddDBUser starts from no existing
                ' user.
                DeleteDBUser(CStr(dvPoste(i)("description")))
                If AddDBUser(CStr(dvPoste(i)("description"))) <> def.SQLRetCodeEnum.Success Then
                    slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatErreurLorsDeLaCreationDeLUtilisateur0, CStr(dvPoste(i)("description"))), My.Resources.TitleGestionDesPostes)
                End If
            Next

            Beep()
            Cursor.Current = Cursors.Default

        Catch ex As System.Exception

            slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatProblemeLorsDeLaCreationDeLUtilisateur0, CStr(dvPoste(i)("description"))), ex.Message, My.Resources.TitleGestionDesPostes)

        Finally
            Cursor.Current = Cursors.Default
            RibbonProgressBar1.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows a message and returns False when one more poste of the given kind would pass the
    ''' licence. Tills count only non-closed postes with a store; details count postes without one.
    ''' For example, MaxDetail 2 with 2 detail postes refuses a third. The method always clears
    ''' dvPoste.RowFilter, so callers must set their own filter after calling it.
    ''' </summary>
    Private Function CheckLicense(ByVal [type] As TypePosteEnum) As Boolean
        If [type] = TypePosteEnum.Caisse Then
            dvPoste.RowFilter = "not idMag is NULL and isClosed = False"
            If dvPoste.Count >= licenseMgr.MaxCaisse Then
                slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLaLicenceQueVousAvezVousPermetDAvoirAuMaximum0Poste, licenseMgr.MaxCaisse), My.Resources.TxtContactezSyvozaPourObtenirUneExtensionDeLicence, My.Resources.TitleGestionDesPostes)
                CheckLicense = False
            Else
                CheckLicense = True
            End If
        Else
            dvPoste.RowFilter = "idMag is NULL"
            If dvPoste.Count >= licenseMgr.MaxDetail Then
                slTools.SyvozaMessage.Show(String.Format(My.Resources.TxtFormatLaLicenceQueVousAvezVousPermetDAvoirAuMaximum0PosteDetail, licenseMgr.MaxDetail), My.Resources.TxtContactezSyvozaPourObtenirUneExtensionDeLicence, My.Resources.TitleGestionDesPostes)
                CheckLicense = False
            Else
                CheckLicense = True
            End If
        End If
        dvPoste.RowFilter = ""

    End Function

    Private Sub RenamePoste()
        Dim newName As String = Nothing
        Dim oldName As String
        Dim frmsetup As New slTools.frmEnterName
        Dim idx As Integer
        Dim col As Integer
        Dim i As Integer
        Dim newDescription As String
        Dim curDescription As String

        ' A till row renames its store, held in the nomMag column, and every poste of that store;
        ' a detail row renames only its own name.
        If CInt(fgResult.Item(fgResult.Row, coldef.type)) = TypePosteEnum.Caisse Then
            col = coldef.nomMag
        Else
            col = coldef.nom
        End If
        oldName = CStr(fgResult.Item(fgResult.Row, col))

        ' Same 29 that AddMag and AddDetail pass to GetInput.
        frmsetup.MaxSize = 29

        If frmsetup.ShowDialog(My.Resources.TitleNouveauNom) = DialogResult.OK Then
            newName = frmsetup.Result
        End If
        frmsetup.Dispose() : frmsetup = Nothing

        ' A cancelled dialog leaves newName Nothing; unchanged names and names flagged by
        ' cAdminTools.IsSystemName are ignored without a message.
        If newName <> Nothing AndAlso newName <> oldName AndAlso Not cAdminTools.IsSystemName(newName) Then
            'verify we don't already have the same name
            For i = 1 To fgResult.Rows.Count - 1
                If CStr(fgResult.Item(i, col)) = newName Then
                    slTools.SyvozaMessage.Show(My.Resources.ErrorCeNomExisteDeja, My.Resources.TitleNouveauNom)
                    Exit Sub
                End If
            Next

            If CInt(fgResult.Item(fgResult.Row, coldef.type)) = TypePosteEnum.Caisse Then
                ' dvMag.Find relies on the id sort set in ShowDialog.
                idx = dvMag.Find(fgResult.Item(fgResult.Row, coldef.idMag))
                dvMag(idx).Item("raison_sociale") = newName
                dvMag(idx).EndEdit()
                ' SaveData finds new stores in lstAddedMag by name, so the pending entry has to
                ' follow the rename.
                If lstAddedMag.Contains(oldName) Then
                    lstAddedMag.Add(newName, lstAddedMag(oldName))
                    lstAddedMag.Remove(oldName)
                End If

                ' Each poste of the store keeps its suffix after the underscore: renaming store
                ' Paris to Lyon turns Paris_2 into Lyon_2, which keeps the prefix that SaveData
                ' cuts off to find the store.
                For i = 1 To fgResult.Rows.Count - 1
                    If CStr(fgResult.Item(i, coldef.nomMag)) = oldName Then
                        curDescription = CStr(fgResult.Item(i, coldef.nom))
                        newDescription = newName & "_" & SubstringAfter(curDescription, "_")
                        ' dvPoste.Find works on the description sort; the grid cell is updated
                        ' too, so later lookups by grid text stay in step.
                        idx = dvPoste.Find(curDescription)
                        dvPoste(idx).Item("description") = newDescription
                        dvPoste(idx).EndEdit()
                        fgResult.Item(i, coldef.nom) = newDescription
                        fgResult.Item(i, coldef.nomMag) = newName
                        'à  renommer après un update
                        If CInt(fgResult.Item(i, coldef.id)) > 0 Then
                            renameList.Add(curDescription, newDescription)
                        End If
                    End If
                Next
            Else
                idx = dvPoste.Find(oldName)
                dvPoste(idx).Item("description") = newName
                dvPoste(idx).EndEdit()
                fgResult.Item(fgResult.Row, coldef.nom) = newName
                'à  renommer après un update
                If CInt(fgResult.Item(fgResult.Row, coldef.id)) > 0 Then
                    renameList.Add(oldName, newName)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' On Azure the user name gets the last four characters of the database name as a prefix before
    ''' the password is built from it, so database ShopData1234 and poste Paris_1 give the user
    ''' 1234Paris_1. Elsewhere the name is kept as is, and the database is passed to the server
    ''' manager.
    ''' </summary>
    Private Function AddDBUser(ByVal userName As String) As def.SQLRetCodeEnum
        If gDBConfigMgr.AzureDB Then
            userName = gDBConfigMgr.database.Substring(gDBConfigMgr.database.Length - 4) & userName
            AddDBUser = azureServerMgr.AddDBUser(userName, TransactionMgr.BuildPassword(userName, gDBConfigMgr.AzureDB), def.userTypeEnum.Simple)
        Else
            AddDBUser = serverMgr.AddDBUser(userName, TransactionMgr.BuildPassword(userName, gDBConfigMgr.AzureDB), gDBConfigMgr.database, def.userTypeEnum.Simple)
        End If
    End Function

    ''' <summary>
    ''' Applies the same Azure prefix as AddDBUser; both must change together for a deletion to
    ''' reach the user that was created.
    ''' </summary>
    Private Function DeleteDBUser(ByVal userName As String) As def.SQLRetCodeEnum
        If gDBConfigMgr.AzureDB Then
            userName = gDBConfigMgr.database.Substring(gDBConfigMgr.database.Length - 4) & userName
            DeleteDBUser = azureServerMgr.DeleteDBUser(userName)
        Else
            DeleteDBUser = serverMgr.DeleteDBUser(gDBConfigMgr.database, userName)
        End If

    End Function

    ''' <summary>
    ''' Adds a new store with its first till after a licence check and a name prompt, and records in
    ''' lstAddedMag the store its setup is copied from.
    ''' </summary>
    Private Sub AddMag()
        Dim nouveauNom As String
        Dim result As Boolean

        If CheckLicense(TypePosteEnum.Caisse) = False Then
            Exit Sub
        End If

        nouveauNom = GetInput(My.Resources.TitleNouveauMagasin, 29)

        If nouveauNom <> Nothing AndAlso Not cAdminTools.IsSystemName(nouveauNom) Then
            Try
                'vérifie si dans la liste dvMag, il y un seul magasin,
                'si oui la mémoriser comme cible de copie, sinon l'utilisateur doit choisir un magasin
                'en mode idMag.  - on stocke la réf dans lstAddedMag

                Select Case initialMagCount
                    Case 0
                        lstAddedMag.Add(nouveauNom, 0)
                    Case 1
                        lstAddedMag.Add(nouveauNom, refMagId)
                    Case Is > 1
                        slTools.SyvozaMessage.Show(My.Resources.TxtVousDevezSelectionnerUnMagasinDeReferencePourInitialiser, My.Resources.TitleNouveauMagasin)
                        Dim title As String = Nothing
                        Dim selectedMagId As Integer = Nothing

                        result = gMagSelector.SelectOneElem(title, selectedMagId)
                        If Not result Then
                            Exit Sub
                        Else
                            lstAddedMag.Add(nouveauNom, selectedMagId)
                        End If

                End Select

                ' Runs after the lstAddedMag entry exists; any exception from here, or from
                ' Hashtable.Add when the name is already pending, goes to the Catch.
                AddMagRow(nouveauNom)

            Catch ex As Exception
                'a priori c'est parce qu'on a déjà créé un magasin de ce côté
                slTools.SyvozaMessage.Show(My.Resources.ErrorCeNomDeMagasinNePeutEtreAjouteVerifiezQueVousNAvezPas, My.Resources.TitleNouveauMagasin, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Stop)
                lstAddedMag.Remove(nouveauNom)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Adds a normal store to dvMag along with its first till; the id read after EndEdit is the one
    ''' SaveData later replaces, after DSMag.Update, for every poste whose idMag is below 0.
    ''' </summary>
    Private Sub AddMagRow(ByVal nomMag As String)
        Dim row As C1.Data.C1DataRow
        Dim id As Integer

        row = dvMag.AddNew()
        row.Item("raison_sociale") = nomMag
        row.Item("type") = DestType.MagasinNormal
        row.EndEdit()
        id = CInt(row.Item("id"))
        AddCaisse(id, nomMag)
    End Sub

    ''' <summary>
    ''' Only stores not yet saved (id below 0) can be removed. The store row, its pending
    ''' lstAddedMag entry and every poste with that idMag leave dvMag, dvPoste and the grid; a saved
    ''' store is refused with a message.
    ''' </summary>
    Private Sub DeleteMag(ByVal row As Integer)
        'on ne peut accepter d'effacer un magasin qui existe déjà en base
        Dim idMag As Integer
        idMag = CInt(fgResult.Item(row, coldef.idMag))

        If idMag < 0 Then
            Dim idx As Integer = dvMag.Find(idMag)
            dvMag.Delete(idx)
            Dim key As String = CStr(fgResult.Item(row, coldef.nomMag))
            lstAddedMag.Remove(key)
            dvPoste.RowFilter = "idMag=" & CStr(idMag)
            ' Each Delete takes the row out of the filtered view, so index 0 always holds the next
            ' poste and the loop ends when the view is empty.
            While dvPoste.Count <> 0
                DeletePosteRow(CInt(dvPoste(0).Item("id")))
                dvPoste.Delete(0)
            End While
            dvPoste.RowFilter = ""

        Else
            slTools.SyvozaMessage.Show(My.Resources.ErrorCeMagasinADejaEteValideVousNePouvezProcederASonEffacement, My.Resources.TitleGestionDesPostes)
        End If

    End Sub

    ''' <summary>
    ''' Adds a till named &lt;store&gt;_&lt;n&gt; to the store idMag and returns False when the
    ''' licence refuses it. CheckLicense must run before the store filter is set, because it clears
    ''' the filter.
    ''' </summary>
    Private Function AddCaisse(ByVal idMag As Integer, ByVal nomMag As String) As Boolean

        Dim options As Integer = 0
        Dim newname As String
        Dim row As C1.Data.C1DataRow

        If CheckLicense(TypePosteEnum.Caisse) = False Then
            Return False
        End If

        dvPoste.RowFilter = "idMag=" & CStr(idMag)

        ' A new till copies options from the store's first poste, or uses 0 when the store has
        ' none.
        If dvPoste.Count <> 0 Then options = CInt(dvPoste(0).Item("options"))

        ' n starts one past the store's poste count and grows until no poste of the store has that
        ' name, rescanning from the start each time: with Paris_1 and Paris_3, n starts at 3,
        ' Paris_3 is taken, so Paris_4 is used.
        Dim n As Integer = dvPoste.Count + 1
        newname = nomMag & "_" & CStr(n)
        Dim k As Integer = 0
        While k < dvPoste.Count
            If CStr(dvPoste(k).Item("description")) = newname Then
                n += 1
                newname = nomMag & "_" & CStr(n)
                k = 0
            Else
                k += 1
            End If
        End While
        row = dvPoste.AddNew
        row.Item("description") = newname
        ' New tills start unassigned and distant.
        row.Item("assigned") = False
        row.Item("distant") = True
        row.Item("options") = options
        row.Item("idMag") = idMag

        row.EndEdit()

        If Not skipAddPoste Then
            AddPosteRow(row)
        End If
        dvPoste.RowFilter = ""
        Return True
    End Function

    ''' <summary>
    ''' Removes a till by name from the store idMag, but refuses when it is the store's last poste,
    ''' so a store keeps at least one till. The grid row goes first, while its id can still be read.
    ''' </summary>
    Private Function DeleteCaisse(ByVal idMag As Integer, ByVal nomPoste As String) As Boolean
        Dim idx As Integer

        dvPoste.RowFilter = "idMag=" & CStr(idMag)
        If dvPoste.Count <= 1 Then
            slTools.SyvozaMessage.Show(My.Resources.TxtIlYAUnSeulPosteDansCeMagasinEffacezLeMagasin, My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            DeleteCaisse = False
        Else
            ' Find searches the filtered, description-sorted view, and the index it returns is
            ' used on that same view.
            idx = dvPoste.Find(nomPoste)
            DeletePosteRow(CInt(dvPoste(idx).Item("id")))
            dvPoste.Delete(idx)
            DeleteCaisse = True
        End If

        dvPoste.RowFilter = ""

    End Function

    Private Sub AddDetail()
        Dim nouveauNom As String

        ' The licence is checked before the prompt, so no name is asked for when no detail poste
        ' is allowed.
        If CheckLicense(TypePosteEnum.Detail) = False Then
            Exit Sub
        End If

        nouveauNom = GetInput(My.Resources.TitleNouveauPosteDetail, 29)
        If nouveauNom <> Nothing AndAlso Not cAdminTools.IsSystemName(nouveauNom) Then
            AddDetailRow(nouveauNom)
        End If
    End Sub

    ''' <summary>
    ''' Adds a detail poste with no store, not distant and not assigned; if filling or committing
    ''' the row throws, a message is shown and the pending row is deleted.
    ''' </summary>
    Private Sub AddDetailRow(ByVal posteName As String)
        Dim row As C1.Data.C1DataRow

        row = dvPoste.AddNew

        Try

            row.Item("description") = posteName
            row.Item("assigned") = False
            row.Item("distant") = False
            row.Item("options") = 54
            row.Item("idMag") = DBNull.Value
            row.EndEdit()

            If Not skipAddPoste Then
                AddPosteRow(row)
            End If

        Catch ex As Exception
            slTools.SyvozaMessage.Show(My.Resources.ErrorCeNomDePosteNePeutEtreAjouteVerifiezQueVousNAvezPas, My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Stop)
            row.Delete()
        End Try

    End Sub

    ''' <summary>
    ''' Removes the poste from dvPoste by name, then from the grid by id; no licence or count rule
    ''' applies to detail postes.
    ''' </summary>
    Private Sub DeleteDetail(ByVal idPoste As Integer, ByVal nomPoste As String)
        Dim i As Integer
        i = dvPoste.Find(nomPoste)
        dvPoste.Delete(i)
        DeletePosteRow(idPoste)
    End Sub

    ''' <summary>
    ''' Opens the store editor for a till row. A store not yet saved (idMag below 0) must be
    ''' validated first, and detail rows do nothing.
    ''' </summary>
    Private Sub ZoomPoste(ByVal row As Integer)

        If CInt(fgResult.Item(row, coldef.type)) = TypePosteEnum.Caisse Then
            'caisse
            If CInt(fgResult.Item(row, coldef.idMag)) < 0 Then
                slTools.SyvozaMessage.Show(My.Resources.TxtValidezLAjoutDesMagasinsAvantDeModifierLesInformations, My.Resources.TitleGestionDesPostes)
                Exit Sub
            End If

            Using oMag As New frmMag
                oMag.ShowDialog(CInt(fgResult.Item(row, coldef.idMag)))
            End Using
        End If

    End Sub
'on remplace les données de la base par les données de la grille
    Private Sub SaveData()
        ' Writes every pending change inside one gTxMgr transaction, in this order: database users
        ' for deleted, added and renamed postes; deleted postes; stores, with postes moved to
        ' their new store ids; the remaining postes; then InitMagView. Any exception rolls back.
        Dim i As Integer
        Dim j As Integer
        Dim lastCount As Integer

        ' frmWait shows the text of each step as it runs.
        Dim frmWait As New slTools.frmStatus
        frmWait.DisplayImage = slTools.frmStatus.StatusImageEnum.sInfo

        tr.TraceFunctionEntry(False)

        Try
            gTxMgr.StartTransaction()
            frmWait.Show(My.Resources.TxtMiseEnPlaceDesUtilisateurs)

            'ajoute des utilisateurs au serveur SQL
            '** attention on a le même utilisateur plusieurs fois, il faut faire attention à ne pas tout effacer
            'doit avoir laissé le dataset comme il était avant l'exécution

            '1- on efface tous les utilisateurs
            dvPoste.RowStateFilter = C1.Data.DataViewRowStateEnum.Deleted
            ' Deleted rows stay readable through this RowStateFilter, so their descriptions name
            ' the users to drop; a failure shows a message and the loop goes on.
            For i = 0 To dvPoste.Count - 1
                frmWait.Show("Effacement de l'utilisateur " & CStr(dvPoste(i)("description")))
                tr.TraceMsg("Effacement de l'utilisateur " & CStr(dvPoste(i)("description")), TraceLevel.Verbose)
                If DeleteDBUser(CStr(dvPoste(i)("description"))) <> def.SQLRetCodeEnum.Success Then
                    slTools.SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurLorsDeLEffacementDeLUtilisateur0LaProcedureVa, CStr(dvPoste(i)("description"))), My.Resources.TitleGestionDesPostes)
                End If
            Next

            '2- puis on ajoute les utilisateurs qui n'existent pas encore
            dvPoste.RowStateFilter = C1.Data.DataViewRowStateEnum.Added
            ' The number of added postes is kept for the notice shown after commit.
            lastCount = dvPoste.Count
            For i = 0 To lastCount - 1
                frmWait.Show("Ajout de l'utilisateur " & CStr(dvPoste(i)("description")))
                tr.TraceMsg("Ajout de l'utilisateur " & CStr(dvPoste(i)("description")), TraceLevel.Verbose)
                If AddDBUser(CStr(dvPoste(i)("description"))) <> def.SQLRetCodeEnum.Success Then
                    slTools.SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurLorsDeLaCreationDeLUtilisateur0LUtilisateurExiste, CStr(dvPoste(i)("description"))), My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Next

            '3- rename postes: effacement ancien, ajout nouveau
            If renameList.Count <> 0 Then
                ' For each rename pair the old user is dropped and the new one created; failures
                ' are reported but do not stop the save.
                For Each key As String In renameList.Keys
                    tr.TraceMsg("Renommage - Effacement de l'utilisateur " & key, TraceLevel.Verbose)
                    frmWait.Show("Renommage - Effacement de l'utilisateur " & key)
                    If DeleteDBUser(key) <> def.SQLRetCodeEnum.Success Then
                        slTools.SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurLorsDeLEffacementDeLUtilisateur0LaProcedureVa, key), My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    frmWait.Show("Renommage - Ajout de l'utilisateur " & CStr(renameList(key)))
                    tr.TraceMsg("Renommage - Ajout de l'utilisateur " & CStr(renameList(key)), TraceLevel.Verbose)
                    If AddDBUser(CStr(renameList(key))) <> def.SQLRetCodeEnum.Success Then

                        slTools.SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurLorsDeLaCreationDeLUtilisateur0LUtilisateurExiste, CStr(renameList(key))), My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    End If
                Next
            End If

            'maintenant la gestion des magasins (ajout et maj)
            dvPoste.RowStateFilter = DataViewRowStateEnum.None
            ' Poste deletions are written on their own, before the store changes; added and
            ' modified postes wait for DSPoste.Update at the end, when new stores have real ids.
            Dim tbl() As String = {dvPoste.TableName}
            Dim chgs As C1.Data.C1DataSet = DSPoste.GetChanges(tbl, DataRowStateEnum.Deleted)
            If chgs IsNot Nothing Then
                frmWait.Show(My.Resources.TxtEffacementDePostes)
                tr.TraceMsg("Effacement des postes", TraceLevel.Verbose)
                chgs.Update()
            End If

            If DSMag.HasChanges Then
                Dim fournName As String
                Dim idFourn As Integer


                frmWait.Show(My.Resources.TxtMiseAJourDesMagasins)
                DSMag.Update()

                'rafraîchit le TreeView.  Doit être fait avant mais est fait également ici pour recalculer les
                'idMag associés aux postes correspondant à des magasins nouvellement créés. Les idMag
                'sont ici < 0 puisqu'ils sont renseiganés au moment de la création du magasin et qu'on ne respecte
                'pas la correspondance liée à SimpleMagView

                gMagSelector = Nothing
                gMagSelector = New cMagSel

                tr.TraceMsg("mise en place de l'association entre poste et magasin", TraceLevel.Verbose)
                ' Postes still holding a negative idMag belong to stores added in this session.
                dvPoste.RowFilter = "idMag < 0"
                ' The lookups below find stores by name, so dvMag is re-sorted by raison_sociale.
                dvMag.Sort = "raison_sociale"

                While dvPoste.Count <> 0
                    ' The store name is the description up to the underscore: Lyon_2 gives Lyon,
                    ' whose dvMag row supplies the real id written to the poste. Writing that id
                    ' takes the poste out of the idMag < 0 filter, which is what moves the loop
                    ' on.
                    fournName = SubstringBefore(CStr(dvPoste(0)("description")), "_")
                    frmWait.Show(My.Resources.TxtCreationDuMagasin & fournName)
                    j = dvMag.Find(fournName)
                    idFourn = CInt(dvMag(j)("id"))
                    dvPoste(0)("idMag") = idFourn
                    'il faut peut être copier des boutons associés à un nouveau magasin (créé ici)
                    If lstAddedMag.Contains(fournName) Then
                        Using p As New cProcExec("CreateMagStocks")
                            p.AddParam("idMag", idFourn)
                            p.AddParam("idMagRef", CInt(lstAddedMag.Item(fournName)))
                            p.CommandTimeout = 600 'on est génant car on travaille 10 minutes....
                            p.Exec()
                        End Using
                        lstAddedMag.Remove(fournName)
                    End If

                    ' Commits the poste edit through the form's binding manager.
                    Me.BindingContext(dvPoste).EndCurrentEdit()
                End While

            End If

            'on performe une opération toute simple au niveau du dvPoste (accepte de le réécrire).
            'juste pour avoir un EOLock sur toutes les lignes de la grille.

            frmWait.Show(My.Resources.TxtMiseAJourDesPostes)
            tr.TraceMsg("mise à jour des postes", TraceLevel.Verbose)
            dvPoste.RowFilter = ""
            ' Distant and assigned flags are copied back from the grid by id, and this Find needs
            ' the id sort.
            dvPoste.Sort = "id"
            For i = 1 To fgResult.Rows.Count - 1
                j = dvPoste.Find(fgResult.Item(i, coldef.id))
                dvPoste(j).Item("distant") = fgResult.Item(i, coldef.distant)
                dvPoste(j).Item("assigned") = fgResult.Item(i, coldef.utilisé)
            Next

            Me.BindingContext(dvPoste).EndCurrentEdit()

            tr.TraceMsg("sauvegarde en base des postes", TraceLevel.Verbose)
            ' Writes poste inserts and updates, which now carry real store ids.
            DSPoste.Update()
            'Now initialize Magaisn Views
            slCommun.SqlUtils.ExecSimpleProc("InitMagView")
            gTxMgr.CommitTransaction()
            frmWait.Hide()

            ' lastCount comes from the second step; any added poste triggers the notice.
            If lastCount <> 0 Then
                'ajout de nouveaux postes
                slTools.SyvozaMessage.Show(My.Resources.TxtSiVousUtilisezDesImagesPourLesModelesNOubliezPasDAller, My.Resources.PourMettreAJourLesImagesSurLeSNouveauXMagasinS, My.Resources.TxtAllezDansLesFenetresDeFiltragePourDeterminerQuelsPostes, My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            gTxMgr.RollbackTransaction()
            ' A message naming IX_FournMag is reported as a poste name equal to a supplier name,
            ' and the exception ends here; all other exceptions are rethrown wrapped in
            ' SyvozaException.
            If ex.Message.Contains("IX_FournMag") Then
                slTools.SyvozaMessage.Show(My.Resources.ErrorUnDesNomsDePostesEstIdentiqueAUnFournisseurRenommez, My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.OK, MessageBoxIcon.Stop)
            Else
                Throw New SyvozaException(My.Resources.ErrorErreurDeCreationDUtilisateur, ex)
            End If
        Finally
            frmWait.Hide()
            frmWait.Dispose()
            frmWait = Nothing
            tr.TraceFunctionExit()
        End Try


    End Sub

    Private Sub btAddMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddMag.Click
        AddMag()
    End Sub

    Private Sub btDeleteMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteMag.Click
        DeleteMag(fgResult.Row)
    End Sub

    Private Sub btAddCaisse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddCaisse.Click
        ' Adds a till to the store of the selected row; ChangeRowPosition keeps this button
        ' disabled on detail rows and closed stores.
        AddCaisse(CInt(fgResult.Item(fgResult.Row, coldef.idMag)), CStr(fgResult.Item(fgResult.Row, coldef.nomMag)))
    End Sub

    Private Sub btDelCaisse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelCaisse.Click
        DeleteCaisse(CInt(fgResult.Item(fgResult.Row, coldef.idMag)), CStr(fgResult.Item(fgResult.Row, coldef.nom)))
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        ' Saves only; unlike F8, this handler does not set DialogResult.
        SaveData()
    End Sub

    Private Sub frmPostes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F8 saves and closes with OK only when the OK button is enabled and visible;
        ' Ctrl+Shift+F12 recreates every poste user through CreateAll.
        If e.KeyCode = Keys.F8 AndAlso btOK.Enabled AndAlso btOK.Visible Then
            SaveData()
            DialogResult = DialogResult.OK
            Exit Sub
        End If
        If e.KeyCode = Keys.F12 AndAlso e.Shift AndAlso e.Control Then
            CreateAll()
        End If
    End Sub

    Private Sub btAddDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddDetail.Click
        AddDetail()
    End Sub

    Private Sub btDelDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelDetail.Click
        DeleteDetail(CInt(fgResult.Item(fgResult.Row, coldef.id)), CStr(fgResult.Item(fgResult.Row, coldef.nom)))
    End Sub

    Private Sub fgResult_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgResult.DoubleClick
        ZoomPoste(fgResult.Row)
    End Sub

    Private Sub btEditMag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEditMag.Click
        ZoomPoste(fgResult.Row)
    End Sub

    Private Sub btRename1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRename1.Click
        RenamePoste()
    End Sub

    Private Sub btRename2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRename2.Click
        ' Both rename buttons run the same routine.
        RenamePoste()
    End Sub

    Private Sub fgResult_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgResult.StartEdit
        ' The utilisé box can only be cleared from the grid, and only after the user confirms; an
        ' unchecked box cannot be ticked.
        If e.Col = coldef.utilisé Then
            Try
                If CBool(fgResult.Item(e.Row, e.Col)) Then
                    If slTools.SyvozaMessage.Show(My.Resources.TxtAttentionLibererUnPosteNePeutServirQueLorsDeLaReinstallation, My.Resources.TxtUtiliserCetteFonctionPourCreerUnDeuxiemePosteSousLa, My.Resources.TxtConfirmezVousLOperation, My.Resources.TitleGestionDesPostes, slTools.SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        e.Cancel = True
                    End If
                Else
                    e.Cancel = True
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub DSMag_BeforeFill(ByVal sender As Object, ByVal e As C1.Data.FillEventArgs) Handles DSMag.BeforeFill
        ' Restricts the store fill to normal stores, so dvMag and every lookup in it ignore other
        ' store types; AddMagRow creates rows of this same type.
        e.Filter.Add(New C1.Data.FilterCondition(DSMag, dvMag.TableName, "type=" & CStr(DestType.MagasinNormal)))
    End Sub
End Class
