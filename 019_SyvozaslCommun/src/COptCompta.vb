' Builds accounting export lines for one store's cash day, either as semicolon-separated rows
' (ExportFormat.Sage) or as fixed-width records padded to 199 characters (ExportFormat.NT), using
' per-store account numbers kept in the OptCompta table. The full constructor loads only that
' store's rows and caches the format-specific date, journal and store values that every line
' generator reads. GetNumCompte and SetNumCompte read and edit rows in memory, and Save writes
' them back. The NT generators share the _codeLigne counter, and LastLine exposes it so numbering
' can continue in a later instance.
Imports Syvoza.slConnect
Imports System.Text

Public Class COptCompta
  Implements IDisposable

  ''' <summary>
  ''' Chosen through gGlobalOptions.FormatExportComptable; with None, every line generator falls
  ''' through and returns Nothing.
  ''' </summary>
  Public Enum ExportFormat
    None = 0
    Sage = 1
    NT = 2
  End Enum

  ''' <summary>
  ''' Both are created by InitData. The view is sorted by idMag then nomCompte, which is what lets
  ''' Find take a two-value key in that order.
  ''' </summary>
  Private _dsOptCompta As C1.Data.C1DataSet = Nothing
  Private _dvOptCompta As C1.Data.C1DataView = Nothing

  ''' <summary>
  ''' Guarded by _disposed, so a second call releases nothing. Both objects exist after either
  ''' constructor because each one calls InitData.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not _disposed Then
      If disposing Then
        _dvOptCompta.Dispose()
        _dsOptCompta.Dispose()
      End If
    End If
    _disposed = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  Private ReadOnly _currentIdMag As Integer
  ''' <summary>
  ''' Holds the short date string for Sage, or six digits day-month-year ("ddMMyy") for NT. It is
  ''' left Nothing for None or when the parameterless constructor is used.
  ''' </summary>
  Private ReadOnly _currentDateCaisse As String
  Private ReadOnly _currentMag As String
  Private ReadOnly _venteAccountName As String
  Private ReadOnly _libelleMag As String
  Private ReadOnly _codeMag As String
  Private ReadOnly _dedoubleVenteAccountName As String
  ''' <summary>
  ''' Names of the accounts whose amount goes in the credit column of GetLigneComptableVente; the
  ''' constructor adds "ca" when journals are not doubled.
  ''' </summary>
  Private ReadOnly _lstComptesCredit As New List(Of String) From {"caht", "tva"}
  Private ReadOnly _numCompteCA As String

  ''' <summary>
  ''' Running record number printed in NT records, advanced by each NT record written. The two
  ''' "caht" records share one number and advance it by 2.
  ''' </summary>
  Private _codeLigne As Integer = 0

  Private _disposed As Boolean

  ''' <summary>
  ''' Loads rows for every store and sets no format fields, so it serves editing through
  ''' GetNumCompte, SetNumCompte and Save.
  ''' </summary>
  Public Sub New()
    InitData()
    _dsOptCompta.Fill()
  End Sub

  Public Sub New(dateCaisse As Date, idMag As Integer, magName As String, Optional startCodeLigne As Integer = 0)
    _currentIdMag = idMag
    _currentMag = magName

    ' Must run before the Fill below, which reads the view's TableViewName set here.
    InitData()

    _codeLigne = startCodeLigne

    Select Case gGlobalOptions.FormatExportComptable
      Case ExportFormat.Sage
        _currentDateCaisse = dateCaisse.ToShortDateString

        If gGlobalOptions.ExportComptaUseMagCode Then
          Using dc As New dcCommunDataContext(gDBConfigMgr.cxString)
            ' First throws if no FournMag row has this id. The journal name is "V" followed by the
            ' store's initials.
            _venteAccountName = "V" & dc.FournMag.First(Function(f) f.id = idMag).initiales
          End Using
        Else
          _venteAccountName = gGlobalOptions.ExportComptableNomCompteVente
        End If

        _dedoubleVenteAccountName = gGlobalOptions.ExportComptableNomCompteVenteDedouble
        ' With no separate name configured, doubled lines use the ordinary sales journal.
        If String.IsNullOrEmpty(_dedoubleVenteAccountName) Then
          _dedoubleVenteAccountName = _venteAccountName
        End If

        If Not gGlobalOptions.ExportComptableJournauxDedoubles Then
          _lstComptesCredit.Add("ca")
        End If

      Case ExportFormat.NT
        _currentDateCaisse = dateCaisse.ToString("ddMMyy")

        Using dc As New dcCommunDataContext(gDBConfigMgr.cxString)
          ' First throws here too when the store id is unknown.
          Dim mag = dc.FournMag.First(Function(f) f.id = idMag)
          _codeMag = mag.compteAuxiliaire
          _libelleMag = mag.libelleCompta
        End Using

    End Select

    ' Only this store's rows are loaded, so GetNumCompte with any other idMag returns Nothing.
    _dsOptCompta.Fill(New C1.Data.FilterCondition(_dsOptCompta, _dvOptCompta.TableViewName, "idMag=" & idMag), False)

    ' Cached once after the load; doubled Sage lines use it as the counterpart account.
    _numCompteCA = GetNumCompte(_currentIdMag, "ca")
  End Sub

  Private Sub InitData()
    _dsOptCompta = New C1.Data.C1DataSet
    _dvOptCompta = New C1.Data.C1DataView

    _dsOptCompta.DataLibrary = "slDataLibrary"
    _dsOptCompta.DataSetDef = "DSOptCompta"
    _dsOptCompta.FillOnRequest = False
    _dsOptCompta.SchemaClassName = "Syvoza.slDataLibrary.DataClass"

    _dvOptCompta.AllowAddNew = True
    _dvOptCompta.AllowDelete = True
    _dvOptCompta.DataSet = _dsOptCompta
    _dvOptCompta.ReadOnly = False
    _dvOptCompta.TableViewName = "OptCompta"
    _dvOptCompta.Sort = "idMag, nomCompte"
  End Sub

  ''' <summary>
  ''' Returns Nothing when no row matches the store and account name, and the callers treat that the
  ''' same as an empty number, which means no line is written.
  ''' </summary>
  Public Function GetNumCompte(idMag As Integer, nomCompte As String) As String
    Dim keyval(1) As Object
    keyval(0) = idMag
    keyval(1) = nomCompte
    Dim idx = _dvOptCompta.Find(keyval)
    If idx < 0 Then
      Return Nothing
    End If

    Return CStr(_dvOptCompta(idx)("numCompte"))
  End Function

  ''' <summary>
  ''' Passing Nothing deletes an existing row, or does nothing if there is none. Otherwise the row
  ''' is updated or a new one is added. Changes stay in memory until Save.
  ''' </summary>
  Public Sub SetNumCompte(idMag As Integer, nomCompte As String, numCompte As String)
    Dim keyval(1) As Object
    keyval(0) = idMag
    keyval(1) = nomCompte
    Dim idx = _dvOptCompta.Find(keyval)
    If idx >= 0 Then
      If numCompte Is Nothing Then
        _dvOptCompta(idx).Delete()
        Return
      Else
        _dvOptCompta(idx)("numCompte") = numCompte
        Return
      End If
    End If

    If numCompte Is Nothing Then Return

    With _dvOptCompta.AddNew
      .Item("idMag") = idMag
      .Item("nomCompte") = nomCompte
      .Item("numCompte") = numCompte
      .EndEdit()
    End With
  End Sub

  ''' <summary>
  ''' Pushes the added, changed and deleted rows through the data set's Update.
  ''' </summary>
  Public Sub Save()
    _dsOptCompta.Update()
  End Sub

  ''' <summary>
  ''' Returns Nothing when the account has no number or the amount is zero. Accounts in
  ''' _lstComptesCredit fill prixCredit and all others fill prixDebit, and the Sage columns are
  ''' journal;date;;account;label;debit;credit.
  ''' </summary>
  Public Function GetLigneComptableVente(nomCompte As String, montant As Double) As String
    Dim numCompte = GetNumCompte(_currentIdMag, nomCompte)
    If String.IsNullOrEmpty(numCompte) OrElse montant = 0 Then Return Nothing

    Dim prixDebit As String = ""
    Dim prixCredit As String = ""

    If _lstComptesCredit.Contains(nomCompte) Then
      prixCredit = CV.CMoney(montant).ToString
    Else
      prixDebit = CV.CMoney(montant).ToString
    End If

    Select Case gGlobalOptions.FormatExportComptable

      Case ExportFormat.Sage
        Select Case nomCompte
          Case "ca"
            ' In both branches the "ca" amount lands in the last (credit) column. With doubled
            ' journals "ca" is not in the credit list, so its amount sits in prixDebit and the
            ' swapped arguments move it there. For 100 the row ends ";;100" either way.
            If gGlobalOptions.ExportComptableJournauxDedoubles Then
              Return String.Format("{0};{1};;{2};VTE DU {1};{3};{4}", _venteAccountName, _currentDateCaisse, numCompte, prixCredit, prixDebit)
            Else
              Return String.Format("{0};{1};;{2};VTE DU {1};{3};{4}", _venteAccountName, _currentDateCaisse, numCompte, prixDebit, prixCredit)
            End If
          Case "caht"
            ' With no "anl" number configured, the last two characters of the account number are
            ' used, so "706100" gives "00".
            Dim numAnl = GetNumCompte(_currentIdMag, "anl")
            If String.IsNullOrEmpty(numAnl) Then
              numAnl = numCompte.Substring(numCompte.Length - 2)
            End If
            Return String.Format("{0};{1};;{2};VTE DU {1};{3};{4};{5}", _venteAccountName, _currentDateCaisse, numCompte, prixDebit, prixCredit, numAnl)

          Case "tva"
            Return String.Format("{0};{1};;{2};VTE DU {1};{3};{4}", _venteAccountName, _currentDateCaisse, numCompte, prixDebit, prixCredit)

          Case Else
            ' In doubled journals a payment amount, held in prixDebit, produces two rows joined by
            ' one line break: credit on the cached CA account, then debit on the payment account.
            If gGlobalOptions.ExportComptableJournauxDedoubles Then
              Dim sb As New System.Text.StringBuilder

              sb.AppendFormat("{0};{1};;{2};VTE DU {1};{3};{4}", _dedoubleVenteAccountName, _currentDateCaisse, _numCompteCA, prixCredit, prixDebit)
              sb.AppendLine()
              sb.AppendFormat("{0};{1};;{2};VTE DU {1};{3};{4}", _dedoubleVenteAccountName, _currentDateCaisse, numCompte, prixDebit, prixCredit)

              Return sb.ToString
            End If

            Return String.Format("{0};{1};;{2};VTE DU {1};{3};{4}", _venteAccountName, _currentDateCaisse, numCompte, prixDebit, prixCredit)
        End Select

      Case ExportFormat.NT
        Select Case nomCompte
          Case "ca"
            ' NT writes no "ca" record.
            Return Nothing

          Case "caht"
            ' The decimal comma becomes a dot. The first record ends with CRLF and the second
            ' carries the "anl" number and a trailing "2". Both show the same line number.
            Dim nlgN1 = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}C {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, prixCredit.Replace(",", "."), _codeLigne)
            nlgN1 = nlgN1.PadRight(199, " "c) & vbCrLf
            Dim nlgN2 = String.Format("{0,-3}{1}OD{2,-8}     {3, -5}                      VENTES DETAIL FR / {4,-13}C {5,19}N{6,-8}                         EUR                       2", _codeMag, _currentDateCaisse, numCompte, GetNumCompte(_currentIdMag, "anl"), _libelleMag, prixCredit.Replace(",", "."), _codeLigne)
            nlgN2 = nlgN2.PadRight(199, " "c)
            _codeLigne += 2
            Return nlgN1 & nlgN2

          Case "tva"
            Dim retVal = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}C {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, prixCredit.Replace(",", "."), _codeLigne)
            _codeLigne += 1
            Return retVal.PadRight(199, " "c)

          Case Else
            ' Accounts outside the credit list become debit ("D") records.
            Dim retVal = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}D {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, prixDebit.Replace(",", "."), _codeLigne)
            _codeLigne += 1
            Return retVal.PadRight(199, " "c)
        End Select

    End Select

    ' Reached only for None.
    Return Nothing
  End Function

  ''' <summary>
  ''' The dictionary keys appear in the labels and the sign of each value picks the account and
  ''' side, with negated values printed as positives. Zero values are skipped by the strict
  ''' comparisons. Unlike the sales lines, every row ends with a line break. bonMairie is read only
  ''' in the NT branch.
  ''' </summary>
  Public Function GetLignesAvAc(emis As Dictionary(Of Integer, Double), util As Dictionary(Of Integer, Double), bonMairie As Dictionary(Of Integer, Double)) As String
    Dim numCompte As String

    Select Case gGlobalOptions.FormatExportComptable
      Case ExportFormat.Sage
        Dim sb As New System.Text.StringBuilder
        Dim venteAccount As String
        If gGlobalOptions.ExportComptableJournauxDedoubles Then
          venteAccount = _dedoubleVenteAccountName
        Else
          venteAccount = _venteAccountName
        End If

        numCompte = GetNumCompte(_currentIdMag, "av")
        If Not String.IsNullOrEmpty(numCompte) Then
          ' Emissions negatives
          For Each p In emis.Where(Function(f) f.Value < 0)
            If gGlobalOptions.ExportComptableJournauxDedoubles Then
              sb.AppendFormat(String.Format("{0};{1};;{2};VTE DU {1};{3};", _dedoubleVenteAccountName, _currentDateCaisse, _numCompteCA, -p.Value))
              sb.AppendLine()
            End If
            sb.AppendFormat("{0};{1};;{2};VTE DU {1} {3};;{4}", venteAccount, _currentDateCaisse, numCompte, p.Key, -p.Value)
            sb.AppendLine()
          Next

          ' Utilisations positives
          For Each u In util.Where(Function(f) f.Value > 0)
            If gGlobalOptions.ExportComptableJournauxDedoubles Then
              sb.AppendFormat(String.Format("{0};{1};;{2};VTE DU {1};;{3}", _dedoubleVenteAccountName, _currentDateCaisse, _numCompteCA, u.Value))
              sb.AppendLine()
            End If
            sb.AppendFormat("{0};{1};;{2};VTE DU {1} {3};{4};", venteAccount, _currentDateCaisse, numCompte, u.Key, u.Value)
            sb.AppendLine()
          Next
        End If

        numCompte = GetNumCompte(_currentIdMag, "ac")
        If Not String.IsNullOrEmpty(numCompte) Then
          ' Emissions positives
          For Each p In emis.Where(Function(f) f.Value > 0)
            If gGlobalOptions.ExportComptableJournauxDedoubles Then
              sb.AppendFormat(String.Format("{0};{1};;{2};VTE DU {1};;{3}", _dedoubleVenteAccountName, _currentDateCaisse, _numCompteCA, p.Value))
              sb.AppendLine()
            End If
            sb.AppendFormat("{0};{1};;{2};VTE DU {1} {3};{4};", venteAccount, _currentDateCaisse, numCompte, p.Key, p.Value)
            sb.AppendLine()
          Next

          ' Utilisations negatives
          For Each u In util.Where(Function(f) f.Value < 0)
            If gGlobalOptions.ExportComptableJournauxDedoubles Then
              sb.AppendFormat(String.Format("{0};{1};;{2};VTE DU {1};{3};", _dedoubleVenteAccountName, _currentDateCaisse, _numCompteCA, -u.Value))
              sb.AppendLine()
            End If

            sb.AppendFormat("{0};{1};;{2};VTE DU {1} {3};;{4}", venteAccount, _currentDateCaisse, numCompte, u.Key, -u.Value)
            sb.AppendLine()
          Next
        End If

        Return sb.ToString

      Case ExportFormat.NT
        ' Les emissions et utilisations à exporter sont prises en spécial pack gratuit sur NT
        Dim sb As New System.Text.StringBuilder
        numCompte = GetNumCompte(_currentIdMag, "av")
        If Not String.IsNullOrEmpty(numCompte) Then
          ' Emissions negatives
          For Each p In emis.Where(Function(f) f.Value < 0)
            ' CStr follows the current culture, so the comma is replaced to keep a dot as the
            ' decimal separator. Each record advances _codeLigne by one.
            Dim ntRecord = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}C {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, CStr(-p.Value).Replace(",", "."), _codeLigne)
            ntRecord = ntRecord.PadRight(199, " "c)
            sb.AppendLine(ntRecord)
            _codeLigne += 1
          Next

          ' Utilisations positives
          For Each u In util.Where(Function(f) f.Value > 0)
            Dim ntRecord = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}D {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, CStr(u.Value).Replace(",", "."), _codeLigne)
            ntRecord = ntRecord.PadRight(199, " "c)
            sb.AppendLine(ntRecord)
            _codeLigne += 1
          Next
        End If

        numCompte = GetNumCompte(_currentIdMag, "ac")
        If Not String.IsNullOrEmpty(numCompte) Then
          ' Emissions positives
          For Each p In emis.Where(Function(f) f.Value > 0)
            Dim ntRecord = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}D {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, CStr(p.Value).Replace(",", "."), _codeLigne)
            ntRecord = ntRecord.PadRight(199, " "c)
            sb.AppendLine(ntRecord)
            _codeLigne += 1
          Next

          ' Utilisations negatives
          For Each u In util.Where(Function(f) f.Value < 0)
            Dim ntRecord = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}C {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, CStr(-u.Value).Replace(",", "."), _codeLigne)
            ntRecord = ntRecord.PadRight(199, " "c)
            sb.AppendLine(ntRecord)
            _codeLigne += 1
          Next

        End If

        ' Only positive bonMairie amounts are exported, as debits.
        numCompte = GetNumCompte(_currentIdMag, "bm")
        If Not String.IsNullOrEmpty(numCompte) Then
          For Each u In bonMairie.Where(Function(f) f.Value > 0)
            Dim ntRecord = String.Format("{0,-3}{1}OD{2,-8}                                VENTES DETAIL FR / {3,-13}D {4,19}N{5,-8}                         EUR", _codeMag, _currentDateCaisse, numCompte, _libelleMag, CStr(u.Value).Replace(",", "."), _codeLigne)
            ntRecord = ntRecord.PadRight(199, " "c)
            sb.AppendLine(ntRecord)
            _codeLigne += 1
          Next
        End If

        Return sb.ToString

    End Select

    Return Nothing
  End Function

  ''' <summary>
  ''' Semicolon format only. It needs both the "bq" account and the named account and a nonzero
  ''' amount. The amount's sign is kept as given.
  ''' </summary>
  Public Function GetLigneComptableBanque(nomCompte As String, montant As Double) As String
    If gGlobalOptions.FormatExportComptable <> ExportFormat.Sage Then Return Nothing

    Dim numCompteBq = GetNumCompte(_currentIdMag, "bq")
    Dim numCompte = GetNumCompte(_currentIdMag, nomCompte)
    If String.IsNullOrEmpty(numCompteBq) OrElse String.IsNullOrEmpty(numCompte) OrElse montant = 0 Then Return Nothing

    Dim sb As New System.Text.StringBuilder

    ' Ajouté "BQ" en colonne journal (1ère) et vidé la colonne numéro de pièce (3ème)
    sb.AppendFormat("BQ;{0};;{1};VTE DU {0} {2};;{3}", _currentDateCaisse, numCompte, _currentMag, montant)
    sb.AppendLine()

    ' Ajouté "BQ" en colonne journal (1ère) et vidé la colonne numéro de pièce (3ème)
    sb.AppendFormat("BQ;{0};;{1};{2} VTE DU {0} {3};{4};", _currentDateCaisse, numCompteBq, nomCompte.ToUpper, _currentMag, montant)
    sb.AppendLine()

    Return sb.ToString
  End Function

  ''' <summary>
  ''' Gives the next number to use rather than the last one written: starting at 10, one "caht" call
  ''' leaves 12, which can be passed as startCodeLigne to the next instance.
  ''' </summary>
  Public Function LastLine() As Integer
    Return _codeLigne
  End Function

End Class
