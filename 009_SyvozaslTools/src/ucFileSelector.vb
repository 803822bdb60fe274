''' <summary>
''' Controle qui se branche directement sur un objet pour faciliter la saisie de nom de fichier
''' </summary>
Public Class ucFileSelector
   ''' <summary>
   ''' Type de recherche à faire
   ''' </summary>
   Public Enum TypeRecherche
      Ouvrir
      Sauver
      Repertoire
      ' Other names used by callers for the same operations.
      Fichier = Ouvrir
      FileOpen = Ouvrir
      AnyExcept = Ouvrir
      Répertoire = Repertoire
   End Enum
   ''' <summary>
   ''' Filtre de recherche à utiliser
   ''' </summary>
   Public Enum FilterType
      Custom
      CSV
      TXT
      XML
      CSV_TXT
      ' Every file.
      All
      ' Other names used by callers for the same filters.
      Personalise = Custom
      ''' <summary>
      ''' FichierImage equals Custom, so it shows no built-in image filter and GetFilter returns
      ''' whatever CustomFilter holds.
      ''' </summary>
      FichierImage = Custom
      FichierText = TXT
      Data = CSV_TXT
      ModelesRapport = XML
   End Enum
   ''' <summary>
   ''' Repertoire initial de recherche ou de sauvegarde
   ''' </summary>
   Public Enum RepertoirInitial
      AppDir
      DetailDir
      CaisseDir
      ImportProduitDir
      MyDocs
      ' Other names used by callers for the same folders.
      ApplicationPath = AppDir
      ''' <summary>
      ''' None, CurrentFile and VirtualStore all equal AppDir, so GetInitialDir sends each of them
      ''' to the application startup folder.
      ''' </summary>
      None = AppDir
      CurrentFile = AppDir
      VirtualStore = AppDir
      Utilisateur = MyDocs
   End Enum
   ''' <summary>
   ''' Unset, this field is 0, which is AppDir. Likewise the next field starts as 0, which is
   ''' Ouvrir.
   ''' </summary>
   Private _initialDir As RepertoirInitial
   Private _fileSelectionType As TypeRecherche
   Private _filter As FilterType = FilterType.CSV
   ''' <summary>
   ''' Takes a copy of Name when the instance is created. Renaming the control later does not change
   ''' ShortDesc unless it is set explicitly.
   ''' </summary>
   Private _controlName As String = Me.Name
   Private _customFilter As String
   Private _isOptional As Boolean = False
   <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Syvoza"), System.ComponentModel.Description("Descriptif court")> _
