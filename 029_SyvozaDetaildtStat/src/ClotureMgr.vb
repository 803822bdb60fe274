Imports Syvoza.slConnect

''' <summary>
''' Fiscal closing of the till data. An exercise is a year ending on the date kept in the option
''' DateCloture (the 31st of December when unset); closing a store for a period (Cloture) records
''' its tickets count, turnover and VAT in ClotureFiscale with the perpetual total and a
''' fingerprint chained to the store's previous closing, and validates its tills (CaisseCloture).
''' LastClotureDate keeps the end of the last exercise closed, LastArchiveDate the last archive.
''' </summary>
Public NotInheritable Class ClotureMgr

    Private Sub New()
    End Sub

    ''' <summary>End of the current exercise.</summary>
    Public Shared ReadOnly Property FinExercice As Date
        Get
            Dim d As Date = ReadDate(cMiscOpt.MiscOpt.DateCloture)
            If d = Nothing Then d = New Date(Today.Year, 12, 31)
            Return d
        End Get
    End Property

    ''' <summary>
    ''' The dates are kept in French, as Admin (frmOptions, which forces French dates) reads and
    ''' writes DateCloture, whatever the culture of the program that runs this.
    ''' </summary>
    Private Shared ReadOnly Francais As New Globalization.CultureInfo("fr-FR")

    Private Shared Function ReadDate(opt As cMiscOpt.MiscOpt) As Date
        Dim d As Date
        Date.TryParse(cMiscOpt.GetOption(opt), Francais, Globalization.DateTimeStyles.None, d)
        Return d
    End Function

    Private Shared Sub WriteDate(opt As cMiscOpt.MiscOpt, value As Date)
        cMiscOpt.SetOption(opt, value.ToString(Francais))
    End Sub

    ''' <summary>Run at the back office's start: sets the end of the current exercise when unset.</summary>
    Public Shared Sub Init()
        If ReadDate(cMiscOpt.MiscOpt.DateCloture) = Nothing Then
            WriteDate(cMiscOpt.MiscOpt.DateCloture, New Date(Today.Year, 12, 31))
        End If
    End Sub

    ''' <summary>
    ''' True once when today is past the end of the exercise: the next exercise becomes current.
    ''' </summary>
    Public Shared Function DetectPeriodeChange() As Boolean
        Dim fin As Date = FinExercice
        If Today <= fin Then Return False
        While Today > fin
            fin = fin.AddYears(1)
        End While
        WriteDate(cMiscOpt.MiscOpt.DateCloture, fin)
        Return True
    End Function

    ''' <summary>The last exercise closed has not been archived since.</summary>
    Public Shared Function MustArchive() As Boolean
        Dim lastCloture As Date = ReadDate(cMiscOpt.MiscOpt.LastClotureDate)
        If lastCloture = Nothing Then Return False
        Return ReadDate(cMiscOpt.MiscOpt.LastArchiveDate) < lastCloture
    End Function

    ''' <summary>
    ''' The alert about the previous exercise when a store that sold during it is not closed; an
    ''' empty string when there is nothing to report.
    ''' </summary>
    Public Shared Function CheckPreviousCloture() As String
        Dim fin As Date = FinExercice.AddYears(-1)
        Dim debut As Date = fin.AddYears(-1).AddDays(1)
        Dim mags As New List(Of String)
        Using pr As New cProcExec("dtStat_MagasinsNonClotures")
            pr.AddParam("datedebut", debut)
            pr.AddParam("datefin", fin)
            Using rd As SqlClient.SqlDataReader = pr.ExecReader()
                While rd.Read()
                    mags.Add(rd.GetString(0))
                End While
            End Using
        End Using
        If mags.Count = 0 Then Return ""
        Return String.Format("La période fiscale du {0:d} au {1:d} n'est pas clôturée pour: {2}.", debut, fin, String.Join(", ", mags))
    End Function

    ''' <summary>Closes a store for a period; returns the id of the closing.</summary>
    Public Shared Function Cloture(ByVal idMag As Integer, ByVal debut As Date, ByVal fin As Date) As Integer
        Dim id As Integer
        Using pr As New cProcExec("dtStat_ClotureFiscale")
            pr.AddParam("idMag", idMag)
            pr.AddParam("datedebut", debut)
            pr.AddParam("datefin", fin)
            pr.AddParam("id", 0, ParameterDirection.Output)
            pr.Exec()
            id = pr.IntParamValue("id")
        End Using
        Dim r As DataRow = ReadCloture(id)
        SqlUtils.ExecSimpleProc("dtStat_SetEmpreinteCloture", "id", id, "empreinte", Empreinte(r, CStr(r("empreintePrec"))))
        If ReadDate(cMiscOpt.MiscOpt.LastClotureDate) < fin Then WriteDate(cMiscOpt.MiscOpt.LastClotureDate, fin)
        Return id
    End Function

    Private Shared Function ReadCloture(ByVal id As Integer) As DataRow
        Dim dt As New DataTable
        Using pr As New cProcExec("dtStat_LireCloture")
            pr.AddParam("id", id)
            Using rd As SqlClient.SqlDataReader = pr.ExecReader()
                dt.Load(rd)
            End Using
        End Using
        Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' SHA-256 of the closing's figures and of the previous closing's fingerprint of the store.
    ''' </summary>
    Public Shared Function Empreinte(ByVal r As DataRow, ByVal empreintePrec As String) As String
        Dim text As String = String.Join(";", CInt(r("idMag")), CDate(r("dateDebut")).ToString("yyyyMMdd"), CDate(r("dateFin")).ToString("yyyyMMdd"),
                                         CInt(r("nbrTickets")), CDec(r("montantTTC")).ToString("0.00", Globalization.CultureInfo.InvariantCulture),
                                         CDec(r("montantTVA")).ToString("0.00", Globalization.CultureInfo.InvariantCulture),
                                         CDec(r("cumulPerpetuel")).ToString("0.00", Globalization.CultureInfo.InvariantCulture), empreintePrec)
        Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(text))).Replace("-", "")
        End Using
    End Function

End Class
