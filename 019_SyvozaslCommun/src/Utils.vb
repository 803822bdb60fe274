' Static helpers shared by the till and central stations. They load access rights, resolve logo
' paths, decide price and supplier visibility, and call stored procedures for operation logging,
' filters, voucher numbering and EAN checks. They also round prices, compare version strings,
' export grids and voucher lines to files, style grids and tabs, queue labels and print pending
' messages. Most members read shared global state (MyPoste, the option managers, gAccessRights,
' gDBConfigMgr), so that state must be set up before they are called. Database work goes through a
' cProcExec or a short-lived dcCommunDataContext, each released by a Using block.
Imports Syvoza.slBase
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools

Imports System.IO
Imports System.Text

Imports C1.C1Preview
Imports C1.Win.C1FlexGrid

''' <summary>
''' The class cannot be inherited and its constructor is private, so it is never instantiated; every
''' member is Shared and works only on the global state and its arguments.
''' </summary>
Public NotInheritable Class Utils

    Private Sub New()
        MyBase.New()
    End Sub

#Region "Droit d'accès"

    ''' <summary>
    ''' Fills gAccessRights.PassTable and RightsTable from the GetAccess procedure when connected.
    ''' Offline, it registers only the administrator password and leaves RightsTable untouched.
    ''' </summary>
    Public Shared Sub LoadAccessRights()
        ' recupère les droits de tous les niveaux
        If gTxMgr.isConnected Then
            Dim ai As AccessLevel

            ' One command object is reused for every level: only the level input changes between
            ' Exec calls, and the password (8 characters) and rights outputs are read after each
            ' call.
            Using cp As New cProcExec("GetAccess")
                cp.AddParam("level", AccessLevel.Administrateur)
                cp.AddParam("password", "", 8, ParameterDirection.Output)
                cp.AddParam("rights", 0, ParameterDirection.Output)
                ' The administrator call stores only the password. No rights entry is added for
                ' that level, so RightsTable holds only the levels from Magasin to Logistique.
                cp.Exec()
                Dim levelPassword As String = cp.StrParamValue("password")
                ' When the procedure returns no administrator password, a fixed default is
                ' registered instead, so the administrator level always has a password entry.
                If (IsNothing(levelPassword)) Then
                    gAccessRights.PassTable.Add(AccessLevel.Administrateur, "Admin")
                Else
                    gAccessRights.PassTable.Add(AccessLevel.Administrateur, levelPassword)
                End If

                ' The loop depends on the AccessLevel enum values running contiguously from
                ' Magasin to Logistique; a level declared outside that range is never loaded.
                For ai = AccessLevel.Magasin To AccessLevel.Logistique
                    cp.ChangeParamValue("level", ai)
                    cp.Exec()
                    gAccessRights.RightsTable.Add(ai, cp.IntParamValue("rights"))
                    levelPassword = cp.StrParamValue("password")
                    ' For the other levels a missing password becomes an empty string rather than
                    ' a default.
                    If (IsNothing(levelPassword)) Then levelPassword = ""
                    gAccessRights.PassTable.Add(ai, levelPassword)
                Next
                ' recupère les droits particuliers aux caisses aux recap pour les autres droits
                If Not MyPoste Is Nothing Then
                    ' On a till station the connected path calls the Save routine for the recap
                    ' rights, while the offline path below calls the Load routine on the same
                    ' object.
                    If MyPoste.IsCaisse Then
                        gAccessRights.SaveCaisseRecapAccessRights()
                    End If
                End If

                cp.Dispose()
            End Using
        Else
            ' On est en mode hors connexion
            ' pas possible de vérifier les passwords avec GetRights, on force les droits Admin uniquement
            gAccessRights.PassTable.Add(AccessLevel.Administrateur, "Admin")
            If Not MyPoste Is Nothing Then
                If MyPoste.IsCaisse Then
                    gAccessRights.LoadCaisseRecapAccessRights()
                End If
            End If
        End If
    End Sub

#End Region

