Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports C1.Data
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class cEtiq
    Implements IDisposable

    Public ReadOnly Property GetId() As Integer
        Get
            Return Me.id
        End Get
    End Property

    Private id As Integer
    Public pageId As Integer
    Public name As String
    Public codeType As codeTypeEnum 'Choix ean, code-barres, aucun
    Public code As String 'Préfixe EAN ou lien code-barres
    Public utilisation As typeEtiqEnum 'Article, Colis, Fidelité
    Public controlList As New List(Of cEtiqControl)

    ''' <summary>
    ''' Création d'une étiquette vierge
    ''' </summary>
    ''' <param name="etiqPageId">Numéro de page de format d'étiquette de l'étiquette</param>
    ''' <param name="etiqName">Nom de l'étiquette</param>
    ''' <param name="etiqCodeType">Type de code-barres</param>
    ''' <param name="etiqCode">Code EAN ou lien code-barres</param>
    ''' <param name="etiqUtilisation">Type d'utilisation de l'étiquette</param>
    ''' <remarks>L'étiquette est créée mais n'existe pas encore en base de données.</remarks>
    Sub New(ByVal etiqPageId As Integer, ByVal etiqName As String, ByVal etiqCodeType As codeTypeEnum, ByVal etiqCode As String, ByVal etiqUtilisation As typeEtiqEnum)
        Me.pageId = etiqPageId
        Me.name = etiqName
        Me.codeType = etiqCodeType
        Me.code = etiqCode
        Me.utilisation = etiqUtilisation
        ' An id of 0 marks a label not yet in the database. SaveNew assigns the real id.
        Me.id = 0 'Etiquette vierge
    End Sub

    ''' <summary>
    ''' Création/initialisation d'un objet étiquette à partir de son identifiant en base de données
    ''' </summary>
    ''' <param name="etiqId">Identifiant de l'étiquette en base de données</param>
    ''' <remarks>Sera utilisé pour l'impression des étiquettes ainsi que pour la modification</remarks>
    Public Sub New(ByVal etiqId As Integer)
        Me.id = etiqId
        Load()
        ' Load already throws for an unknown id, so this check rejects a row whose nom is
        ' null.
        If Me.name Is Nothing Then
            Throw New cTools.SyvozaException("Identifiant d'étiquette invalide")
        Else
            LoadControls()
        End If
    End Sub

    ''' <summary>
    ''' Création/initialisation d'un objet étiquette à partir d'un fichier
    ''' </summary>
    ''' <param name="etiqName">Nom à donner à l'étiquette</param>
    ''' <param name="fileName">Nom du fichier à importer</param>
    ''' <remarks>L'étiquette créée n'existe pas en base de données et pourra y être sauvegardée.</remarks>
    Sub New(ByVal etiqName As String, ByVal fileName As String)
        Me.name = etiqName

        Me.id = 0 'Etiquette vierge
        Dim sr As System.IO.StreamReader = Nothing
        Try
            sr = New StreamReader(fileName, System.Text.Encoding.Default)

            'Lecture des données de base
            Dim lineArr() As String
            ' The first line holds pageId^codeType^code^utilisation, with the enums written as
            ' integers by Export. A "^" inside code would shift the fields that follow, so
            ' code must not contain it.
            lineArr = sr.ReadLine.Split("^"c)
            Me.pageId = CInt(lineArr(0))
            Me.codeType = CByte(lineArr(1))
            Me.code = lineArr(2)
            Me.utilisation = CType(lineArr(3), typeEtiqEnum)

            'Création de propriétés
            Dim ctrl As cEtiqControl = Nothing
            Dim currentLine As String
            Dim ctrlType As ctrlTypeEnum
            While sr.EndOfStream = False
                currentLine = sr.ReadLine
                ' Only the first character gives the control type, so type codes must stay
                ' single digits. An empty line makes Chars(0) throw, and the error is
                ' re-raised as SyvozaException below.
                ctrlType = Val(currentLine.Chars(0))
                Select Case ctrlType
                    Case ctrlTypeEnum.label
                        ctrl = New cEtiqLabel
                    Case ctrlTypeEnum.dbLabel
                        Select Case Me.utilisation
                            Case typeEtiqEnum.product
                                ctrl = New cProductDBLabel
                            Case typeEtiqEnum.fidel
                                ctrl = New cFidelDBLabel
                            Case typeEtiqEnum.artspe
                                ctrl = New cArtSpeDBLabel
                            Case typeEtiqEnum.colis
                                ctrl = New cColisDBLabel
                        End Select
                    Case ctrlTypeEnum.barCode
                        ctrl = New cEtiqBarCode(False)
                    Case ctrlTypeEnum.dbImage
                        ctrl = New cEtiqDBImage
                    Case Else
                        Throw New NotImplementedException("Méthode non implémentée pour le type " & ctrlType.ToString)
                End Select

                'Chargement des propriétés
                ctrl.ImportBaseData(currentLine)
                ctrl.SetOptions(sr.ReadLine)

                'Ajoute la propriété à la liste
                NewControl(ctrl)
            End While

        Catch ex As Exception
            ' Any read or parse failure, such as a short header line or an unknown type,
            ' surfaces as this single exception with the original as inner exception.
            Throw New cTools.SyvozaException("Erreur d'importation du format d'étiquettes", ex)

        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Export du format de l'étiquette dans un fichier
    ''' </summary>
    ''' <param name="fileName">Nom du fichier</param>
    ''' <remarks>Exporte le formatage utilisé ainsi que toutes les propriétés de l'étiquette</remarks>
    Public Sub Export(ByVal fileName As String)
        Dim sw As StreamWriter = Nothing
        Try
            sw = New StreamWriter(fileName, False, System.Text.Encoding.Default)

            'Ecriture des données de base
            sw.WriteLine(String.Format("{0}^{1:d}^{2}^{3:d}", Me.pageId, Me.codeType, Me.code, Me.utilisation))

            'Ecriture des données des propriétés
            For Each ctrl As cEtiqControl In Me.controlList
                sw.WriteLine(ctrl.ExportBaseData)
                sw.WriteLine(ctrl.GetOptions)

            Next

        Catch ex As Exception
            Throw New cTools.SyvozaException("Erreur d'exportation du format d'étiquettes", ex)

        Finally
            If sw IsNot Nothing Then
                sw.Close()
            End If
        End Try
    End Sub

    Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' Indicateur de suivi des appels redondants
    Private disposed As Boolean = False

    ''' <summary>
    ''' The list is cleared only on an explicit Dispose. A later call sets the flag again and
    ''' does nothing else.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                Me.controlList.Clear()
            End If
        End If
        Me.disposed = True
    End Sub

