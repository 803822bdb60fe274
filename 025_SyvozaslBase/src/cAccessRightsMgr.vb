Imports Syvoza.slTools

''' <summary>
''' Keeps the current access level, one password per level and one rights bitmask per level. Both
''' tables are Hashtables keyed by AccessLevel. The level changes only through ChangeLevel and
''' ForceUserLevel, and each of these calls LevelChangesCallback, when one is set, after it changes
''' the level.
''' </summary>
Public Class cAccessRightsMgr
    ''' <summary>
    ''' The constructor grants this mask whole to L0 and L1, so those two levels start with every
    ''' bit of it set.
    ''' </summary>
    Private maxRights As Integer = 524287


#Region "variables"

    ' current access level
    Private _currentLevel As AccessLevel = AccessLevel.None
    ''' <summary>
    ''' Keys are boxed AccessLevel values. The constructor gives only L0 an entry. Other levels have
    ''' no password until ChangePassword adds one through the indexer.
    ''' </summary>
    Private passwords As New Hashtable       ' list of level passwords (indexed by level)
    ''' <summary>
    ''' A level with no entry reads as CInt(Nothing), which is 0, so it has no rights. SetAccess
    ''' creates the entry on first use, because the Hashtable indexer adds a missing key on
    ''' assignment.
    ''' </summary>
    Private rights As New Hashtable      ' list of access rights (indexed by level)

    'Mémorisation
    Private passSaveFile As String = Application.StartupPath + "\Data\DBMisc.dat"
    ''' <summary>
    ''' Stays empty until LoadCaisseRecapAccessRights runs. While it is empty, GetUserLevel checks
    ''' the passwords table. Once it holds text, only this text is checked.
    ''' </summary>
    Private passList As String = ""

#End Region

#Region "properties"

    Public ReadOnly Property MaxRightsValue As Integer
        Get
            Return maxRights
        End Get
    End Property

    ''' <summary>
    ''' Reads None until a password is accepted or a level is set by ChangeLevel or ForceUserLevel.
    ''' </summary>
    Public ReadOnly Property GetLevel() As AccessLevel
        Get
            Return _currentLevel
        End Get
    End Property

    ''' <summary>
    ''' Returns the live table, not a copy. Changes made through it reach GetUserLevel and
    ''' GetPassword directly.
    ''' </summary>
    Public ReadOnly Property PassTable As Hashtable
        Get
            Return passwords
        End Get
    End Property

    ''' <summary>
    ''' Returns the live rights table, so callers can edit masks without going through SetAccess.
    ''' </summary>
    Public ReadOnly Property RightsTable As Hashtable
        Get
            Return rights
        End Get
    End Property

    ' an object of this class should be registered with the access rights class 
    ' if you want to get informed about level changes (to update command state)
    Private _lvlChangeHandler As LevelChanges
    ''' <summary>
    ''' Called with the new level after a successful ChangeLevel, and by ForceUserLevel only when
    ''' the level really changes. Nothing is called when no callback is set.
    ''' </summary>
    Public Property LevelChangesCallback() As LevelChanges
        Get
            Return _lvlChangeHandler
        End Get
        Set(ByVal Value As LevelChanges)
            _lvlChangeHandler = Value
        End Set
    End Property

#End Region

#Region "construction"

    ' build the list of password for each level
    Public Sub New()
        passwords.Add(AccessLevel.L0, "<L0_PASSWORD>")

        ' L1 receives the same full mask as L0. L2 to L4 have no entry and therefore no rights
        ' until SetAccess grants some.
        rights.Add(AccessLevel.L0, maxRights)
        rights.Add(AccessLevel.L1, maxRights)
    End Sub

#End Region

#Region "access rights"

#Region "mémorisation"

    ''' <summary>
    ''' Writes one line per level from L1 to L4, in that order. A level holding GestionCaisse or
    ''' VisuCaissesNonCloturees gets its password wrapped as "Mot{password}Pass" and scrambled. Any
    ''' other level gets an empty line, so each line keeps its level's position.
    ''' </summary>
    Public Sub SaveCaisseRecapAccessRights()
        Dim strData As New System.Text.StringBuilder
        For i As AccessLevel = AccessLevel.L1 To AccessLevel.L4 Step 1
            ' Rights and passwords are read through the shared gAccessRights instance, not through
            ' Me.
            If gAccessRights.HasAccess(i, UserAccess.GestionCaisse) OrElse gAccessRights.HasAccess(i, UserAccess.VisuCaissesNonCloturees) Then
                strData.AppendLine(cTools.ScrambleString(String.Format("Mot{0}Pass", gAccessRights.PassTable.Item(i))))
            Else
                strData.AppendLine("")
            End If
        Next
        ' The Data folder is created first so that WriteAllText has a directory to write into.
        If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath + "\Data") Then My.Computer.FileSystem.CreateDirectory(Application.StartupPath + "\Data")
        ' False replaces the whole file rather than appending. The file is then encrypted in
        ' place.
        My.Computer.FileSystem.WriteAllText(passSaveFile, strData.ToString, False)
        cTools.EncryptFile(passSaveFile)
    End Sub

    Public Sub LoadCaisseRecapAccessRights()
        If My.Computer.FileSystem.FileExists(passSaveFile) Then
            ' Decrypts in place, reads the whole text and encrypts again, so the file is left
            ' encrypted as it was found.
            cTools.DecryptFile(passSaveFile)
            passList = My.Computer.FileSystem.ReadAllText(passSaveFile)
            cTools.EncryptFile(passSaveFile)
        Else
            ' With no file, passList gets one built-in scrambled entry in the same Mot…Pass
            ' pattern. From then on GetUserLevel stops using the passwords table.
            passList = cTools.ScrambleString("MotAdminPass")
        End If
    End Sub