#Region "Logo"
    ''' <summary>
    ''' Remote stations, and stations with no image directory set, use an Images folder beside the
    ''' executable, created on first access. Otherwise the configured directory is returned as is,
    ''' without checking that it exists. MyPoste must not be Nothing here.
    ''' </summary>
    Public Shared ReadOnly Property ImageDirectory As String
        Get
            ' si logo path pas spécifié ou pas possible, on utilise directory de l'executable
            If MyPoste.IsDistant OrElse MyPoste.ImageDirectory Is Nothing OrElse MyPoste.ImageDirectory.Length = 0 Then
                If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath & "\Images") Then
                    My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Images")
                End If
                Return Application.StartupPath & "\Images"
            Else
                Return MyPoste.ImageDirectory
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the logo as an Image, or Nothing when there is no logo.jpg or it cannot be decoded.
    ''' Image.FromFile keeps the file open for the lifetime of the image, so the caller owns the
    ''' returned image and should dispose it.
    ''' </summary>
    Public Shared Function GetLogoImage() As Image
        Dim logoName As String = ImageDirectory + "\logo.jpg"
        Dim newLogo As String = ImageDirectory + "\logo.jpg.new"
        'on test s'il existe un nouveau logo, auquel cas on met a jour le logo
        If File.Exists(newLogo) Then
            If File.Exists(logoName) Then My.Computer.FileSystem.DeleteFile(logoName)
            My.Computer.FileSystem.RenameFile(newLogo, "logo.jpg")
        End If
        If File.Exists(logoName) Then
            Try
                Return Image.FromFile(logoName)
            Catch ex As Exception
                ' A decode failure is reported to the user and turned into Nothing instead of
                ' being rethrown, so callers only need to handle Nothing.
                SyvozaMessage.Show(My.Resources.UneErreurEstSurvenueLorsDuChargementDuLogo, My.Resources.VérifiezLeFormatDeVotreFichier & logoName, My.Resources.SyvozaCaisse)
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unlike GetLogoImage this returns the full path of logoTicket.bmp and leaves loading to the
    ''' caller; Nothing means there is no ticket image.
    ''' </summary>
    Public Shared Function GetTicketImage() As String
        Dim imageName As String = ImageDirectory + "\logoTicket.bmp"
        If File.Exists(imageName) Then
            Return imageName
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Droits sur PA"

    ''' <summary>
    ''' Purchase prices are visible only when all three hold: the admin options are loaded, the
    ''' station has the CalculPA right, and the current user has CalculAchats.
    ''' </summary>
    Public Shared Function CanViewPA() As Boolean
        Return (Not gAdminOptMgr Is Nothing AndAlso gAdminOptMgr.HasRight(PosteAccess.CalculPA) AndAlso gAccessRights.HasAccess(UserAccess.CalculAchats))
    End Function

    ''' <summary>
    ''' On a till, the user right Valeurs_1 can stand in for CalculAchats, provided the station
    ''' still has CalculPA. Elsewhere the result equals CanViewPA.
    ''' </summary>
    Public Shared Function CanViewPAMCaisse() As Boolean
        Return (Not gAdminOptMgr Is Nothing AndAlso (CanViewPA() OrElse (MyPoste.IsCaisse AndAlso _
                                                                           gAdminOptMgr.HasRight(PosteAccess.CalculPA) AndAlso _
                                                                           gAccessRights.HasAccess(UserAccess.Valeurs_1))))
    End Function
    ''' <summary>
    ''' Creating article prices needs everything CanViewPA needs plus the station right PADetaill.
    ''' </summary>
    Public Shared Function CanCreateArticlePrice() As Boolean
        Return (CanViewPA() AndAlso gAdminOptMgr.HasRight(PosteAccess.PADetaill))
    End Function

    ''' <summary>
    ''' A central station shows suppliers unless it holds the NoFourn restriction; a till shows them
    ''' only when the global ShowFourn option is on.
    ''' </summary>
    Public Shared Function CanShowFourn() As Boolean
        Return ((MyPoste.IsCentral AndAlso Not gAdminOptMgr.HasRight(PosteAccess.NoFourn)) OrElse _
                    (MyPoste.IsCaisse AndAlso gGlobalOptions.ShowFourn))
    End Function

    ''' <summary>
    ''' With no current station, or on a till, only the global CanUsePR option decides. Other
    ''' stations also need to be free of the NoPrix restriction.
    ''' </summary>
    Public Shared Function CanUsePR() As Boolean
        If MyPoste Is Nothing OrElse MyPoste.IsCaisse Then
            Return gGlobalOptions.CanUsePR
        Else
            Return (gGlobalOptions.CanUsePR AndAlso Not gAdminOptMgr.HasRight(PosteAccess.NoPrix))
        End If
    End Function

#End Region

#Region "Opérations"
    ''' <summary>
    ''' Writes one operation record through the LogOperation procedure. Besides the caller's values
    ''' it adds the station's central flag as lieu and its name as nomLieu, so MyPoste must be set.
    ''' </summary>
    Public Shared Sub LogOperation(ByVal idMag As Integer, ByVal operation As String, ByVal montant As Double, ByVal qtt As Decimal, ByVal typeOp As TypeOperation, ByVal idInterne As Integer, ByVal modifStock As Boolean, ByVal modifStat As Boolean)
        Using cp As New cProcExec("LogOperation")
            cp.AddParam("idMag", idMag)
            cp.AddParam("lieu", MyPoste.IsCentral)
            cp.AddParam("operation", operation)
            cp.AddParam("montant", montant)
            cp.AddParam("qtt", qtt)
            cp.AddParam("idInterne", idInterne)
            cp.AddParam("typeOp", typeOp)
            cp.AddParam("nomLieu", MyPoste.PosteName)
            cp.AddParam("modifStock", modifStock)
            cp.AddParam("modifStat", modifStat)
            cp.Exec()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the crit output of GetModCrit for one idMod; the trailing arguments set an empty
    ''' initial value and a 255 size for that output.
    ''' </summary>
    Public Shared Function GetModCrit(ByVal idMod As Integer) As String
        Return SqlUtils.ExecReturnProc("GetModCrit", "idMod", idMod, "crit", "", 255)
    End Function
#End Region

#Region "Filtres"
    ''' <summary>
    ''' Each filter table type maps to its own clearing procedure, which runs for the current
    ''' database user only. An unrecognised type throws SyvozaException before any database call is
    ''' made.
    ''' </summary>
    Public Shared Sub EmptyFilter(ByVal filter As FilterTableType)
        Dim proc As String = Nothing

        Select Case filter
            Case FilterTableType.CLIMAG
                proc = "EmptyCliMagFilter"
            Case FilterTableType.Client
                proc = "EmptyClientFilter"
            Case FilterTableType.Critere
                proc = "EmptyCritFilter"
            Case FilterTableType.Date
                proc = "EmptyDateFilter"
            Case FilterTableType.Magasin
                proc = "EmptyMagFilter"
            Case Else
                Throw New cTools.SyvozaException(String.Format(My.Resources.Filtre0NonReconnu, filter))
        End Select
        SqlUtils.ExecSimpleProc(proc, "uId", gDBConfigMgr.userId)
    End Sub

    ''' <summary>
    ''' The station id is passed only when a current station exists; otherwise the procedure runs
    ''' with just the filter type and user.
    ''' </summary>
    Public Shared Sub FillFullFilter(ByVal filter As FilterTableType)
        If MyPoste Is Nothing Then
            SqlUtils.ExecSimpleProc("FillFullFilter", "filterType", CInt(filter), "uId", gDBConfigMgr.userId)
        Else
            SqlUtils.ExecSimpleProc("FillFullFilter", "filterType", CInt(filter), "uId", gDBConfigMgr.userId, "idPoste", MyPoste.PosteId)
        End If
    End Sub

    ''' <summary>
    ''' Stores the start and end times as the current user's time filter through SetTimeFilter.
    ''' </summary>
    Public Shared Sub SaveTimeFilter(ByVal heureDebut As Date, ByVal heureFin As Date)
        Using cp = New cProcExec("SetTimeFilter")
            cp.AddParam("uid", gDBConfigMgr.userId)
            cp.AddParam("fromD", heureDebut)
            cp.AddParam("toD", heureFin)
            cp.Exec()
        End Using
    End Sub

    ''' <summary>
    ''' A date-range control is created only to reuse its Store logic for the given range, then
    ''' disposed; it is never shown.
    ''' </summary>
    Public Shared Sub StoreDateRange(ByVal dateDeb As Date, ByVal dateFin As Date)
        Using dr As ucDateRange = New ucDateRange()
            dr.StartDate(dateDeb)
            dr.EndDate(dateFin)
            dr.Store()
        End Using
    End Sub
#End Region

#Region "Caisse/Administration"
    ''' <summary>
    ''' Linear search of defs.listIntitules by ID; an unknown number gives Nothing rather than an
    ''' exception.
    ''' </summary>
    Public Shared Function GetIntitule(num As Integer) As String
        Dim li = defs.listIntitules.FirstOrDefault(Function(e) e.ID = num)
        If li Is Nothing Then
            Return Nothing
        End If
        Return li.Value
    End Function

    Public Shared Function HasPrinterInstalled() As Boolean
        Return (Printing.PrinterSettings.InstalledPrinters.Count <> 0)
    End Function

    ''' <summary>
    ''' A till is in demo mode by its cleaned station name, a central station by its raw station
    ''' name; each kind is tested only against its own reserved name.
    ''' </summary>
    Public Shared Function IsDemoMode() As Boolean
        Return ((MyPoste.IsCaisse AndAlso MyPoste.CleanPosteName = "DEMO_CAISSE") _
                OrElse (MyPoste.IsCentral AndAlso MyPoste.PosteName = "DEMO_DETAIL"))
    End Function

    ''' <summary>
    ''' An empty postal code returns Nothing without querying. Otherwise the first CodePostal row
    ''' with that exact code supplies the city, and no match also gives Nothing.
    ''' </summary>
    Public Shared Function GetCity(cp As String) As String
        If cp.Length <> 0 Then
            Using dc = New dcCommunDataContext(gDBConfigMgr.cxString)
                Dim ci As CodePostal = dc.CodePostal.FirstOrDefault(Function(c) c.code = cp)
                If ci IsNot Nothing Then
                    Return ci.ville
                End If
            End Using
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' False while the ticket options are not loaded, so this can be called before initialisation
    ''' finishes.
    ''' </summary>
    Public Shared Function UseFiscalPrinter() As Boolean
        If gTicketOptMgr Is Nothing Then
            Return False
        Else
            Return gTicketOptMgr.UseFiscalPrinter
        End If
    End Function

#End Region

    ''' <summary>
    ''' A shop in the blocked list gets an explanatory message and False; every other shop gets True
    ''' with no message.
    ''' </summary>
    Public Shared Function CanCreateCommandeInterne(idmag As Integer) As Boolean
        ' on vérifie que le magasin a toujours le droits d'avoir des commandes interne
        If gLstMagBloquesEnCommandeInterne.Contains(idmag) Then
            SyvozaMessage.Show(My.Resources.VotreCommandeNePeutÊtreHonorée,
                               My.Resources.VeuillezPrendreContactEnUrgenceAvecFabienneAu0148709794,
                               My.Resources.MessageCentralFenbero)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' dv only sets how many rows are checked. The shop id for row i comes from the shop selector's
    ''' selected list at the same index, so the view and the selection must be aligned. The message
    ''' shows once, at the first blocked shop.
    ''' </summary>
    Public Shared Function CanCreateCommandeInterne(ByVal dv As C1.Data.C1DataView) As Boolean
        ' on vérifie que tous les magasins ont toujours le droit d'avoir des commandes interne
        If gLstMagBloquesEnCommandeInterne.Count = 0 Then Return True
        For i As Integer = 0 To dv.Count - 1
            If gLstMagBloquesEnCommandeInterne.Contains(CType(gMagSelector.SelectedElemList()(i)("id"), Integer)) Then
                SyvozaMessage.Show(My.Resources.VotreCommandeNePeutÊtreHonorée,
                                   My.Resources.VeuillezPrendreContactEnUrgenceAvecFabienneAu0148709794,
                                   My.Resources.MessageCentralFenbero)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Without a destination, numbering is requested with idDest 0.
    ''' </summary>
    Public Shared Function CalculateNumBon(ByVal type As TypeNumerotationBon, ByVal idSrc As Integer) As Integer
        Return CalculateNumBon(type, idSrc, 0)
    End Function

    ''' <summary>
    ''' Asks GetNumBon for the next number of the given voucher type and source/destination pair.
    ''' When PrefixNumBon is on, the current year and month (yyyyMM) are written in front of that
    ''' number before it is returned.
    ''' </summary>
    Public Shared Function CalculateNumBon(ByVal type As TypeNumerotationBon, ByVal idSrc As Integer, ByVal idDest As Integer) As Integer
        Using cp As New cProcExec("GetNumBon")
            cp.AddParam("type", type)
            cp.AddParam("idSrc", idSrc)
            cp.AddParam("idDest", idDest)
            cp.AddParam("num", 0, ParameterDirection.Output)
            cp.Exec()
            If gGlobalOptions.PrefixNumBon Then
                Return String.Format("{0:yyyyMM}{1}", Now(), cp.IntParamValue("num"))
            Else
                Return cp.IntParamValue("num")
            End If
        End Using
    End Function


    ''' <summary>
    ''' These four classifiers overlap. CmdCentral is both an order and a supplier voucher,
    ''' CmdMagasin is both an order and a client voucher, BonConsign is both a supplier voucher and
    ''' a stock exit, and TransfSortie is both a client voucher and a stock exit.
    ''' </summary>
    Public Shared Function IsTypeBonCommande(ByVal typeDeBon As TypeBon) As Boolean

        Select Case typeDeBon
            Case TypeBon.CmdCentral, TypeBon.CmdCentralInterne, TypeBon.CmdMagasin
                Return True
        End Select
        Return False
    End Function

    Public Shared Function IsTypeBonFournisseur(ByVal typeDeBon As TypeBon) As Boolean
        Select Case typeDeBon
            Case TypeBon.CmdCentral, TypeBon.RecpMarchandise, TypeBon.BonConsign
                Return True
        End Select
        Return False
    End Function

    Public Shared Function IsTypeBonClient(ByVal typeDeBon As TypeBon) As Boolean
        Select Case typeDeBon
            Case TypeBon.BonLivraison, TypeBon.TransfSortie, TypeBon.CmdMagasin
                Return True
        End Select
        Return False
    End Function

    Public Shared Function IsTypeBonSortieStock(ByVal typeDeBon As TypeBon) As Boolean
        Select Case typeDeBon
            Case TypeBon.BonCasse, TypeBon.BonConsign, TypeBon.TransfSortie, TypeBon.BonInvendus
                Return True
        End Select
        Return False
    End Function

#Region "EnterEAN"

    ' Fonction d'input avec checks (via les DataView ou les listes de valeurs)
    Private Shared Function GetInputCheck(ByVal title As String, ByVal maxSize As Integer,
                                          ByVal dv As C1.Data.C1DataView, ByVal lst As List(Of String), ByVal defaultValue As String) As String
        ' Prompts until the user either cancels, which gives Nothing, or enters a value not
        ' already present in the view or list. Trimmed input is tested; the list is searched with
        ' the lowercased value, so it must hold lowercase entries, and the view is searched
        ' through Find on its sort key.
        Dim s As String = defaultValue
        Dim errorStr As String = ""
        Using frm As New frmEnterName
            frm.MaxSize = maxSize
            Do
                ' When the dialog is shown again, it carries the previous entry and the error
                ' text, so the user corrects the value instead of retyping it.
                If frm.ShowDialog(title, errorStr, s) <> Windows.Forms.DialogResult.OK Then
                    s = Nothing
                    Exit Do
                End If
                s = frm.Result.Trim

                If dv Is Nothing Then
                    If Not lst.Contains(s.ToLower) Then Exit Do
                Else
                    If dv.Find(s) < 0 Then Exit Do
                End If
                errorStr = My.Resources.TxtError
            Loop
            GetInputCheck = s
        End Using
    End Function

    ''' <summary>
    ''' The four public overloads pick either a data view or a list as the duplicate source, passing
    ''' Nothing for the other, and default the initial value to an empty string.
    ''' </summary>
    Public Shared Function GetInputCheck(ByVal title As String, ByVal maxSize As Integer, ByVal dv As C1.Data.C1DataView, ByVal defaultValue As String) As String
        Return GetInputCheck(title, maxSize, dv, Nothing, defaultValue)
    End Function

    Public Shared Function GetInputCheck(ByVal title As String, ByVal maxSize As Integer, ByVal dv As C1.Data.C1DataView) As String
        Return GetInputCheck(title, maxSize, dv, Nothing, "")
    End Function

    Public Shared Function GetInputCheck(ByVal title As String, ByVal maxSize As Integer, ByVal lst As List(Of String), ByVal defaultValue As String) As String
        Return GetInputCheck(title, maxSize, Nothing, lst, defaultValue)
    End Function

    Public Shared Function GetInputCheck(ByVal title As String, ByVal maxSize As Integer, ByVal lst As List(Of String)) As String
        Return GetInputCheck(title, maxSize, Nothing, lst, "")
    End Function

    Public Shared Function EnterEAN(ByVal color As String, ByVal size As String, ByVal extendedDuplicateList As List(Of String)) As String
        Return EnterEAN(color, size, "", extendedDuplicateList)
    End Function

    Public Shared Function EnterEAN(ByVal color As String, ByVal size As String, ByVal currentCode As String) As String
        Return EnterEAN(color, size, currentCode, Nothing)
    End Function

    ''' <summary>
    ''' Shows the EAN entry form for a colour/size pair. The form's result is returned on OK and
    ''' Nothing on any other outcome. extendedDuplicateList can be Nothing, as the three-string
    ''' overload passes.
    ''' </summary>
    Public Shared Function EnterEAN(ByVal color As String, ByVal size As String, ByVal currentCode As String, ByVal extendedDuplicateList As List(Of String)) As String
        Using frm As New frmEnterEAN
            If frm.ShowDialog(color, size, currentCode, extendedDuplicateList) = Windows.Forms.DialogResult.OK Then
                Return frm.Result
            Else
                Return Nothing
            End If
        End Using
    End Function

    ''' <summary>
    ''' Builds an EAN from an internal id combined with the global IdEAN option, through
    ''' cTools.BuildEAN.
    ''' </summary>
    Public Shared Function BuildEAN(id As Long) As String
        Return cTools.BuildEAN(id, gGlobalOptions.IdEAN)
    End Function

    <Obsolete("Cette méthode ne fait la vérification que dans la table article. Devrait être remplacée par EANExists ou CheckEAN")>
    Public Shared Function CheckDuplicateEAN(ByVal EAN As String) As Long
        Using spc = New cProcExec("CheckDuplicateEAN")
            spc.AddParam("codeEAN", EAN)
            spc.AddParam("idArt", CType(0, Long), ParameterDirection.Output)
            spc.Exec()
            Return spc.LngParamValue("idArt")
        End Using
    End Function

    ''' <summary>
    ''' The EANExists procedure signals a match through its integer return value; any non-zero value
    ''' counts as existing.
    ''' </summary>
    Public Shared Function EANExists(ByVal EAN As String) As Boolean
        Using spc = New cProcExec("EANExists")
            spc.AddParam("code", EAN)
            spc.AddIntReturnValue
            spc.Exec()
            Return spc.IntReturnValue <> 0
        End Using
    End Function

    ''' <summary>
    ''' With the FreeEanCode option on, every code is accepted and cTools.CheckEAN is not called.
    ''' </summary>
    Public Shared Function CheckSyvozaEAN(EAN As String) As Boolean
        If gGlobalOptions.FreeEanCode Then
            Return True
        End If
        Return cTools.CheckEAN(EAN)
    End Function

    ''' <summary>
    ''' Returns Nothing when the code is acceptable, otherwise a French error text. Checks run
    ''' cheapest first: empty, then format, then existence in the database, so the query runs only
    ''' for well-formed codes. With allowNull set, an empty code is accepted.
    ''' </summary>
    Public Shared Function CompleteCheckEAN(ByVal EAN As String, Optional allowNull As Boolean = False) As String
        If String.IsNullOrEmpty(EAN) Then
            If allowNull Then
                Return Nothing
            Else
                Return "Code vide"
            End If
        End If
        If Not CheckSyvozaEAN(EAN) Then
            Return "Ce code EAN est invalide"
        End If
        If EANExists(EAN) Then
            Return "Ce code EAN existe déjà dans la base"
        End If
        Return Nothing
    End Function