#Region "Creation nouveaux objets "

    ''' <summary>
    ''' Création d'un label de base de données de fidélité
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Le label créé n'est ajouté ni au format d'étiquette de Code pas, ni en base de données</remarks>
    Public Function NewFidelDBLabel(ByVal id As FidelLabelTypeEnum) As cFidelDBLabel
        Dim newCtrl As New cFidelDBLabel(id)
        NewControl(newCtrl)
        Return newCtrl
    End Function

    ''' <summary>
    ''' Création d'un label de base de données de produit
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Le label créé n'est ajouté ni au format d'étiquette de Code pas, ni en base de données</remarks>
    Public Function NewProductDBLabel(ByVal id As ProductLabelTypeEnum) As cProductDBLabel
        Dim newCtrl As New cProductDBLabel(id)
        NewControl(newCtrl)
        Return newCtrl
    End Function

    ''' <summary>
    ''' Création d'un label de base de données de produit
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Le label créé n'est ajouté ni au format d'étiquette de Code pas, ni en base de données</remarks>
    Public Function NewArtSpeDBLabel(ByVal id As ArtSpeLabelTypeEnum) As cArtSpeDBLabel
        Dim newCtrl As New cArtSpeDBLabel(id)
        NewControl(newCtrl)
        Return newCtrl
    End Function

    ''' <summary>
    ''' Création d'un label de base de données pour colis
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Le label créé n'est ajouté ni au format d'étiquette de Code pas, ni en base de données</remarks>
    Public Function NewColisDBLabel(ByVal id As ColisLabelTypeEnum) As cColisDBLabel
        Dim newCtrl As New cColisDBLabel(id)
        NewControl(newCtrl)
        Return newCtrl
    End Function

    ''' <summary>
    ''' Création d'un code-barres vierge
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Le label créé n'est ajouté ni au format d'étiquette de Code pas, ni en base de données</remarks>
    Public Function NewEtiqBarCode() As cEtiqBarCode
        Dim newCtrl As New cEtiqBarCode(True)
        NewControl(newCtrl)
        Return newCtrl
    End Function

    ''' <summary>
    ''' Création d'un label vierge
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Le label créé n'est ajouté ni au format d'étiquette de Code pas, ni en base de données</remarks>
    Public Function NewEtiqLabel() As cEtiqLabel
        Dim newCtrl As New cEtiqLabel
        NewControl(newCtrl)
        Return newCtrl
    End Function

    ''' <summary>
    ''' Création d'une image de base de données
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>L'image créée n'est ajoutée ni au format d'étiquette de Code pas, ni en base de données</remarks>
    Public Function NewEtiqDBImage() As cEtiqDBImage
        Dim newCtrl As New cEtiqDBImage
        NewControl(newCtrl)
        Return newCtrl
    End Function

    ''' <summary>
    ''' Gestion de l'ajout de nouveau contrôle dans notre liste
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <remarks>Attribue un Id propre au contrôle avant de l'ajouter à la liste des controls.
    ''' Cet identifiant est utilisé dans certains cas où le nom du contrôle n'est pas connu.</remarks>
    Private Sub NewControl(ByVal ctrl As cEtiqControl)
        ' A Static local in an instance method is kept per cEtiq object, so ids count -1, -2,
        ' -3 for each label. Controls loaded by LoadControls do not pass through here and get
        ' no id from this counter.
        Static id As Integer = -1
        ctrl.CtrlId = id
        Me.controlList.Add(ctrl)
        id = id - 1
    End Sub
#End Region

    ''' <summary>
    ''' Recherche d'un contrôle dans la liste des contrôles de l'étiquette
    ''' </summary>
    ''' <param name="ctrlName"></param>
    ''' <remarks></remarks>
    Public Function GetEtiqControl(ByVal ctrlName As String) As cEtiqControl
        ' Returns the first control with this name, or Nothing when none matches. Later
        ' controls with the same name are not reachable here.
        Return (From c As cEtiqControl In Me.controlList Where c.CtrlName = ctrlName).FirstOrDefault
    End Function

    ''' <summary>
    ''' Suppression d'un contrôle de la liste de toutes les étiquettes
    ''' </summary>
    ''' <param name="ctrlName"></param>
    ''' <remarks></remarks>
    Public Function DeleteControl(ByVal ctrlName As String) As Boolean
        Dim ctrlToDelete As cEtiqControl = (From c As cEtiqControl In Me.controlList Where c.CtrlName = ctrlName).FirstOrDefault

        'Supprime le contrôle de la liste des contrôles
        Return Me.controlList.Remove(ctrlToDelete)

    End Function

    ''' <summary>
    ''' Remet à jour les contrôles à partir d'une ligne de données fournie par la requête de recherche d'étiquette
    ''' </summary>
    ''' <param name="row">Ligne de données fournie par les requêtes d'impression et d'aperçu d'étiquette</param>
    ''' <remarks>Ne s'occupe que des données fournies par la requête de recherche: barcode, db label, db image.
    ''' Tout contrôle dont les données ne figure pas dans la requête ne sera pas operationnel</remarks>
    Public Sub RefreshData(ByVal row As C1DataRow)
        For Each ctrl As cEtiqControl In Me.controlList
            Select Case ctrl.etiqCtrlType
                Case ctrlTypeEnum.barCode
                    ' The casts below rely on every dbLabel control having the class that
                    ' matches utilisation. Both load paths and the New*DBLabel methods create
                    ' them that way. Product labels also get codeType and code, while parcel
                    ' labels get only code.
                    CType(ctrl, cEtiqBarCode).RefreshData(row, utilisation)

                Case ctrlTypeEnum.dbLabel
                    Select Case utilisation
                        Case typeEtiqEnum.product
                            CType(ctrl, cProductDBLabel).RefreshData(row, codeType, code)
                        Case typeEtiqEnum.fidel
                            CType(ctrl, cFidelDBLabel).RefreshData(row)
                        Case typeEtiqEnum.artspe
                            CType(ctrl, cArtSpeDBLabel).RefreshData(row)
                        Case typeEtiqEnum.colis
                            CType(ctrl, cColisDBLabel).RefreshData(row, code)
                    End Select

                Case ctrlTypeEnum.dbImage
                    CType(ctrl, cEtiqDBImage).RefreshData(row)

                Case ctrlTypeEnum.label
                    'Pas de données nécessaires pour impression

                Case Else
                    Throw New NotImplementedException("Méthode non implémentée pour le type de contôle " & ctrl.etiqCtrlType.ToString & ". Contactez Syvoza.")

            End Select
        Next
    End Sub

    Private Sub Load()
        Using dc As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' First throws when no row has this id, so an unknown id fails here before the
            ' name check in the constructor.
            Dim etiqRow As Etiq = (From e As Etiq In dc.Etiqs Where e.id = id).First
            With etiqRow
                Me.name = .nom
                Me.pageId = .idFormat
                Me.codeType = .typeCode
                Me.code = .code
                Me.utilisation = .utilisation
            End With
        End Using
    End Sub

    Public Sub SaveNew()
        Using dc As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim etiqRow As New Etiq
            With etiqRow
                .nom = Me.name
                .idFormat = Me.pageId
                .typeCode = Me.codeType
                .code = Me.code
                .utilisation = Me.utilisation
            End With
            dc.Etiqs.InsertOnSubmit(etiqRow)
            dc.SubmitChanges()
            ' After SubmitChanges the generated key is read back. SaveControls, ChangeCode and
            ' Remove all need this id.
            Me.id = etiqRow.id
        End Using
    End Sub

    Public Sub Remove()
        Using dc As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)
            'MAJ liste des contrôles
            dc.EtiqCtrls.DeleteAllOnSubmit((From c As EtiqCtrl In dc.EtiqCtrls Where c.idEtiq = Me.id))

            'MAJ liste des étiquettes
            dc.Etiqs.DeleteOnSubmit((From c As Etiq In dc.Etiqs Where c.id = Me.id).First)

            dc.SubmitChanges()
        End Using
    End Sub

    Public Sub ChangeCode(ByVal etiqCodeType As codeTypeEnum, ByVal etiqCode As String)
        ' The in-memory fields change before the database update, so if the update fails they
        ' stay changed. First throws for a label that was never saved.
        Me.codeType = etiqCodeType
        Me.code = etiqCode
        Using dc As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim etiqRow As Etiq = (From e As Etiq In dc.Etiqs Where e.id = id).First
            With etiqRow
                .typeCode = Me.codeType
                .code = Me.code
            End With
            dc.SubmitChanges()
        End Using
    End Sub

    Private Sub LoadControls()
        Dim ctrl As cEtiqControl = Nothing
        Using dc As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)
            For Each etiqAttrib As EtiqCtrl In (From c As EtiqCtrl In dc.EtiqCtrls Where c.idEtiq = Me.id)
                Dim ctrlType As ctrlTypeEnum = etiqAttrib.type
                Select Case ctrlType
                    Case ctrlTypeEnum.label
                        ctrl = New cEtiqLabel
                    Case ctrlTypeEnum.dbLabel
                        Select Case Me.utilisation
                            Case typeEtiqEnum.product
                                ctrl = New cProductDBLabel
                            Case typeEtiqEnum.fidel
                                ctrl = New cFidelDBLabel
                            Case typeEtiqEnum.artspe
                                ctrl = New cArtSpeDBLabel
                            Case typeEtiqEnum.colis
                                ctrl = New cColisDBLabel
                        End Select
                    Case ctrlTypeEnum.barCode
                        ctrl = New cEtiqBarCode(False)
                    Case ctrlTypeEnum.dbImage
                        ctrl = New cEtiqDBImage
                    Case Else
                        Throw New NotImplementedException("Méthode non implémentée pour le type de contôle " & ctrlType.ToString & ". Contactez Syvoza.")
                End Select

                'Chargement et ajout à la liste
                ctrl.LoadBaseData(etiqAttrib)
                ctrl.SetOptions(etiqAttrib.options)
                ' Controls loaded from the database are added directly and keep the ids set by
                ' LoadBaseData.
                Me.controlList.Add(ctrl)

            Next
        End Using
    End Sub

    ''' <summary>
    ''' Sauvegarde des objets contrôles dans la base de données.
    ''' </summary>
    ''' <remarks>Supprime pour cela l'ensemble des données de l'étiquette en Base de données
    ''' pour les insérer de nouveau.</remarks>
    Public Sub SaveControls()
        Using dc As New dcEtiqDataContext(slConnect.defs.gDBConfigMgr.cxString)

            ' Deletes all stored controls, then reinserts the current list. A single
            ' SubmitChanges does both, so a failure leaves the previous set in place. Me.id
            ' must come from Load or SaveNew, because with id 0 the rows are written under
            ' idEtiq 0.
            dc.EtiqCtrls.DeleteAllOnSubmit((From c As EtiqCtrl In dc.EtiqCtrls Where c.idEtiq = Me.id))

            For Each ctrl As cEtiqControl In Me.controlList
                Dim newEtiqCtrl As New EtiqCtrl
                newEtiqCtrl.idEtiq = Me.id
                ctrl.SaveBaseData(newEtiqCtrl)
                newEtiqCtrl.options = ctrl.GetOptions
                dc.EtiqCtrls.InsertOnSubmit(newEtiqCtrl)
            Next

            dc.SubmitChanges()
        End Using

    End Sub

