' Manages purchase vouchers (BonAchat) in the loyalty database. It answers queries about a card's
' vouchers, checks whether a voucher can be used on a sale, and links vouchers to tickets, frees
' them when a sale is cancelled and restores them. It also creates vouchers singly, in batches or
' from a semicolon file, and prints them. Each method opens its own dcFidelDataContext from
' gDBConfigMgr.cxString, so the only state shared between calls is the database. Creation always
' inserts first and builds codeBon from the generated Id afterwards. Cancelling stores the negated
' ticket id so that RepriseBonsVente can find the vouchers again.
Imports System.IO
Imports System.Globalization
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools

Public Class cBonAchatMgr

#Region "Accès données"


#Region "Accès SQL"
  ''' <summary>
  ''' True if the card has any voucher at all, used or not, expired or not.
  ''' </summary>
  Public Shared Function FidelHasBons(ByVal idFidel As Integer) As Boolean
    Dim res As Boolean
    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      res = ctx.BonAchat.Any(Function(b) b.idFidelite = idFidel)
    End Using
    Return res
  End Function

  ''' <summary>
  ''' Stricter than FidelBonsUtilisables: both dates must be set, the voucher must be created before
  ''' today and unused, and montant must reach montantMin unless that minimum is 0. Example: a
  ''' single voucher with montantMin 50 and montant 40 gives False.
  ''' </summary>
  Public Shared Function FidelHasUsableBons(ByVal idFidel As Integer, ByVal montant As Decimal) As Boolean
    Dim res As Boolean
    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      res = ctx.BonAchat.Any(Function(b) b.idFidelite = idFidel And
                                       b.dateExpiration IsNot Nothing And
                                       b.dateExpiration >= Now.Date And
                                       b.dateDebut IsNot Nothing And
                                       b.dateDebut <= Now.Date And
                                       b.dateCreation < Now.Date And
                                       b.isUtilise = False And
                                       (b.montantMin <= montant Or b.montantMin = 0))
    End Using

    Return res
  End Function

  ''' <summary>
  ''' Treats a missing start or expiration date as open-ended, and ignores montantMin and the
  ''' creation day, so it can return vouchers that CheckValidity still rejects.
  ''' </summary>
  Public Shared Function FidelBonsUtilisables(ByVal idFidel As Integer) As List(Of BonAchat)
    Dim res As List(Of BonAchat)
    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      res = ctx.BonAchat.Where(Function(x) x.idFidelite = idFidel And
                                         x.isUtilise = False And
                                         (x.dateDebut Is Nothing Or x.dateDebut <= Now.Date) And
                                         (x.dateExpiration Is Nothing Or x.dateExpiration >= Now.Date)).ToList
    End Using

    Return res
  End Function

  ''' <summary>
  ''' Returns Nothing when no voucher has this Id; the entity is returned after its context is
  ''' disposed.
  ''' </summary>
  Public Shared Function GetBonById(id As Integer) As BonAchat
    Dim res As BonAchat

    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      res = ctx.BonAchat.FirstOrDefault(Function(b) b.Id = id)
    End Using
    Return res
  End Function

  ''' <summary>
  ''' Looks up by the printed or scanned code; returns Nothing when none matches.
  ''' </summary>
  Public Shared Function GetBonByCode(ByVal code As String) As BonAchat
    Dim res As BonAchat

    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      res = ctx.BonAchat.FirstOrDefault(Function(b) b.codeBon = code)
    End Using
    Return res
  End Function


  ''' <summary>
  ''' Returns Nothing when the voucher may be added to the sale, otherwise the localized message of
  ''' the first failed check, in the order below. lstBons holds the vouchers already on the current
  ''' sale.
  ''' </summary>
  Public Shared Function CheckValidity(ByVal bon As BonAchat, ByVal montantVente As Decimal, ByVal lstBons As List(Of BonAchat)) As String

    If lstBons.Any(Function(b) b.Id = bon.Id) Then
      Return My.Resources.CeBonADéjàÉtéUtiliséDansCetteVente
    End If

    ' Once a percentage voucher is on the sale, no other voucher of any kind may be added.
    If lstBons.Any(Function(b) b.pourcent <> 0) Then
      Return My.Resources.CetteVenteContientUnBonEnPourcentageElleNePeutPasContenirUn2emBonDAchat
    End If

    ' A percentage voucher is accepted only as the first voucher of the sale.
    If bon.pourcent <> 0 AndAlso lstBons.Count <> 0 Then
      Return My.Resources.CetteVenteContientDéjàUnBonDAchatEnMontantElleNePeutPasContenirUnAutreBonDAchatEnPourcentage
    End If

    If bon.dateDebut.HasValue AndAlso bon.dateDebut.Value > Now.Date Then
      Return String.Format(My.Resources.CeBonEstValideÀPartirDu0, bon.dateDebut)
    End If

    If bon.dateExpiration.HasValue AndAlso bon.dateExpiration.Value < Now.Date Then
      Return String.Format(My.Resources.CeBonAExpiréLe0, bon.dateExpiration)
    End If

    If bon.isUtilise Then
      Return My.Resources.CeBonADéjàÉtéUtilisé
    End If

    ' A montantMin of 0 lets any non-negative sale amount pass.
    If montantVente < bon.montantMin Then
      Return String.Format(My.Resources.LeMontantDAchatMinimumPourCeBonEstDe0C, bon.montantMin)
    End If

    ' An amount voucher cannot exceed the sale total. Example: montant 20 on a sale of 15 fails
    ' here. Percentage vouchers have montant 0 and pass.
    If montantVente < bon.montant Then
      Return String.Format(My.Resources.LeMontantDeLaVenteEstInférieurAuMontantDuBon0C, bon.montant)
    End If

    ' Blocks use on the day of issue, matching dateCreation set to Now.Date in _CreateBon.
    If bon.dateCreation = Now.Date Then
      Return My.Resources.VousNousPouvezPasUtiliserUnBonDAchatLeJourDeSonEmission
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' The id must exist: FirstOrDefault gives Nothing otherwise and the next line throws.
  ''' </summary>
  Public Shared Sub MarkAsUsed(ByVal id As Integer, ByVal idTicket As Integer)
    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      Dim bon As BonAchat = ctx.BonAchat.FirstOrDefault(Function(b) b.Id = id)
      bon.isUtilise = True
      bon.idTicket = idTicket
      ctx.SubmitChanges()
    End Using
  End Sub

  ''' <summary>
  ''' Frees every voucher of a cancelled ticket and keeps the link as a negative id. Example: ticket
  ''' 42 becomes -42, which RepriseBonsVente searches for.
  ''' </summary>
  Public Shared Sub AnnulationBonsVente(ByVal idTicket As Integer)
    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      For Each bon As BonAchat In ctx.BonAchat.Where(Function(b) b.idTicket = idTicket)
        bon.isUtilise = False
        bon.idTicket = 0 - idTicket
      Next
      ctx.SubmitChanges()
    End Using
  End Sub

  ''' <summary>
  ''' Reprise d'un bon sur une vente annulée
  ''' </summary>
  ''' <param name="idTicket">Id du ticket d'origine</param>
  Public Shared Function RepriseBonsVente(ByVal idTicket As Integer) As Boolean
    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      ' Looks for vouchers freed by AnnulationBonsVente for this ticket. If one has been used
      ' again since, it returns False before SubmitChanges, so the context is disposed without
      ' saving any changes from the loop.
      For Each bon As BonAchat In ctx.BonAchat.Where(Function(b) b.idTicket = -idTicket)
        If bon.isUtilise Then Return False
        bon.isUtilise = True
        bon.idTicket = idTicket
      Next
      ctx.SubmitChanges()
      Return True
    End Using
  End Function

  ''' <summary>
  ''' With a negative id this returns the vouchers freed from that cancelled ticket.
  ''' </summary>
  Public Shared Function GetBonsUsedByTicketId(ByVal idTicket As Integer) As List(Of BonAchat)
    Dim res As List(Of BonAchat)
    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      res = ctx.BonAchat.Where(Function(b) b.idTicket = idTicket).ToList
    End Using

    Return res
  End Function