#End Region

#Region "Code article"
    ''' <summary>
    ''' Classifies a scanned code by length. Eight or more characters is an EAN: it goes into
    ''' codeEAN and the id is -1. A shorter code is the internal id itself, converted from the
    ''' string. For example, "12345" gives 12345 with an empty codeEAN.
    ''' </summary>
    Public Shared Function GetIdArtFromCode(ByVal code As String, ByRef codeEAN As String) As Long
        If code.Length >= 8 Then
            codeEAN = code
            Return -1
        Else
            codeEAN = ""
            Return code
        End If
    End Function

    ''' <summary>
    ''' Prompts for a barcode of up to 13 characters until a known article is found or the user
    ''' cancels. Comparing a String with Nothing in VB is also true for an empty string, so an empty
    ''' entry ends the loop like a cancel.
    ''' </summary>
    Public Shared Function GetCode(ByRef idArt As Long, ByRef codeEAN As String) As Boolean
        Do
            Dim s As String = cTools.GetInput(My.Resources.EntrezLeCodeBarre, 13)
            If s = Nothing Then
                Return False
            End If
            ' The input must be all digits before CheckCode is tried, because CheckCode converts
            ' it with CLng.
            If cTools.IsInteger(s) AndAlso CheckCode(s, idArt, codeEAN) Then
                Return True
            End If
            SyvozaMessage.Show(My.Resources.CodeInvalide, My.Resources.TxtErreur)
        Loop
    End Function

    ''' <summary>
    ''' First fills idArt and codeEAN from the code's length, then looks for an article whose id or
    ''' EAN equals the code and overwrites both with that article's values. When nothing matches it
    ''' returns False and leaves the length-based values in place.
    ''' </summary>
    Public Shared Function CheckCode(ByVal codeB As String, ByRef idArt As Long, ByRef codeEAN As String) As Boolean
        idArt = GetIdArtFromCode(codeB, codeEAN)
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString)
            Dim res = (From a In dc.Articles
                      Where a.id = CLng(codeB) Or a.codeB_EAN = codeB
                      Select a.id, a.codeB_EAN).FirstOrDefault

            If res Is Nothing Then
                Return False
            End If

            idArt = res.id
            codeEAN = res.codeB_EAN
            Return True
        End Using
    End Function

    ''' <summary>
    ''' Same lookup as CheckCode, run against the Colis table instead of the article table.
    ''' </summary>
    Public Shared Function CheckCodeColis(ByVal codeB As String, ByRef idArt As Long, ByRef codeEAN As String) As Boolean
        idArt = GetIdArtFromCode(codeB, codeEAN)
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString)
            Dim res = (From a In dc.Colis
                      Where a.id = CLng(codeB) Or a.codeB_EAN = codeB
                      Select a.id, a.codeB_EAN).FirstOrDefault

            If res Is Nothing Then
                Return False
            End If

            idArt = res.id
            codeEAN = res.codeB_EAN
            Return True
        End Using
    End Function