#End Region

#Region "Gestion de level"

    ''' <summary>
    ''' Shows the hidden-entry password dialog until a password maps to a level or the user cancels.
    ''' Cancelling leaves the level unchanged. Either way the current level is returned.
    ''' </summary>
    Public Overloads Function ChangeLevel() As AccessLevel
        Dim errMessage As String = ""

        Using entryForm As New frmEnterName
            entryForm.SetDescription(My.Resources.EntrezVotreMotDePasse)
            entryForm.HideEntry = True
            entryForm.TopMost = True
            Do While entryForm.ShowDialog(My.Resources.ContrôleDAccès, errMessage) = DialogResult.OK
                Dim lvl As AccessLevel = GetUserLevel(entryForm.Result)
                If lvl = AccessLevel.None Then
                    errMessage = My.Resources.MotDePasseIncorrect
                    ' A wrong password shows the dialog again, this time with the error message.
                    Continue Do
                End If
                _currentLevel = lvl
                ' Both paths leave the loop after the first accepted password. The callback runs
                ' only when one is registered.
                If LevelChangesCallback Is Nothing Then Exit Do
                LevelChangesCallback.Invoke(_currentLevel)
                Exit Do
            Loop
        End Using

        Return _currentLevel
    End Function

    ''' <summary>
    ''' Non-interactive variant: an unknown password returns False and leaves the level untouched.
    ''' </summary>
    Public Overloads Function ChangeLevel(ByVal password As String) As Boolean
        Dim lvl As AccessLevel = GetUserLevel(password)
        If lvl = AccessLevel.None Then
            Return False
        End If
        _currentLevel = lvl
        If LevelChangesCallback IsNot Nothing Then LevelChangesCallback.Invoke(_currentLevel)
        Return True
    End Function

    ''' <summary>
    ''' An equal level returns True at once. A level comparing greater than the current one is
    ''' applied without a password. A lower one needs the dialog. If the entered password yields a
    ''' level still above requiredLevel, that level becomes current anyway, but the call returns
    ''' False. A cancel returns False too.
    ''' </summary>
    Public Overloads Function ChangeLevel(ByVal requiredLevel As AccessLevel) As Boolean
        If requiredLevel = GetLevel Then Return True

        If requiredLevel > GetLevel Then
            _currentLevel = requiredLevel
            If LevelChangesCallback IsNot Nothing Then LevelChangesCallback.Invoke(GetLevel)
            Return True
        End If

        Return ChangeLevel() <= requiredLevel
    End Function

    ''' <summary>
    ''' Switches to L4 without any password. The callback fires only if the level was something
    ''' else.
    ''' </summary>
    Public Sub ForceUserLevel()
        If GetLevel <> AccessLevel.L4 Then
            _currentLevel = AccessLevel.L4
            If LevelChangesCallback IsNot Nothing Then LevelChangesCallback.Invoke(GetLevel)
        End If
    End Sub

    ''' <summary>
    ''' Works in two modes, chosen by whether passList has been loaded.
    ''' </summary>
    Private Function GetUserLevel(ByVal password As String) As AccessLevel

        If passList.Length = 0 Then
            ' Hashtable key order is unspecified. If two levels share a password, which one is
            ' returned is not fixed.
            For Each lvl As AccessLevel In passwords.Keys
                ' Compares without case under the current culture, so passwords that differ only
                ' in letter case match the same level.
                If String.Compare(CType(passwords.Item(lvl), String), password, True, System.Globalization.CultureInfo.CurrentCulture) = 0 Then ' access granted
                    Return lvl
                End If
            Next
            Return AccessLevel.None
        Else
            ' Searches the whole loaded text for the scrambled pattern. Any match yields L1,
            ' whichever line it was on.
            If passList.Contains(cTools.ScrambleString(String.Format("Mot{0}Pass", password))) Then
                Return AccessLevel.L1
            Else
                Return AccessLevel.None
            End If
        End If
    End Function