End Class

Public Class cEtiqFileFormatPrint

    Private formatFileName As String
    Private etiqDescFileName As String
    Private tr As CBaseTrace


    Sub New()
        Me.tr = CBaseTrace.GetTracePtr
    End Sub

    ''' <summary>
    ''' Returns False after showing a message when either file is missing. It must succeed
    ''' before StartPrint, which uses both paths.
    ''' </summary>
    Function Initialize(ByVal etiqFormatFileName As String) As Boolean
        Me.formatFileName = etiqFormatFileName
        ' The description file must sit next to the format file, named after it with ".etiq"
        ' added, for example "prod.fmt" gives "prod.fmt.etiq".
        Me.etiqDescFileName = etiqFormatFileName & ".etiq"
        'Initialisation des fichiers de format d'étiquette à utiliser
        If Not My.Computer.FileSystem.FileExists(etiqFormatFileName) Then
            SyvozaMessage.Show(String.Format(My.Resources.ErrorLeFormatDEtiquetteParDefautEstIntrouvable0, formatFileName), My.Resources.ErrorVeuillezEnSelectionnerUnAutre, My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        ElseIf Not My.Computer.FileSystem.FileExists(Me.etiqDescFileName) Then
            SyvozaMessage.Show(String.Format(My.Resources.ErrorLeFichierDeDescriptionDEtiquetteEstIntrouvable0, Me.etiqDescFileName), My.Resources.ErrorVeuillezEnSelectionnerUnAutre, My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function

    Public Sub StartPrint(ByVal showMagSelection As Boolean)
        'Affichage sélection des magasins en fonction des paramètres
        If showMagSelection AndAlso slCommun.defs.gMagSelector.SelectMultiElem = False Then
            'Impression annulée
            Exit Sub
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Using ds As New C1.Data.C1DataSet
            ds.DataLibrary = "slDataLibrary"
            ds.DataSetDef = "DSEtiqPrint"
            ds.Locale = New System.Globalization.CultureInfo("fr-FR")
            ds.Name = "DSEtiqPrint"
            ds.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
            ds.FillOnRequest = False
            Using dv As New C1DataView
                dv.DataSet = ds
                dv.TableViewName = "EtiqPrintList"
                If slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.undefined Then
                    'L'utilisateur doit sélectionner le type de tri par défaut
                    Using frm As New frmOptEtiqSort
                        ' The sort dialog runs before the sort is read on the next line.
                        frm.ShowDialog()
                    End Using
                End If
                dv.Sort = Utils.GetEtiqListSort

                'Remplissage de la liste d'étiquettes à imprimer
                If slBase.defs.MyPoste.EtiqPrintOnlyMyPoste Then
                    ' When the station prints only its own labels, rows are filtered on
                    ' idPoste. Otherwise every pending row is loaded.
                    ds.Fill(New C1.Data.FilterCondition(ds, dv.TableViewName, "idPoste=" & CStr(slBase.defs.MyPoste.PosteId)), False)
                Else
                    ds.Fill()
                    'Impossibilité de la table d'aperçu éditable car nous n'avons pas 
                    ' la clé primaire de la ligne avec les requêtes effectuées lors de la sélection
                    ' L'utilisateur doit passer via l'option d'impression d'étiquette pour corriger le CODE-BARRES.
                End If

                ' PrintList reads dv(0), so it must only be called with at least one row.
                If dv.Count = 0 Then
                    'Aucune étiquette à imprimer
                    SyvozaMessage.Show(My.Resources.TxtAucuneEtiquetteAImprimer, My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' The pending list is deleted only when PrintList returns True. An
                    ' exception from PrintList propagates and leaves the list in place.
                    If PrintList(dv) Then
                        Utils.DeleteEtiqList()
                    End If
                End If
            End Using
        End Using
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Impression de la liste des étiquettes 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrintList(ByVal dv As C1DataView) As Boolean
        tr.TraceFunctionEntry(False)

        Try
            'Initialisation des variables
            Dim tmpFile As String = Application.StartupPath & "\Etiq\tmpFile"
            Dim dataDesc As String = My.Computer.FileSystem.ReadAllText(Me.etiqDescFileName)
            Dim dataFilled As String

            'Initialisation du fichier d'impression (tmpFile)
            My.Computer.FileSystem.CopyFile(Me.formatFileName, tmpFile, True)

            'Recherche si le paramétrage indique un groupe par magasin
            Dim lastMag As String = CStr(dv(0)(2))

            'Remplissage du fichier d'impression
            For i As Integer = 0 To dv.Count - 1
                With dv(i)
                    If lastMag <> CStr(.Item(2)) AndAlso slBase.defs.MyPoste.PrintEtiqGroupByMag Then
                        'Changement de magasin et en cours de création
                        lastMag = CStr(.Item(2))
                    End If

                    ' Builds one record from the description file, which is a composite format
                    ' string with placeholders {0} to {20}: {0} is column 18, {1} to {4} are
                    ' columns 2 to 5, {5} to {12} are columns 7 to 14, {13} and {14} are
                    ' columns 16 and 17, and {15} to {20} are columns 19 to 24. Columns 0, 1,
                    ' 6 and 15 are never passed. Literal braces in the description must be
                    ' doubled. Column 4 is zero-padded to six digits when numeric, so 42
                    ' becomes "000042". Each record is wrapped in braces and ends with CRLF.
                    dataFilled = "{" & String.Format(dataDesc, .Item(18), .Item(2), .Item(3),
                                                     String.Format("{0:000000}", .Item(4)), _
                                                     .Item(5), _
                                                     .Item(7), .Item(8), .Item(9), .Item(10), .Item(11), .Item(12), .Item(13), .Item(14), _
                                                     .Item(16), .Item(17), _
                                                     .Item(19), .Item(20), .Item(21), .Item(22), .Item(23), .Item(24)) _
                                          & "}" & vbCrLf
                    ' The single-to-double quote swap runs after formatting, so it also
                    ' changes quotes inside the data values. Records are appended after the
                    ' copied format header.
                    My.Computer.FileSystem.WriteAllText(tmpFile, dataFilled.Replace("'"c, """"c), True)
                End With

            Next

            'Impression de l'étiquette

            'Impression sur port com
            If slBase.defs.MyPoste.ProductEtiqFileFormatPort.ToUpper.StartsWith("COM") Then
                'Impression avec commande directe
                tr.TraceMsg(My.Resources.TxtImpressionSurPortDeCom & slBase.defs.MyPoste.ProductEtiqFileFormatPort, TraceLevel.Verbose)
                Dim printPort As IO.Ports.SerialPort = Nothing
                Try
                    'Ouverture du port et configuration
                    printPort = My.Computer.Ports.OpenSerialPort(slBase.defs.MyPoste.ProductEtiqFileFormatPort)
                    If printPort.IsOpen Then
                        'Chargement de la config d'impression lors de l'ouverture du port
                        With printPort
                            Dim cfg As New cCOMPortConfig(slBase.defs.MyPoste.ProductEtiqFileFormatPortConfig)
                            ' Settings are applied after the port is opened, and they come
                            ' from the station's port configuration string.
                            .BaudRate = cfg.BaudRate
                            .DataBits = cfg.DataBits
                            .StopBits = cfg.StopBits
                            .Parity = cfg.Parity
                            .Handshake = cfg.Handshake
                            ' Write throws once 1500 ms pass without sending. The catch turns
                            ' that into a message and returns False, so the pending list is
                            ' kept.
                            .WriteTimeout = 1500
                            .Encoding = System.Text.Encoding.Default
                        End With

                        printPort.Write(My.Computer.FileSystem.ReadAllText(tmpFile))
                    End If

                Catch ex As Exception
                    tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
                    ' The exit trace is written here because the Return skips the trace call
                    ' after the Try.
                    tr.TraceFunctionExit(False)
                    SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurDImpressionSurLePort10VerifiezQueLImprimanteEst, vbCrLf, slBase.defs.MyPoste.ProductEtiqFileFormatPort, ex.Message), My.Resources.TitleErreurDImpression, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False

                Finally
                    If printPort IsNot Nothing Then
                        printPort.Close()
                    End If

                End Try

            Else
                'Impression sur le port lpt
                tr.TraceMsg("Impression sur port lpt: " & slBase.defs.MyPoste.ProductEtiqFileFormatPort, TraceLevel.Verbose)
                Try
                    ' Quotes are stripped from the port name so it stays inside the quoted
                    ' redirection target.
                    Dim cmdLine As String = String.Format("{0}\cmd.exe /c type ""{1}"" > ""{2}""", Environment.GetFolderPath(Environment.SpecialFolder.System), tmpFile, slBase.defs.MyPoste.ProductEtiqFileFormatPort.Replace("""", ""))
                    tr.TraceMsg(cmdLine, TraceLevel.Verbose)
                    ' Shell does not wait, so only a failure to start cmd.exe reaches the
                    ' catch below. The copy to the port runs on its own after this call.
                    Shell(cmdLine, AppWinStyle.Hide, False, -1)

                Catch ex As Exception
                    tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
                    tr.TraceFunctionExit(False)
                    SyvozaMessage.Show(String.Format(My.Resources.ErrorErreurDImpressionSurLePort10VerifiezQueLImprimanteEst, vbCrLf, slBase.defs.MyPoste.ProductEtiqFileFormatPort, ex.Message), My.Resources.TitleErreurDImpression, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False

                End Try
            End If

            tr.TraceFunctionExit(True)
            Return True

        Catch ex As Exception
            tr.TraceMsg(cTools.GetFullExceptionText(ex), TraceLevel.Verbose)
            ' Every other failure, such as a missing template or a bad format string, is
            ' traced and re-raised with the original as inner exception.
            Throw New cTools.SyvozaException(My.Resources.TitleErreurDImpression, ex)
        End Try

    End Function

End Class