#End Region

#Region "Arrondi"
    ''' <summary>
    ''' Rounds a price according to a rounding type and direction. A type or direction that no case
    ''' matches ends the function without a Return, so it yields the Double default 0. Math.Round
    ''' here uses .NET's default to-even rule for midpoints, so with the Unité type and Auto, 12.5
    ''' gives 12 and 13.5 gives 14.
    ''' </summary>
    Public Shared Function ComputeArrondiValue(ByVal val As Double, ByVal _type As TypeArrondi, ByVal _sens As SensArrondi, ByVal _unite As Integer) As Double
        Select Case _type
            Case TypeArrondi.NoArrondi
                Return Math.Round(val, 2)
            Case TypeArrondi.Mezzo
                Select Case _sens
                    Case SensArrondi.Auto
                        ' Rounds to the nearest half unit using the cents. For 12.30 the cents are
                        ' 30, between 25 and 75, so the result is 12.5. For 12.20 it is 12, and
                        ' for 12.80 it is 13.
                        Dim dec = Math.Round((val Mod 1) * 100)
                        If dec <= 25 Then
                            Return Math.Floor(val)
                        ElseIf dec >= 75 Then
                            Return Math.Ceiling(val)
                        End If
                        Return Math.Floor(val) + 0.5
                    Case SensArrondi.Bas
                        ' Cents are truncated, so a fraction under one cent (12.004) goes down to
                        ' the unit. 12.49 gives 12 and 12.60 gives 12.5.
                        Dim dec = Math.Floor((val Mod 1) * 100)
                        If dec = 0 Then Return Math.Floor(val)
                        If dec < 50 Then Return Math.Floor(val)
                        Return Math.Floor(val) + 0.5
                    Case SensArrondi.Haut
                        ' Rounds up to the next half unit, and a whole value is kept as is. 12.10
                        ' gives 12.5, 12.50 stays 12.5, 12.70 gives 13, and 12.00 stays 12.
                        Dim dec = Math.Ceiling((val Mod 1) * 100)
                        If dec = 0 Then Return val
                        If dec <= 50 Then Return Math.Floor(val) + 0.5
                        Return Math.Floor(val) + 1
                End Select
            Case TypeArrondi.Decimal
                Select Case _sens
                    Case SensArrondi.Auto
                        Return Math.Round(val, 1)
                    Case SensArrondi.Bas
                        ' Scaling by 10 before Floor or Ceiling moves to the tenth below or above:
                        ' 12.34 gives 12.3 going down and 12.4 going up.
                        Return Math.Floor(val * 10) / 10
                    Case SensArrondi.Haut
                        Return Math.Ceiling(val * 10) / 10
                End Select
            Case TypeArrondi.Unité
                Select Case _sens
                    Case SensArrondi.Auto
                        Return Math.Round(val)
                    Case SensArrondi.Bas
                        Return Math.Floor(val)
                    Case SensArrondi.Haut
                        Return Math.Ceiling(val)
                End Select
            Case TypeArrondi.Pack
                Select Case _sens
                    Case SensArrondi.Auto
                        ' Makes the result end in the digit _unite, in steps of 10. With _unite 9
                        ' and 123: (123 - 9) / 10 = 11.4, so Auto and Bas give 119 and Haut gives
                        ' 129.
                        Return Math.Round((val - _unite) / 10) * 10 + _unite
                    Case SensArrondi.Bas
                        Return Math.Floor((val - _unite) / 10) * 10 + _unite
                    Case SensArrondi.Haut
                        Return Math.Ceiling((val - _unite) / 10) * 10 + _unite
                End Select
            Case TypeArrondi.Bizz
                Select Case _sens
                    Case SensArrondi.Auto
                        ' Rounds to the nearest multiple of 5 using the remainder modulo 10. For
                        ' 123 the remainder is 3, so the result is 125. For 121 it is 120, and for
                        ' 128 it is 130.
                        Dim dec = val Mod 10
                        If dec <= 2.5 Then
                            Return Math.Floor(val / 10) * 10
                        ElseIf dec >= 7.5 Then
                            Return Math.Ceiling(val / 10) * 10
                        Else
                            Return Math.Floor(val / 10) * 10 + 5
                        End If
                    Case SensArrondi.Bas
                        ' Rounds down to a multiple of 5 from the whole part of the remainder: 127
                        ' gives 125 and 124.9 gives 120.
                        If Math.Floor(val Mod 10) < 5 Then
                            Return Math.Floor(val / 10) * 10
                        Else
                            Return Math.Floor(val / 10) * 10 + 5
                        End If
                    Case SensArrondi.Haut
                        ' Exact tens are kept. Otherwise the value goes up to the next multiple of
                        ' 5: 121 gives 125, 126 gives 130, and 125 stays 125.
                        If val Mod 10 = 0 Then Return val
                        If Math.Ceiling(val Mod 10) <= 5 Then
                            Return Math.Floor(val / 10) * 10 + 5
                        Else
                            Return Math.Ceiling(val / 10) * 10
                        End If
                End Select
        End Select
    End Function