#End Region

#Region "Création bons"
  ''' <summary>
  ''' Returns Nothing on success or a message naming the line. The line counter includes a skipped
  ''' header. Nothing is inserted if any line fails, because the insert only happens after the whole
  ''' file has been read.
  ''' </summary>
  Public Shared Function Import(ByVal fileName As String, Optional ByVal skipFirstLine As Boolean = False) As String
    'Import au format qui est: code;idCarteFidélite;Label;Montant;Pourcentage;DateExpiration;MontantMin
    Dim line As Integer = 0
    Dim fields As String()
    Dim bon As BonAchat
    Dim bons As New List(Of BonAchat)

    Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
      Using sr As New StreamReader(fileName)
        While Not sr.EndOfStream
          line += 1
          fields = sr.ReadLine().Split(";")
          If skipFirstLine AndAlso line = 1 Then Continue While

          'Vérifications
          If fields.Count <> 7 Then
            Return String.Format(My.Resources.ErreurLigne01ÉlémentsPrésentsAuLienDe7, line, fields.Count)
          End If

          ' Rejects only when both amount and percentage are empty.
          If String.IsNullOrEmpty(fields(3)) AndAlso String.IsNullOrEmpty(fields(4)) Then
            Return String.Format(My.Resources.ErreurLigne0UnBonDoitAvoirUnMontantOuUnPourcentage, line)
          End If

          ' The length is used as a Boolean, so only non-empty codes are checked against codes
          ' already in the database.
          If fields(0).Length Then 'Pour un bon avec un code-barre prédéfini, vérification que le code n'est pas déjà utilisé 
            If ctx.BonAchat.Any(Function(b) b.codeBon = fields(0)) Then
              Return String.Format(My.Resources.InformationLigne0UnBonExisteDéjàAvecLeCode1, line, fields(0))
            End If
          End If

          Try
            Dim dateExp As Date?
            If String.IsNullOrEmpty(fields(5)) Then
              dateExp = Nothing
            Else
              ' Expiration must be yyyyMMdd, e.g. 20240131; an empty field means no expiration.
              dateExp = DateTime.ParseExact(fields(5), "yyyyMMdd", CultureInfo.InvariantCulture)

            End If
            ' The percentage field is divided by 100, so 15 becomes 0.15. A card id of 0 leaves
            ' idFidelite unset. Conversion errors fall to the Catch and stop the import at this
            ' line.
            bon = _CreateBon(CType(fields(1), Integer), fields(2),
                             If(String.IsNullOrEmpty(fields(3)), 0D, CType(fields(3), Decimal)),
                             If(String.IsNullOrEmpty(fields(4)), 0D, CType(fields(4), Decimal) / 100),
                             Nothing, dateExp, CType(fields(6), Decimal), 0, fields(0))
            bons.Add(bon)
          Catch ex As Exception
            Return String.Format(My.Resources.ExceptionLigne01, line, ex.ToString())
          End Try
        End While
      End Using

      ' This first SubmitChanges assigns the Ids that _ComputeCodeBon needs.
      Try
        ctx.BonAchat.InsertAllOnSubmit(bons)
        ctx.SubmitChanges()
      Catch ex As Exception
        Return String.Format(My.Resources.ExceptionLorsDeLaSauvegardeDesBons0, ex.ToString())
      End Try

      'Calculate code
      For Each bon In bons.Where(Function(f) f.codeBon Is Nothing OrElse f.codeBon.Length = 0)
        _ComputeCodeBon(bon)
      Next
      'Save
      ctx.SubmitChanges()
    End Using
    Return Nothing
  End Function

  ''' <summary>
  ''' Returns Nothing and sets idBon on success, otherwise the error text; idBon is left unchanged
  ''' on failure.
  ''' </summary>
  Public Shared Function CreateBon(ByVal idFidel As Integer,
                                   ByVal label As String,
                                   ByVal montant As Decimal, ByVal pourcent As Decimal,
                                   ByVal dateDebut As Date?, ByVal dateExpiration As Date?,
                                   ByVal montantMin As Decimal,
                                   ByVal idMagCrea As Integer, ByRef idBon as Integer) As String

    ' Exactly one of montant and pourcent must be non-zero. Example: 10 and 0 passes, 10 and 0.1
    ' is rejected.
    If (montant = 0 AndAlso pourcent = 0) OrElse (montant <> 0 AndAlso pourcent <> 0) Then
      Return "Un bon doit être créé avec un montant OU un pourcentage de réduction"
    End If

    Dim bon As BonAchat

    Try
      bon = _CreateBon(idFidel, label, montant, pourcent, dateDebut, dateExpiration, montantMin, idMagCrea)
      'Save
      Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
        ctx.BonAchat.InsertOnSubmit(bon)
        ' Inserting first gives bon its database Id, which the code is built from before the
        ' second save.
        ctx.SubmitChanges()
        _ComputeCodeBon(bon)
        ctx.SubmitChanges()
      End Using
      idBon = bon.Id
      Return Nothing
    Catch ex As Exception
      Return ex.ToString()
    End Try
  End Function

  ''' <summary>
  ''' Creates nbr anonymous vouchers with no card and store 0. With nbr of 0 or less the loop adds
  ''' nothing and both saves have nothing to write.
  ''' </summary>
  Public Shared Function CreateBons(ByVal nbr As Integer, ByVal label As String,
                                   ByVal montant As Decimal, ByVal pourcent As Decimal,
                                   ByVal dateDebut As Date?, ByVal dateExpiration As Date?,
                                   ByVal montantMin As Decimal) As String
    If (montant = 0 AndAlso pourcent = 0) OrElse (montant <> 0 AndAlso pourcent <> 0) Then
      Return "Un bon doit être créé avec un montant OU un pourcentage de réduction"
    End If

    Try
      Dim bons As New List(Of BonAchat)
      ' All vouchers are built first so that one insert and one save assign every Id before any
      ' code is computed.
      For idx = 1 To nbr
        bons.Add(_CreateBon(0, label, montant, pourcent, dateDebut, dateExpiration, montantMin, 0))
      Next
      'Save
      Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
        ctx.BonAchat.InsertAllOnSubmit(bons)
        ctx.SubmitChanges()
        For Each b In bons
          _ComputeCodeBon(b)
        Next
        ctx.SubmitChanges()
      End Using

      Return Nothing
    Catch ex As Exception
      Return ex.ToString()
    End Try
  End Function


  ''' <summary>
  ''' Builds an unsaved entity. dateCreation is today, which FidelHasUsableBons and CheckValidity
  ''' use to refuse same-day use. codeBon defaults to empty until _ComputeCodeBon replaces it.
  ''' </summary>
  Private Shared Function _CreateBon(ByVal idFidel As Integer, ByVal label As String,
                                   ByVal montant As Decimal, ByVal pourcent As Decimal,
                                   ByVal dateDebut As Date?, ByVal dateExpiration As Date?,
                                   ByVal montantMin As Decimal,
                                   ByVal idMagCrea As Integer,
                                   Optional ByVal codeBon As String = "") As BonAchat

    Dim bon As New BonAchat
    bon.dateCreation = Now.Date

    If idFidel <> 0 Then bon.idFidelite = idFidel
    bon.label = label
    bon.montant = montant
    bon.pourcent = pourcent
    bon.dateDebut = dateDebut
    bon.dateExpiration = dateExpiration
    bon.montantMin = montantMin
    bon.codeBon = codeBon
    bon.idMagCreation = idMagCrea

    Return bon
  End Function


  Private Shared Sub _ComputeCodeBon(ByVal bon As BonAchat)
    ' Depends on bon.Id, so it is only meaningful after the entity has been submitted.
    ' PrintBonAchatTicket prints a barcode only when the resulting code has 13 characters.
    bon.codeBon = BuildEAN(bon.Id, "11111")
  End Sub
#End Region

  ''' <summary>
  ''' Prints one block per voucher on a sale ticket: the voucher's code, its label, then the amount
  ''' when montant is non-zero, else the percentage.
  ''' </summary>
  Public Shared Sub PrintTicket(ByVal tp As cTicketPrinter, ByVal lstBons As List(Of BonAchat))
    For Each b In lstBons
      tp.PrintLn(String.Format(My.Resources.InclusLeBonDAchat0, b.codeBon), TicketLineMode.DoubleSize)
      tp.PrintLn(b.label)
      Dim lbl As String
      If b.montant <> 0 Then
        lbl = String.Format(My.Resources.MontantDeLaRemiseAppliquée0C, b.montant)
        ' ASCII-only printers cannot print the currency symbol, so it is replaced by the short
        ' currency name.
        If gTicketOptMgr.ForceASCIIPrinter Then lbl = lbl.Replace(My.Application.Culture.NumberFormat.CurrencySymbol, My.Resources.TxtNomMonnaieCourt)
      Else
        lbl = String.Format(My.Resources.PourcentageDeRemiseAppliqué0P, b.pourcent)
      End If
      tp.PrintLn(lbl)
    Next
  End Sub

  ''' <summary>
  ''' Prints a standalone voucher. Fiscal printers are refused and a closed printer shows an error.
  ''' Any exception, including a missing voucher, ends in the printer error dialog.
  ''' </summary>
  Public Shared Sub PrintBonAchatTicket(ByVal idBon As Integer)
    If slCommun.Utils.UseFiscalPrinter Then
      SyvozaMessage.Show(My.Resources.ImpressionDeBonDAchatNonSupportéeAvecUneImprimanteFiscale, My.Resources.BonsDAchat)
      Exit Sub
    End If

    Using tp As New cTicketPrinter
      If Not tp.IsOpen Then
        cTicketPrinter.DisplayPrinterError()
        Exit Sub
      End If

      Try
        Using ctx As New dcFidelDataContext(gDBConfigMgr.cxString)
          Dim bon As BonAchat = ctx.BonAchat.FirstOrDefault(Function(x) x.Id = idBon)
          If bon Is Nothing Then Throw New SyvozaException(My.Resources.ErreurInterneDImpressionDuBonDAchat)

          'HEADER
          tp.PrintHeader(Now.ToShortDateString(), Now.ToShortTimeString(), False)

          If gTicketOptMgr.ForceASCIIPrinter Then
            tp.PrintLn(String.Format(My.Resources.BonDAchat0, bon.codeBon), TicketLineMode.LargeFont)
          Else
            tp.PrintLn(String.Format(My.Resources.BonDAchatN0, bon.codeBon), TicketLineMode.LargeFont)
          End If
          tp.LineFeed(1)

          ' The length is used as a Boolean, so an empty label prints nothing.
          If bon.label.Length Then

            tp.PrintLn(bon.label)
            tp.LineFeed(1)
          End If

          If bon.idFidelite.HasValue Then
            tp.PrintLn(String.Format(My.Resources.CarteFidélité0, bon.idFidelite))
            Dim fidel As CarteFidel = ctx.CarteFidel.FirstOrDefault(Function(f) f.id = bon.idFidelite)
            ' The holder's name is printed only if the card row is found; the card number is
            ' printed either way.
            If fidel IsNot Nothing Then tp.PrintLn(String.Format(My.Resources.Client01, fidel.prenom, fidel.nom))
            tp.LineFeed(1)
          End If


          If bon.montant <> 0D Then
            If gTicketOptMgr.ForceASCIIPrinter Then
              tp.PrintLn(String.Format(My.Resources.Montant0000Eur, bon.montant), TicketLineMode.LargeDoubleDigits)
            Else
              tp.PrintLn(String.Format(My.Resources.Montant0C, bon.montant), TicketLineMode.LargeDoubleDigits)
            End If
          Else
            tp.PrintLn(String.Format(My.Resources.Pourcent0P, bon.pourcent))
          End If
          tp.LineFeed(1)

          If bon.dateExpiration.HasValue Then
            If bon.dateDebut.HasValue Then
              tp.PrintLn(String.Format(My.Resources.ValableDu0DAu1D, bon.dateDebut, bon.dateExpiration))
            Else
              ' Without a start date the printed validity starts tomorrow, consistent with the
              ' rule against same-day use.
              tp.PrintLn(String.Format(My.Resources.ValableDu0DAu1D, Now.Date.AddDays(1), bon.dateExpiration))
            End If
            tp.LineFeed(1)
          End If

          ' Only 13-character codes, such as the generated ones, get a barcode; imported codes of
          ' other lengths are printed as text only.
          If bon.codeBon.Length = 13 Then
            tp.PrintBarCode(bon.codeBon)
            tp.PrintLn("")
          End If

          ' The closing text comes from the global options and is printed after the voucher
          ' details.
          tp.PrintLn(gGlobalOptions.TalonBonAchat)
          tp.PrintFooter(False)
          tp.EndTicket()
        End Using

      Catch ex As Exception
        cTicketPrinter.DisplayPrinterError()
      End Try

    End Using
  End Sub

#End Region

End Class