Public Property ShortDesc() As String
      Get
         ' This text is appended to, or formatted into, every error message in Check, so it should
         ' name the field for the user.
         Return _controlName
      End Get
      Set(ByVal value As String)
         _controlName = value
      End Set
   End Property
   <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Syvoza"), System.ComponentModel.Description("Descriptif long du fichier")> _
    Public Property LongDesc() As String
      Get
         ' The long description lives only in the label, and FindFile also uses it as the dialog
         ' title or description.
         Return Me.lblDesc.Text
      End Get
      Set(ByVal value As String)
         Me.lblDesc.Text = value
      End Set
   End Property
   <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Syvoza"), System.ComponentModel.Description("Type d'opération lors de la recherche")> _
    Public Property FileSelectionType() As TypeRecherche
      Get
         Return _fileSelectionType
      End Get
      Set(ByVal value As TypeRecherche)
         _fileSelectionType = value
      End Set
   End Property
   <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Syvoza"), System.ComponentModel.Description("Répertoire initial de recherche ou de sauvegarde")> _
    Public Property InitialDir() As RepertoirInitial
      Get
         Return _initialDir
      End Get
      Set(ByVal value As RepertoirInitial)
         _initialDir = value
      End Set
   End Property
   <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Syvoza"), System.ComponentModel.Description("Filtre de recherche à utiliser")> _
   Public Property Filter() As FilterType
      Get
         Return _filter
      End Get
      Set(ByVal value As FilterType)
         _filter = value
      End Set
   End Property
   <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Syvoza"), System.ComponentModel.Description("Filtre de recherche de fichier personnalisé")> _
    Public Property CustomFilter() As String
      Get
         Return _customFilter
      End Get
      Set(ByVal value As String)
         _customFilter = value
      End Set
   End Property
   <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Syvoza"), System.ComponentModel.Description("Indique une saisie optionelle")> _
    Public Property IsOptional() As Boolean
      Get
         Return _isOptional
      End Get
      Set(ByVal value As Boolean)
         _isOptional = value
      End Set
   End Property
   ''' <summary>
   ''' Nom du fichier
   ''' </summary>
   Public Property FileName() As String
      Get
         Return Me.tbFileName.Text
      End Get
      Set(ByVal value As String)
         Me.tbFileName.Text = value
      End Set
   End Property

   ''' <summary>
   ''' Vérifie que le fichier saisit est correct
   ''' </summary>
   ''' <returns>Vrai si la saisie est correcte, faux sinon</returns>
   Public Function Check() As Boolean
      ' Runs every check except the overwrite prompt, which happens only when askForOverride is
      ' True.
      Return Check(False)
   End Function
   ''' <summary>
   ''' Vérifie que le fichier saisit est correct
   ''' </summary>
   ''' <param name="askForOverride">Demande de remplacement du fichier si nécessaire</param>
   ''' <returns>Vrai si la saisie est correcte, faux sinon</returns>
   Public Function Check(ByVal askForOverride As Boolean) As Boolean
      ' A required field fails as soon as it is empty. An optional empty field falls through to
      ' the later checks, which are each guarded against the empty case.
      If Not IsOptional AndAlso Me.FileName.Length = 0 Then
         MessageBox.Show(My.Resources.VousDevezEntrerUnNomPourLeChamp & Me.ShortDesc, My.Resources.TxtErreurDeSaisie)
         Return False
      End If

      ' Open mode checks existence only for a non-empty name, so an optional empty field passes.
      If Me.FileSelectionType = TypeRecherche.Ouvrir _
         AndAlso Me.FileName.Length <> 0 AndAlso Not My.Computer.FileSystem.FileExists(Me.FileName) Then
         MessageBox.Show(My.Resources.VousDevezEntrerUnNomDeFichierExistantPourLeChamp & Me.ShortDesc, My.Resources.TxtErreurDeSaisie)
         Return False
      End If

      ' DirectoryExists is False for an empty name, so the inner test below is what lets an
      ' optional empty folder field pass.
      If Me.FileSelectionType = TypeRecherche.Repertoire _
         AndAlso Not My.Computer.FileSystem.DirectoryExists(Me.FileName) Then
         If Not IsOptional OrElse Me.FileName.Length <> 0 Then
            MessageBox.Show(My.Resources.VousDevezEntrerUnNomDeRépertoireExistantPourLeChamp & Me.ShortDesc, My.Resources.TxtErreurDeSaisie)
            Return False
         End If
      End If

      ' Save mode prompts only when the caller asked for it and the file already exists. A new
      ' file name returns True without any write test.
      If Me.FileSelectionType = TypeRecherche.Sauver AndAlso _
         askForOverride AndAlso My.Computer.FileSystem.FileExists(Me.FileName) Then
         If MessageBox.Show(String.Format(My.Resources.LeFichierDeDestinationPourLeChamp0ExisteDéjàVoulezVousLeRemplacer, Me.ShortDesc), _
             My.Resources.ÉcrasementDeFichier, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Return False
         Else
            Try
               ' on test si le fichier est écrivable une première fois
               My.Computer.FileSystem.WriteAllText(Me.FileName, "prep", False)
               My.Computer.FileSystem.DeleteFile(Me.FileName)
            Catch ex As Exception
               MessageBox.Show(String.Format(My.Resources.LeFichierDeDestinationPourLeChamp0NePeutPasÊtreCrééVérifierLeChemin, Me.ShortDesc), _
                My.Resources.CréationDeFichier)
               Return False
            End Try
         End If
      End If

      ' Reached only when every check that applies to the current mode has passed.
      Return True
   End Function

   Private Sub FindFile()
      Select Case Me.FileSelectionType
         Case TypeRecherche.Ouvrir, TypeRecherche.Sauver
            ' An OpenFileDialog is used for both Open and Save. Only CheckFileExists differs, so
            ' in Save mode the user may type a name that does not exist yet.
            Using fileDialog As New OpenFileDialog
               With fileDialog
                  .CheckFileExists = Me.FileSelectionType = TypeRecherche.Ouvrir
                  ' With no name or a missing file, the dialog starts in the configured initial
                  ' folder. Otherwise it starts in the file's own folder with the current name
                  ' preselected.
                  If Me.FileName.Length = 0 OrElse Not My.Computer.FileSystem.FileExists(Me.FileName) Then
                     .InitialDirectory = Me.GetInitialDir()
                  Else
                     If My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(Me.FileName)) Then
                        .InitialDirectory = IO.Path.GetDirectoryName(Me.FileName)
                     Else
                        .InitialDirectory = Me.GetInitialDir
                     End If
                     .FileName = Me.FileName
                  End If
                  .Title = Me.LongDesc
                  .Filter = Me.GetFilter()

                  ' Cancelling the dialog leaves FileName unchanged.
                  If .ShowDialog() = Windows.Forms.DialogResult.OK Then Me.FileName = .FileName
               End With
            End Using
         Case TypeRecherche.Repertoire
            Using folderDialog As New FolderBrowserDialog
               With folderDialog
                  ' The user can only pick an existing folder, and browsing is rooted at My
                  ' Computer so every drive is reachable.
                  .ShowNewFolderButton = False
                  .RootFolder = Environment.SpecialFolder.MyComputer
                  ' An empty or missing path is replaced by the configured initial folder. A valid
                  ' current path is reopened as the selection.
                  If Me.FileName.Length = 0 OrElse Not My.Computer.FileSystem.DirectoryExists(Me.FileName) Then
                     .SelectedPath = Me.GetInitialDir()
                  Else
                     .SelectedPath = Me.FileName
                  End If
                  .Description = Me.LongDesc

                  ' The chosen folder path replaces FileName, so FileName holds a directory in
                  ' this mode.
                  If .ShowDialog() = Windows.Forms.DialogResult.OK Then Me.FileName = .SelectedPath
               End With
            End Using
      End Select
   End Sub

   Private Function GetInitialDir() As String
      ' The product subfolder is appended directly to this value for the three product folders.
      ' AppDir and MyDocs return before it is used.
      Dim programDir As String = cTools.GetProgramFilesDir()

      Select Case Me.InitialDir
         Case RepertoirInitial.AppDir
            Return Application.StartupPath
         Case RepertoirInitial.DetailDir
            programDir &= "Syvoza\Detail"
         Case RepertoirInitial.CaisseDir
            programDir &= "Syvoza\Caisse"
         Case RepertoirInitial.ImportProduitDir
            programDir &= "Syvoza\Import Produit"
         Case RepertoirInitial.MyDocs
            Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
         Case Else
            ' Only reached when InitialDir holds a number outside the enum's members, for example
            ' one set by a cast.
            Throw New Exception(My.Resources.TypeDeRépertoireInitialInconnu)
      End Select

      ' If the product folder does not exist, the dialog falls back to the system Program Files
      ' folder rather than a missing path.
      If My.Computer.FileSystem.DirectoryExists(programDir) Then
         Return programDir
      Else
         Return My.Computer.FileSystem.SpecialDirectories.ProgramFiles
      End If

   End Function

   ''' <summary>
   ''' Each built-in case joins the type-specific entry and the all-files entry with "|", the
   ''' separator FileDialog.Filter uses between pairs. For example, CSV yields the CSV pair followed
   ''' by the all-files pair.
   ''' </summary>
   Private Function GetFilter() As String
      Select Case Me.Filter
         Case FilterType.Custom
            ' The custom string is passed through as is, so it must already be a valid
            ' description|pattern filter. If it is Nothing, the dialog gets no filter.
            Return Me.CustomFilter
         Case FilterType.CSV
            Return My.Resources.FichierCsvCsvCsv & "|" & My.Resources.TousLesFichiers
         Case FilterType.TXT
            Return My.Resources.FichierTexteTxtTxt & "|" & My.Resources.TousLesFichiers
         Case FilterType.CSV_TXT
            Return My.Resources.FichierDImportTxtCsvTxtCsv & "|" & My.Resources.TousLesFichiers
         Case FilterType.XML
            Return My.Resources.FichierXMLXmlXml & "|" & My.Resources.TousLesFichiers
         Case FilterType.All
            Return My.Resources.TousLesFichiers
         Case Else
            ' Reached only for numeric values outside the declared members. Aliases always resolve
            ' to one of the cases above.
            Throw New Exception(My.Resources.FiltreInconnu)
      End Select
   End Function


   Private Sub btFindFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFindFile.Click
      ' The browse button is the only caller shown for FindFile, so dialogs open only on this
      ' click.
      Me.FindFile()
   End Sub


End Class