#End Region

#Region "Version"

    ''' <summary>
    ''' Returns the difference of the two encoded versions, so callers should use only its sign. For
    ''' example, 1.2.3 gives 10203 and 1.10.0 gives 11000, so the result is negative. When either
    ''' version is malformed, a message is shown and 0 is returned, which reads as equal.
    ''' </summary>
    Public Shared Function CompareVersion(ByVal v1 As String, ByVal v2 As String) As Integer
        ' Both '.' and ',' are accepted as separators, so "1,2,3" and "1.2.3" compare as equal.
        Dim tv1 As String() = v1.Split(New Char() {"."c, ","c})
        Dim tv2 As String() = v2.Split(New Char() {"."c, ","c})
        Dim i1 As Integer = GetVersion(tv1)
        If i1 = -1 Then
            SyvozaMessage.Show(My.Resources.FormatDeNuméroDeVersion1Invalide & v1 & My.Resources.ContactezSyvoza, My.Resources.TxtAttention, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End If
        Dim i2 As Integer = GetVersion(tv2)
        If i2 = -1 Then
            SyvozaMessage.Show(My.Resources.FormatDeNuméroDeVersion2Invalide & v2 & My.Resources.ContactezSyvoza, My.Resources.TxtAttention, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End If
        Return i1 - i2
    End Function

    ''' <summary>
    ''' A version must have exactly three integer parts; anything else gives -1, which
    ''' CompareVersion treats as invalid. The parts are weighted 10000, 100 and 1.
    ''' </summary>
    Private Shared Function GetVersion(ByVal verTable() As String) As Integer
        If verTable.Length <> 3 Then Return -1

        For i = 0 To 2
            If Not cTools.IsInteger(verTable(i)) Then Return -1
        Next
        Return CInt(verTable(0)) * 10000 + CInt(verTable(1)) * 100 + CInt(verTable(2))
    End Function

    ''' <summary>
    ''' Reads the schema version from GetDBVersion on each access. If the call fails, the user is
    ''' told the database is not initialised and the process ends with exit code 1.
    ''' </summary>
    Public Shared ReadOnly Property DBVersion() As Integer
        Get
            Try
                Using cp = New cProcExec("GetDBVersion")
                    cp.AddParam("version", CType(0, Integer), ParameterDirection.Output)
                    cp.Exec()
                    DBVersion = cp.IntParamValue("version")
                End Using
            Catch ex As Exception
                SyvozaMessage.Show(My.Resources.LaBaseDeDonnéesNEstPasCorrectementInitialisée, My.Resources.UtilisezLOutilDAdministrationPourLaConfigurer, My.Resources.ErreurFatale, , MessageBoxIcon.Error)
                Environment.Exit(1)
                Return 0
            End Try

        End Get
    End Property

#End Region

    ''' <summary>
    ''' Exporte la grille d'inventaire sur fichier
    ''' (the handheld terminal's PHL file, in the station's inventory format; called by 001
    ''' frmReassort, 011 frmInvent and frmArticleRecherche; the first commit named it
    ''' ExportToPRIDETIX, which nothing called). selCol: -1 every row, else the check column.
    ''' </summary>
    Public Shared Sub ExportToPHL(ByVal fg As C1FlexGrid, ByVal firstRow As Integer, ByVal lastRow As Integer, ByVal colArt As Integer, ByVal colQtt As Integer,
                                   Optional fileName As String = Nothing, Optional ByVal selCol As Integer = -1, Optional ByVal OnlyQttPos As Boolean = False,
                                   Optional ByVal SkipDivers As Boolean = False)
        Dim i As Integer
        Dim line As String
        ' A non-empty per-station inventory format wins over the global default; the chosen format
        ' decides both the save dialog and the layout of every line.
        Using format As New cFormatInventaire()
            ' Format d'inventaire par défaut
            If MyPoste.FormatInventaire = "" Then
                format.Initialize(defs.gGlobalOptions.FormatInventaire)
            Else
                ' Format d'inventaire par poste
                format.Initialize(MyPoste.FormatInventaire)
            End If

            ' When no file name is given, the user picks one through the format's own save dialog.
            ' A cancelled dialog leaves the name Nothing and nothing is written.
            If fileName Is Nothing Then
                fileName = format.SelectSaveFile()
            End If

            If Not fileName Is Nothing Then
                Try
                    ' The file is overwritten, not appended to.
                    Using sw As StreamWriter = New System.IO.StreamWriter(fileName, False)
                        For i = firstRow To lastRow
                            ' A row is exported only if it passes three filters: its check column
                            ' is ticked, or selCol is -1; its quantity is positive, when
                            ' OnlyQttPos is set; and its article id is not 0, when SkipDivers is
                            ' set.
                            If (selCol = -1 OrElse CType(fg(i, selCol), Boolean)) AndAlso
                                (Not OnlyQttPos OrElse CDec(fg(i, colQtt)) > 0) AndAlso
                                (Not SkipDivers OrElse CLng(fg(i, colArt)) <> 0) Then
                                line = format.FormatLine(CLng(fg(i, colArt)), CDec(fg(i, colQtt)))
                                sw.WriteLine(line)
                            End If
                        Next
                    End Using
                Catch ex As Exception
                    ' A write error, such as a file locked by another program, is shown with the
                    ' exception text and not rethrown. Lines written before the error stay in the
                    ' file.
                    SyvozaMessage.Show(My.Resources.TxtErreurDÉcritureDuFichierVérifiezQueLeFichierNEstPasOuvertDansUneAutreApplication, ex.Message, My.Resources.Exportation, , MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Exports a voucher's article lines as a semicolon-separated text file chosen by the user.
    ''' Order vouchers read ListBCLines and every other type reads ListBLLines.
    ''' </summary>
    Public Shared Sub ExportArticlesBon(ByVal idBon As Integer, ByVal typeDeBon As TypeBon)
        Dim fName = cTools.GetSaveFileName(My.Resources.FichierCvsCsvCsv, My.Resources.SélectionDuFichierDExportation)
        If Not fName Is Nothing Then
            Dim res = New StringBuilder("Num;Code EAN;Modèle;Catégorie;Sous Cat.;Observation;Couleur;Taille;Longueur;Quantité;P.A. brut;P.V.;P.A. Net")
            res.AppendLine()
            Dim line As New cStringSeparator(";")

            Dim proc As String
            If IsTypeBonCommande(typeDeBon) Then
                proc = "ListBCLines"
            Else
                proc = "ListBLLines"
            End If
            Using scp As New cProcExec(proc)
                scp.AddParam("id", idBon)
                Dim dr = scp.ExecReader()
                ' Maps each of the 13 header columns to a reader column. Reader column 14 is
                ' inserted after column 4 to fill the Observation header, so the two lists must
                ' stay the same length and order.
                Dim lstIndex As New List(Of Integer)({0, 1, 2, 3, 4, 14, 5, 6, 7, 8, 9, 10, 11})
                While dr.Read
                    For Each index As Integer In lstIndex
                        line.AddElementFormat("{0}", dr.GetValue(index))
                    Next
                    res.AppendLine(line.Build())
                    ' The separator builder is cleared after each row, so each line holds only
                    ' that row's fields.
                    line.Clean()
                End While
                dr.Close()
            End Using
            ' The whole file is built in memory and written once, replacing any existing content.
            My.Computer.FileSystem.WriteAllText(fName, res.ToString(), False)

        End If
    End Sub

#Region "Visual Style"
    ''' <summary>
    ''' Only the three Office 2007 ribbon styles are mapped. For any other style the grid keeps its
    ''' styles, apart from the fixed-cell text colour set at the end. GrandTotal and Subtotal0 to
    ''' Subtotal3 are the grid's subtotal styles, recoloured to match the theme.
    ''' </summary>
    Public Shared Sub SetGridVisualStyle(ByVal fg As C1FlexGrid)
        Select Case gVisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                fg.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
                fg.Styles.EmptyArea.BackColor = Color.Gray
                fg.Styles.Highlight.BackColor = Color.DimGray
                fg.Styles.Focus.BackColor = Color.DimGray
                fg.Styles.Highlight.ForeColor = Color.White
                fg.Styles.Focus.ForeColor = Color.White

                fg.Styles.Item("GrandTotal").BackColor = Color.FromArgb(64, 64, 64)
                fg.Styles.Item("GrandTotal").ForeColor = Color.White

                fg.Styles.Item("Subtotal0").BackColor = Color.Gray
                fg.Styles.Item("Subtotal0").ForeColor = Color.White
                fg.Styles.Item("Subtotal1").BackColor = Color.Silver
                fg.Styles.Item("Subtotal2").BackColor = Color.FromArgb(164, 164, 164)
                fg.Styles.Item("Subtotal3").BackColor = Color.Gainsboro

            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                fg.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
                fg.Styles.EmptyArea.BackColor = Color.FromArgb(122, 150, 223)
                fg.Styles.Highlight.BackColor = Color.CornflowerBlue
                fg.Styles.Focus.BackColor = Color.CornflowerBlue
                fg.Styles.Item("GrandTotal").BackColor = Color.RoyalBlue
                fg.Styles.Item("Subtotal0").BackColor = Color.SkyBlue
                fg.Styles.Item("Subtotal1").BackColor = Color.LightBlue
                fg.Styles.Item("Subtotal2").BackColor = Color.FromArgb(212, 226, 225)
                fg.Styles.Item("Subtotal3").BackColor = Color.LightCyan


            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                fg.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
                fg.Styles.EmptyArea.BackColor = Color.LightGray
                fg.Styles.Highlight.BackColor = Color.Silver
                fg.Styles.Highlight.ForeColor = Color.Black
                fg.Styles.Focus.BackColor = Color.Silver
                fg.Styles.Item("GrandTotal").BackColor = Color.Gray
                fg.Styles.Item("Subtotal0").BackColor = Color.DarkGray
                fg.Styles.Item("Subtotal1").BackColor = Color.FromArgb(200, 200, 200)
                fg.Styles.Item("Subtotal2").BackColor = Color.LightGray
                fg.Styles.Item("Subtotal3").BackColor = Color.Gainsboro

        End Select
        fg.Styles.Item("Fixed").ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Gives the docking tab the same Office 2007 theme as the ribbon and a matching background;
    ''' other ribbon styles leave the tab untouched.
    ''' </summary>
    Public Shared Sub SetTabVisualStyle(ByVal tab As C1.Win.C1Command.C1DockingTab)
        Select Case gVisualStyle
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Black
                tab.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Black
                tab.BackColor = Color.DarkGray
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Blue
                tab.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
                tab.BackColor = Color.FromArgb(192, 192, 255)
            Case C1.Win.C1Ribbon.VisualStyle.Office2007Silver
                tab.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Silver
                tab.BackColor = Color.WhiteSmoke
        End Select
    End Sub