#End Region

#Region "User Level"

    ''' <summary>
    ''' None is always satisfied. Otherwise the current level must compare less than or equal to
    ''' requiredLevel.
    ''' </summary>
    Public Function HasLevel(ByVal requiredLevel As AccessLevel) As Boolean
        Return requiredLevel = AccessLevel.None OrElse GetLevel <= requiredLevel
    End Function

#End Region

#Region "Access rigths"

    ''' <summary>
    ''' True when the current level's mask shares at least one bit with access. A level with no
    ''' entry always gives False.
    ''' </summary>
    Public Function HasAccess(ByVal access As UserAccess) As Boolean
        If CInt(rights.Item(_currentLevel)) And access Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds one line per granted right, in a fixed order. Returns an empty string when the
    ''' current level has none.
    ''' </summary>
    Public Function BuildLevelAccessString() As String
        Dim res As New System.Text.StringBuilder

        If HasAccess(UserAccess.Administration) Then res.AppendLine(My.Resources.TxtDroitsDeModificationDesOptionsDAdministration)
        If HasAccess(UserAccess.BonSortieStock) Then res.AppendLine(My.Resources.TxtDroitsDeSaisirDesBonsDeTypeSortieDeStock)
        If HasAccess(UserAccess.BonCreationStock) Then res.AppendLine(My.Resources.TxtDroitsDeSaisirDesBonsDeTypeCreationDeStock)
        If HasAccess(UserAccess.ModifBL) Then res.AppendLine("Modification d'un bon de livraison")
        If HasAccess(UserAccess.SortieStockInterne) Then res.AppendLine(My.Resources.TxtDroitsDeSortirDesStocksEnInterne)
        If HasAccess(UserAccess.CreaArt) Then res.AppendLine(My.Resources.TxtDroitsDeCreationDArticles)
        If HasAccess(UserAccess.CreationModele) Then res.AppendLine(My.Resources.TxtDroitsDeCreationDeNouveauxModeles)
        If HasAccess(UserAccess.GestionCaisse) Then res.AppendLine(My.Resources.TxtDroitsDeGestionCompleteDesCaisses)
        If HasAccess(UserAccess.VisuCaissesNonCloturees) Then res.AppendLine(My.Resources.TxtDroitsDeVisualisationDesCaissesNonCloturees)
        If HasAccess(UserAccess.AnnulationVente) Then res.AppendLine(My.Resources.TxtDroitsDAnnulationDeRepriseEtDeModificationDeVente)
        If HasAccess(UserAccess.ModificationAjoutVente) Then res.AppendLine("Modification et ajout de vente")
        If HasAccess(UserAccess.ImpressionCaisse) Then res.AppendLine(My.Resources.TxtDroitsDImpressionDesCaisses)
        If HasAccess(UserAccess.VentesDiff) Then res.AppendLine(My.Resources.TxtDroitsDeSaisieEtDEditionDesVentesDifferees)
        If HasAccess(UserAccess.VisuPAMMag) Then res.AppendLine(My.Resources.TxtDroitsDeVisualisationDesPAMDuMagasin)
        If HasAccess(UserAccess.GestionStats) Then res.AppendLine(My.Resources.TxtDroitsDeVisualisationDesStatistiques)
        If HasAccess(UserAccess.VisuMarges) Then res.AppendLine(My.Resources.TxtDroitsDeVisualisationDesPrixDAchatEtDesMarges)
        If HasAccess(UserAccess.ChangementOptions) Then res.AppendLine(My.Resources.TxtDroitsDeModificationDesOptions)
        If HasAccess(UserAccess.Etiquettes) Then res.AppendLine(My.Resources.TxtDroitsDeditionDesEtiquettes)

        Return res.ToString
    End Function

    ''' <summary>
    ''' Hashtable.Add throws ArgumentException for a key already present, so lst must not already
    ''' hold any of these flags.
    ''' </summary>
    Public Shared Sub GetAccessRightStrings(ByRef lst As Hashtable)
        lst.Add(UserAccess.Administration, My.Resources.AccessOptionsDAdministration)
        lst.Add(UserAccess.BonSortieStock, My.Resources.AccessBonsSaisieDeTypeSortieDeStocks)
        lst.Add(UserAccess.BonCreationStock, My.Resources.AccessBonsSaisieDeTypeEntreeDeStocks)
        lst.Add(UserAccess.ModifBL, "Bons: Modification d'un bon de livraison.")
        lst.Add(UserAccess.SortieStockInterne, My.Resources.AccessBonsSortieDeStockInterne)
        lst.Add(UserAccess.CreaArt, My.Resources.AccessBonsCreationDArticles)
        lst.Add(UserAccess.CreationModele, My.Resources.AccessBonsCreationDeModeles)
        lst.Add(UserAccess.GestionCaisse, My.Resources.AccessCaisseGestionToutesOperationsDeVisualisation)
        lst.Add(UserAccess.VisuCaissesNonCloturees, My.Resources.AccessCaisseVisualisationDesCaissesNonCloturees)
        lst.Add(UserAccess.AnnulationVente, My.Resources.AccessCaisseAnnulationEtRepriseDeVente)
        lst.Add(UserAccess.ModificationAjoutVente, My.Resources.AccessCaisseModificationEtAjoutDeVente)
        lst.Add(UserAccess.ImpressionCaisse, My.Resources.AccessCaisseImpression)
        lst.Add(UserAccess.VentesDiff, My.Resources.AccessCaisseVentesDifferees)
        lst.Add(UserAccess.VisuPAMMag, My.Resources.AccessCaisseVisualisationDesPAMDuMagasin)
        lst.Add(UserAccess.VisuMarges, My.Resources.AccessVisualisationDesPrixDAchatEtDesMarges)
        lst.Add(UserAccess.GestionStats, My.Resources.AccessVisualisationDesStatistiques)
        lst.Add(UserAccess.ChangementOptions, My.Resources.AccessModificationDesOptionsLocales)
        lst.Add(UserAccess.Etiquettes, "Editeur d'étiquettes")
    End Sub

    ' set access rights for a given level
    Public Sub SetAccess(ByVal level As AccessLevel, ByVal access As UserAccess, ByVal canAccess As Boolean)
        ' Or sets only the bits in access, and And Not clears only those bits. A combined flag
        ' value therefore changes several rights at once.
        If canAccess Then
            rights.Item(level) = CInt(rights.Item(level)) Or access
        Else
            rights.Item(level) = CInt(rights.Item(level)) And Not access
        End If
    End Sub

    ' get access rights for a given level
    Public Function HasAccess(ByVal level As AccessLevel, ByVal access As UserAccess) As Boolean
        ' Same bit test as the one-argument HasAccess, but for any level rather than the current
        ' one.
        If CInt(rights.Item(level)) And access Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Password"

    ' set password for a given level
    Public Sub ChangePassword(ByVal level As AccessLevel, ByVal password As String)
        ' The indexer adds or replaces the entry. GetUserLevel sees the change only while passList
        ' is empty, and the next SaveCaisseRecapAccessRights writes it.
        passwords.Item(level) = password
    End Sub

    ' get password for a given level
    Public Function GetPassword(ByVal level As AccessLevel) As String
        Return CStr(passwords.Item(level))
    End Function

#End Region

#End Region

End Class
