' Manages the loyalty-card client attached to the current sale: it finds or confirms a card, keeps
' that client's name, phone and mail, and prints the card section of a receipt or an A4 page.
' RechFidel drives the search dialog, SelectFidel narrows the cards by the typed criteria, and
' DisplayClientInfo shows the chosen card and sets the client fields. The sale lines given through
' SetData are shared with the info dialog, and RollbackArtList resets their remise whenever that
' dialog is left without confirming. The ucBaseFidel model created in the constructor supplies the
' formula settings and the ticket texts.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Linq
Imports System.ComponentModel
Imports System.Windows.Forms

Imports C1.Win.C1FlexGrid

Imports Syvoza.slCommun
Imports Syvoza.slBase
Imports Syvoza.slConnect

Imports Syvoza.slTools

Public Class cFidelMgr
    Implements System.IDisposable

    ''' <summary>
    ''' Set by Dispose(Boolean) so a second Dispose call skips the cleanup.
    ''' </summary>
    Dim disposed As Boolean = False

    Private cFidel As ucBaseFidel

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Both lists are cleared before each DisplayClientInfo call and then passed to PrepareData, so
    ''' they only hold what that call leaves for the latest client shown.
    ''' </summary>
    Public lstDepasses As New ArrayList
    Public lstUtilisables As New ArrayList

    Private artList As SortedList
    Private fidelName As String = ""
    Private telNumber As String = ""
    Private mail As String = ""
    ''' <summary>
    ''' Kept as Long while CurrentFidelId reads and writes it as Integer.
    ''' </summary>
    Private idFidel As Long = 0

    ''' <summary>
    ''' Setting a non-zero id loads the card from the database and builds the display name from the
    ''' title, first name and last name. An id with no matching row resets the id to 0 and clears
    ''' the cached fields. The mobile number is preferred over the fixed number.
    ''' </summary>
    Public Property CurrentFidelId As Integer
        Get
            Return idFidel
        End Get
        Set(ByVal value As Integer)
            idFidel = value

            If idFidel = 0 Then
                fidelName = ""
                telNumber = ""
                mail = ""
            Else

                Using cx = New dcFidelDataContext(gDBConfigMgr.cxString)

                    Dim f = (From t In cx.CarteFidel Where t.id = idFidel).FirstOrDefault

                    If f Is Nothing Then
                        fidelName = ""
                        telNumber = ""
                        mail = ""
                        idFidel = 0
                    Else
                        fidelName = $"{Syvoza.slCommun.Utils.GetIntitule(f.intitule)} {f.prenom} {f.nom}"
                        If Not String.IsNullOrEmpty(f.mobile) Then
                            telNumber = f.mobile
                        ElseIf Not String.IsNullOrEmpty(f.tel) Then
                            telNumber = f.tel
                        End If
                        mail = f.email
                    End If
                End Using
            End If
        End Set
    End Property

    Public ReadOnly Property CurrentFidelName() As String
        Get
            Return fidelName
        End Get
    End Property

    Public ReadOnly Property CurrentFidelMail() As String
        Get
            Return mail
        End Get
    End Property

    ''' <summary>
    ''' Builds a multi-line header: "nom prenom", then each address line that is not empty. The
    ''' postcode and town line is kept if either part has a value; for example cp "75001" and an
    ''' empty town give "75001 ".
    ''' </summary>
    Public Function FidelEntete() As String
        Using cx = New dcFidelDataContext(gDBConfigMgr.cxString)

            Dim f = (From t In cx.CarteFidel Where t.id = idFidel).FirstOrDefault

            Dim str = $"{f.nom} {f.prenom}"
            If Not String.IsNullOrEmpty(f.adr) Then
                str += $"{vbNewLine}{f.adr}"
            End If
            If Not String.IsNullOrEmpty(f.adr2) Then
                str += $"{vbNewLine}{f.adr2}"
            End If
            If Not (String.IsNullOrEmpty(f.cp) AndAlso String.IsNullOrEmpty(f.ville)) Then
                str += $"{vbNewLine}{f.cp} {f.ville}"
            End If
            Return str
        End Using
    End Function

    Public ReadOnly Property ApplyFormuleImmediatly As Boolean
        Get
            Return cFidel.ApplyFormuleImmediatly
        End Get
    End Property

    Public ReadOnly Property GenerateBon As Boolean
        Get
            Return cFidel.GenerateBon
        End Get
    End Property

    Public ReadOnly Property RemiseFidelite As Double
        Get
            Return cFidel.RemiseFidelite
        End Get
    End Property

    Public ReadOnly Property DureeLimiteValidite As Integer
        Get
            Return cFidel.DureeLimiteValidite
        End Get
    End Property

    Public ReadOnly Property FidelModel As ucBaseFidel
        Get
            Return cFidel
        End Get
    End Property

    ''' <summary>
    ''' cFidel must already be set when GetFidel returns, because Initialize is called on it
    ''' straight after with the loyalty formula.
    ''' </summary>
    Public Sub New()
        utils.GetFidel(cFidel)

        cFidel.Initialize(utils.GetFormuleFidelite())
    End Sub

    ''' <summary>
    ''' Managed members are released only when called from Dispose(); in both cases the flag is set
    ''' so the cleanup does not run again.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If (Not Me.disposed) Then
            If (disposing) Then
                cFidel.Dispose()
                cFidel = Nothing

                lstDepasses.Clear()
                lstDepasses = Nothing

                lstUtilisables.Clear()
                lstUtilisables = Nothing

            End If
        End If
        Me.disposed = True
    End Sub

    ''' <summary>
    ''' Returns True when a card is chosen and False when the search dialog is cancelled. When an id
    ''' is already set and the connection is up, the info dialog is shown and True is returned
    ''' whatever that dialog returns.
    ''' </summary>
    Public Function RechFidel() As Boolean
        If idFidel > 0 AndAlso gTxMgr.isConnected Then
            Call DisplayClientInfo(idFidel)
            Return True
        End If

        Using frmRechFidel As New frmRechFidel
            ' Loops until a card is accepted or the dialog is cancelled; a failed search or an
            ' info dialog closed without OK brings the search dialog back.
            Do
                If frmRechFidel.ShowDialog(idFidel) = DialogResult.OK Then

                    ' No id typed: search by the criteria instead. SelectFidel returns a value of
                    ' 0 or less when nothing was kept, and the loop then repeats.
                    If frmRechFidel.idFidel = 0 AndAlso gTxMgr.isConnected Then

                        Dim fid = SelectFidel(frmRechFidel.LastName, frmRechFidel.FirstName, frmRechFidel.Mail, frmRechFidel.CodePostal, frmRechFidel.Mobile)

                        If fid > 0 Then
                            idFidel = fid
                            Return True
                        End If

                    ElseIf gTxMgr.isConnected Then

                        Dim idTmp = DisplayClientInfo(frmRechFidel.idFidel)

                        If idTmp > 0 Then
                            idFidel = idTmp
                            Return True
                        End If

                    Else
                        idFidel = frmRechFidel.idFidel
                        Return True
                    End If


                Else
                    Return False
                End If
            Loop
        End Using

        Return False
    End Function

    ''' <summary>
    ''' Returns the confirmed card id, -1 when no card matches or every listed card was rejected,
    ''' and 0 when the info dialog is cancelled or the list dialog is closed. In those last cases
    ''' control reaches the function's end, which returns the Integer default.
    ''' </summary>
    Private Function SelectFidel(lastname As String, firstname As String, mail As String, codepostal As String, telMobile As String) As Integer
        Using cx = New dcFidelDataContext(gDBConfigMgr.cxString)

            Dim lst = From f In cx.CarteFidel Order By f.nom, f.prenom Select f.id, f.nom, f.prenom, f.email, f.cp, f.idMag, f.mobile, f.mobileNorm

            ' A till that does not use shared loyalty cards only sees the cards of its own shop.
            If MyPoste.IsCaisse AndAlso Not gGlobalOptions.UseGlobalFidel(MyPoste.IdMag) Then
                lst = lst.Where(Function(f) f.idMag = MyPoste.IdMag)
            End If

            ' Each filled criterion adds a prefix test, and the tests combine: lastname "Du" with
            ' codepostal "75" keeps only names starting with "Du" whose postcode starts with "75".
            If Not String.IsNullOrEmpty(lastname) Then
                lst = lst.Where(Function(f) f.nom.StartsWith(lastname))
            End If

            If Not String.IsNullOrEmpty(firstname) Then
                lst = lst.Where(Function(f) f.prenom.StartsWith(firstname))
            End If

            If Not String.IsNullOrEmpty(mail) Then
                lst = lst.Where(Function(f) f.email.StartsWith(mail))
            End If

            If Not String.IsNullOrEmpty(codepostal) Then
                lst = lst.Where(Function(f) f.cp.StartsWith(codepostal))
            End If

            If Not String.IsNullOrEmpty(telMobile) Then
                ' Matches either the stored mobile or its normalised form, so a number typed in
                ' either format is found.
                lst = lst.Where(Function(f) f.mobile.StartsWith(telMobile) Or f.mobileNorm.StartsWith(telMobile))
            End If

            ' Keyed by card id for the list dialog; ToDictionary throws if the same key appears
            ' twice.
            Dim qc = lst.ToDictionary(Function(f) f.id, Function(f) $"{f.nom} {f.prenom} - {f.cp} - {f.email} - {f.mobile} - {f.id}")

            Select Case qc.Count

                Case 0
                    SyvozaMessage.Show(My.Resources.Resources.AucunClientTrouvéAvecLesCritèresDeSélection, My.Resources.Resources.TxtEchecDeLaRecherche, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return -1

                Case 1
                    Dim idF = qc.First.Key
                    Dim ret = DisplayClientInfo(idF)

                    If ret > 0 Then
                        Return qc.First.Key
                    Else
                        ' The client was not confirmed, so the select ends and the function
                        ' returns its default 0.
                        Exit Select
                    End If

                Case Else
                    Using frmList As New frmList
                        frmList.Wider()
                        frmList.FormBorderStyle = FormBorderStyle.Sizable
                        ' Each OK shows the picked card. A Retry result (-1) removes that card and
                        ' reopens the list, and Cancel (0) reopens it unchanged. The loop stops
                        ' when the list is closed or emptied.
                        While frmList.ShowDialog(My.Resources.Resources.TxtSelectionClient, qc) = DialogResult.OK
                            Dim fID As Integer = frmList.ResultValue
                            Dim ret = DisplayClientInfo(fID)
                            If ret > 0 Then
                                Return fID
                            ElseIf ret < 0 Then
                                qc.Remove(fID)
                                If qc.Count = 0 Then
                                    Return -1
                                End If
                            End If
                        End While
                    End Using
            End Select
        End Using
    End Function

    ''' <summary>
    ''' Keeps a reference to the sale lines for PrepareData and RollbackArtList.
    ''' </summary>
    Public Sub SetData(artList As SortedList)
        Me.artList = artList
    End Sub

    ''' <summary>
    ''' Returns the card id when the info dialog ends with OK, 0 when data preparation fails, on
    ''' Cancel or on another result, and -1 on Retry. If an exception occurs, a message is shown and
    ''' the Integer default 0 is returned.
    ''' </summary>
    Private Function DisplayClientInfo(idC As Long) As Integer
        Using frmInfo = New frmFidelInfo

            Try
                lstDepasses.Clear()
                lstUtilisables.Clear()

                If Not frmInfo.PrepareData(idC, cFidel, artList, lstDepasses, lstUtilisables) Then
                    Return 0
                End If

                Dim ret = frmInfo.ShowDialog()

                Select Case ret
                    Case DialogResult.OK
                        fidelName = frmInfo.GetClientName
                        telNumber = frmInfo.GetClientPhone
                        mail = frmInfo.GetClientMail

                        Return frmInfo.GetClientId

                    Case DialogResult.Cancel
                        ' Leaving without OK drops any loyalty remise on the sale lines before
                        ' returning.
                        Call RollbackArtList()
                        Return 0

                    Case DialogResult.Retry
                        Call RollbackArtList()
                        Return -1
                End Select

                Return 0

            Catch ex As Exception
                SyvozaMessage.Show(My.Resources.Resources.ErrorImpossibleDEditerCeClient,
                                   cTools.GetFullExceptionText(ex),
                                   My.Resources.Resources.TxtCarteDeFidelite)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Moves each line's remise back into its price and marks the line unused: pVendu 8 with remise
    ''' 2 becomes pVendu 10 with remise 0.
    ''' </summary>
    Private Sub RollbackArtList()
        If Not artList Is Nothing Then
            Dim lgv As ligneVente

            For Each lgv In artList.Values
                lgv.pVendu += lgv.remise
                lgv.remise = 0
                lgv.utilise = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the internal card number of the current id with a new data context.
    ''' </summary>
    Public Function GetNumInterne() As String
        Using cx = New dcFidelDataContext(gDBConfigMgr.cxString)

            Return (From f In cx.CarteFidel Where f.id = idFidel).FirstOrDefault.numInterne

        End Using
    End Function

    Public Function AnnulReprise(montantVente As Double, montantRemise As Double) As Double
        Return cFidel.AnnulReprise(montantVente, montantRemise)
    End Function

    ''' <summary>
    ''' Fills mobileNorm for cards created on or after the given date that have a mobile number. It
    ''' returns Nothing on success and the exception message on failure. The 600-second timeout
    ''' covers large tables.
    ''' </summary>
    Public Shared Function NormalizeMobile(LastPhoneNormalization As Date) As String
        Try

            Using cx = New dcFidelDataContext(gDBConfigMgr.cxString)

                cx.CommandTimeout = 600

                Dim lstFid = (From f In cx.CarteFidel Where f.mobile.Length <> 0 AndAlso f.dateCreation >= LastPhoneNormalization).ToList()

                For Each f In lstFid
                    f.mobileNorm = cTools.NormalizeTel(f.mobile)
                Next

                cx.SubmitChanges()
            End Using

            Return Nothing

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Offline, only a notice that the card is recorded for the next purchase is printed. Online,
    ''' the sale remise, the loyalty status (skipped once the card's date has passed), the global
    ''' stub text or else the readable formula, and any extension lines are printed. Each text is
    ''' printed only when its length is non-zero.
    ''' </summary>
    Public Sub PrintTicket(tp As cTicketPrinter)
        tp.PrintLn("")

        If gTicketOptMgr.ForceASCIIPrinter Then
            tp.PrintLn(String.Format(My.Resources.Resources.TxtTicketCARTEDEFIDELITEASCII, CurrentFidelId), TicketLineMode.Big2)
        Else
            tp.PrintLn(String.Format(My.Resources.Resources.TxtTicketCarteDeFidelite, CurrentFidelId), TicketLineMode.Big2)
        End If

        tp.PrintLn(fidelName)

        Dim r As String
        If gTxMgr.isConnected Then

            r = cFidel.GetRemiseVente(True)
            If r.Length Then
                ' ASCII printers get the short currency name in place of the culture's currency
                ' symbol.
                If gTicketOptMgr.ForceASCIIPrinter Then
                    r = r.Replace(My.Application.Culture.NumberFormat.CurrencySymbol, My.Resources.Resources.TxtNomMonnaieCourt)
                End If
                tp.PrintLn(r)
            End If

            If Not cFidel.DateDepassee(Now.Date) Then
                r = cFidel.GetStatusFidelite()
                If r.Length Then
                    If gTicketOptMgr.ForceASCIIPrinter Then
                        r = r.Replace(My.Application.Culture.NumberFormat.CurrencySymbol, My.Resources.Resources.TxtNomMonnaieCourt)
                    End If
                    tp.PrintLn(r)
                End If
            End If

            If Not String.IsNullOrEmpty(gGlobalOptions.TalonFidel) Then
                r = gGlobalOptions.TalonFidel
            Else
                r = cFidel.GetReadableFormule(True)
            End If

            If r.Length Then
                If gTicketOptMgr.ForceASCIIPrinter Then
                    r = r.Replace(My.Application.Culture.NumberFormat.CurrencySymbol, My.Resources.Resources.TxtNomMonnaieCourt)
                End If
                tp.PrintLn(r)
            End If

            If Not gModuleExtFidel Is Nothing Then
                For Each l In gModuleExtFidel.ticketFidelLines
                    tp.PrintLn(l)
                Next
            End If

        Else
            If gTicketOptMgr.ForceASCIIPrinter Then
                tp.PrintLn(My.Resources.Resources.TxtEnregistrePourLeProchainAchatASCII)
            Else
                tp.PrintLn(My.Resources.Resources.TxtEnregistrePourLeProchainAchat)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same order and conditions as PrintTicket but writes to a grid page. The currency
    ''' symbol is not replaced, and a blank line comes before the formula text.
    ''' </summary>
    Public Sub PrintA4(cp As CGridPrinter)

        cp.AddText(String.Format(My.Resources.Resources.TxtTicketCarteDeFidelite, CurrentFidelId), CGridPrinter.PrintStyleEnum.Big)
        cp.AddText(CurrentFidelName)

        Dim r As String
        If gTxMgr.isConnected Then

            r = cFidel.GetRemiseVente(True)
            If r.Length Then
                cp.AddText(r)
            End If

            If Not cFidel.DateDepassee(Now.Date) Then
                r = cFidel.GetStatusFidelite()
                If r.Length Then
                    cp.AddText(r)
                End If
            End If

            If Not String.IsNullOrEmpty(gGlobalOptions.TalonFidel) Then
                r = gGlobalOptions.TalonFidel
            Else
                r = cFidel.GetReadableFormule(True)
            End If

            If r.Length Then
                cp.NewLine()
                cp.AddText(r)
            End If

            If Not gModuleExtFidel Is Nothing Then
                For Each l In gModuleExtFidel.ticketFidelLines
                    cp.AddText(l)
                Next
            End If

        Else
            cp.AddText(My.Resources.Resources.TxtEnregistrePourLeProchainAchat)
        End If

    End Sub

End Class