#End Region

#Region "Étiquette"

    ''' <summary>
    ''' Queues labels for a voucher's lines through a procedure chosen by voucher type; unsupported
    ''' types throw SyvozaException. Returns the number of labels added, and reports it to the user
    ''' when displayMessage is set.
    ''' </summary>
    Public Shared Function PrintEtiquette(ByVal typeDeBon As TypeBon, ByVal idBon As Integer,
                                          ByVal displayMessage As Boolean) As Integer
        Dim proc As String = Nothing
        Select Case typeDeBon
            Case TypeBon.CmdCentral, TypeBon.CmdCentralInterne
                proc = "PrintBCEtiq"
            Case TypeBon.BonLivraison, TypeBon.InventaireTournant, TypeBon.RecpMarchandise, TypeBon.CmdMagasin, TypeBon.BonConsign, TypeBon.TransfSortie
                proc = "PrintBLEtiq"
            Case TypeBon.Inventaire
                proc = "PrintRetroEtiq"
            Case Else
                Throw New cTools.SyvozaException(String.Format(My.Resources.TypeDeBonNonTraitéPourLesEtiquettes01, CInt(typeDeBon), typeDeBon))
        End Select

        Dim number As Integer

        Using spc As New cProcExec(proc)
            spc.AddParam("idBon", idBon)
            spc.AddParam("idPoste", MyPoste.PosteId)
            spc.AddParam("cnt", CType(0, Decimal), ParameterDirection.Output)
            spc.Exec()
            ' The count comes back as a Decimal output; Convert.ToInt32 rounds it to the nearest
            ' integer, with midpoints to even.
            number = Convert.ToInt32(spc.DecParamValue("cnt"))
        End Using
        If displayMessage Then
            SyvozaMessage.Show(number & My.Resources.ÉtiquettesOntÉtéAjoutéesÀLaListeDesÉtiquettesÀImprimer, My.Resources.GestionDesÉtiquettes, , MessageBoxIcon.Information)
        End If

        Return number
    End Function
#End Region

#Region "Grid"

    ''' <summary>
    ''' Auto-sizes the columns, then changes the width of column col so that the visible columns
    ''' fill the grid's width minus 5 pixels. With 620 pixels of visible columns and a 600 pixel
    ''' grid, the column loses 25 pixels; a narrower total widens it instead.
    ''' </summary>
    Public Shared Sub AdjustGridOnCol(ByVal fg As C1FlexGrid, ByVal col As Integer)
        fg.AutoSizeCols()
        Dim totSize As Integer

        For i As Integer = 0 To fg.Cols.Count - 1
            If fg.Cols(i).Visible Then
                totSize = totSize + fg.Cols(i).WidthDisplay
            End If
        Next
        fg.Cols(col).Width -= (totSize - fg.Bounds.Width + 5)
    End Sub

    ''' <summary>
    ''' Adds factor points to the font of every cell style, keeping name and style; a negative
    ''' factor shrinks the text. Columns and rows are then auto-sized to the new text.
    ''' </summary>
    Private Shared Sub ChangeGridFont(ByVal fg As C1FlexGrid, ByVal factor As Integer)
        For Each s As C1.Win.C1FlexGrid.CellStyle In fg.Styles
            s.Font = New Font(s.Font.Name, s.Font.Size + factor, s.Font.Style)
        Next
        fg.AutoSizeCols()
        fg.AutoSizeRows()
    End Sub

#End Region

#Region "Cryptage"

    ''' <summary>
    ''' The XML is written in plain text first and then encrypted in place, so the file ends up
    ''' encrypted.
    ''' </summary>
    Public Shared Sub WriteCryptedXML(ByVal DS As C1.Data.C1DataSet, ByVal fileName As String)
        DS.WriteXml(fileName)
        cTools.EncryptFile(fileName)
    End Sub

    ''' <summary>
    ''' Decrypts the file in place, reads it, then encrypts it again, so the file is left encrypted
    ''' after a successful read.
    ''' </summary>
    Public Shared Sub ReadCryptedXML(ByVal DS As C1.Data.C1DataSet, ByVal fileName As String)
        cTools.DecryptFile(fileName)
        DS.ReadXml(fileName)
        cTools.EncryptFile(fileName)
    End Sub
#End Region

#Region "Messagerie"
    ''' <summary>
    ''' Sender id 0 is the administrator. An id with no station row shows question marks and is also
    ''' typed Admin. A station with no shop id is a Detail sender, otherwise a Caisse sender.
    ''' </summary>
    Public Shared Sub GetMessageSenderInfo(ByVal idSender As Integer, ByRef name As String, ByRef typeS As TypeEmetteurEnum)
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString)

            If idSender = 0 Then
                name = "Administrateur"
                typeS = TypeEmetteurEnum.Admin
            Else
                Dim p = dc.Postes.FirstOrDefault(Function(f) f.id = idSender)
                If p Is Nothing Then
                    name = "?????"
                    typeS = TypeEmetteurEnum.Admin
                Else
                    name = p.description
                    If p.idMag Is Nothing Then
                        typeS = TypeEmetteurEnum.Detail
                    Else
                        typeS = TypeEmetteurEnum.Caisse
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Prints this station's unread messages still flagged for printing, either as A4 documents or
    ''' on the ticket printer, and clears mustPrint on each one printed. All flag changes are saved
    ''' by a single SubmitChanges at the end.
    ''' </summary>
    Public Shared Sub PrintPendingMessages()
        Dim emetteur As String = ""
        Dim type As TypeEmetteurEnum
        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString)

            ' The query runs lazily when it is enumerated. Entities read in the loop are tracked
            ' by the same context, so setting mustPrint on them is what SubmitChanges later saves.
            Dim messages = From m In dc.Message
                           Where m.lu = False AndAlso m.mustPrint = True AndAlso m.idPosteDest = MyPoste.PosteId

            If MyPoste.AutoPrintMessageA4 Then
                For Each msg In messages
                    Using sp As New CGridPrinter
                        sp.AddTitle(msg.title)
                        sp.DefaultLineSpacing = "1mm"

                        ' Header table of two rows: reception date in the first, sender name in
                        ' the second, with labels in a first column 15% wide.
                        Dim rt As RenderTable = sp.PrepareHeaderTable()
                        rt.Cols.Count = 2
                        rt.Cols(0).Width = New Unit("15%parent")
                        sp.AddTableText(rt, 0, 0, My.Resources.ReçuLe, CGridPrinter.PrintStyleEnum.Bold)
                        sp.AddTableText(rt, 0, 1, CStr(msg.dateMsg), CGridPrinter.PrintStyleEnum.None)

                        GetMessageSenderInfo(msg.idPosteSend, emetteur, type)
                        sp.AddTableText(rt, 1, 0, My.Resources.TxtDe, CGridPrinter.PrintStyleEnum.Bold)
                        sp.AddTableText(rt, 1, 1, emetteur, CGridPrinter.PrintStyleEnum.None)
                        sp.AddElement(rt)
                        sp.AddText("")

                        sp.AddText(msg.message)
                        sp.LaunchPrintDoc(My.Resources.Messagerie, MyPoste.DispPrintPrev)
                    End Using
                    ' The flag is cleared only after LaunchPrintDoc returns; an exception in that
                    ' path aborts the method before SubmitChanges.
                    msg.mustPrint = False
                Next
            Else
                For Each msg In messages
                    ' A new ticket printer object is opened for each message, so the open check
                    ' and the error display happen per message.
                    Using cpr As New cTicketPrinter
                        If Not cpr.IsOpen() Then
                            cTicketPrinter.DisplayPrinterError()
                            ' Leaving the loop here still saves the messages already printed in
                            ' this loop.
                            Exit For
                        End If

                        If Utils.UseFiscalPrinter Then
                            ' On a fiscal printer the ticket is switched to non-fiscal mode,
                            ' because a message is not a sale.
                            cpr.SetFiscalTicketMode(EpsonFiscalTicketMode.NonFiscal, False)
                        End If

                        ' On a printer error the message stays pending and is not marked as
                        ' printed.
                        Try
                            cpr.PrintLn(My.Resources.Message, TicketLineMode.EMPHASIZED Or TicketLineMode.CENTER)
                            cpr.LineFeed()
                            cpr.PrintLn(My.Resources.RecuLe & CStr(msg.dateMsg), TicketLineMode.EMPHASIZED)
                            GetMessageSenderInfo(msg.idPosteSend, emetteur, type)
                            cpr.PrintLn(My.Resources.De & emetteur, TicketLineMode.EMPHASIZED)
                            cpr.LineFeed()
                            cpr.PrintLn(msg.title)
                            cpr.LineFeed()
                            cpr.PrintLn(msg.message)
                            cpr.EndTicket()
                        Catch ex As Exception
                            Continue For
                        End Try
                    End Using
                    msg.mustPrint = False
                Next
            End If
            dc.SubmitChanges()
        End Using
    End Sub
#End Region



End Class
