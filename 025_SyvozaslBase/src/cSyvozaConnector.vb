' Records this workstation and reads per-company settings in a remote client-management database,
' trying a first server and falling back to a second. Each public Shared method checks its input,
' calls a private overload of the same name with the first connection string, and uses the second
' string only when that overload signals failure: Nothing for nullable and string results, False
' for Boolean ones. The overloads open a short-lived dcGestCliDataContext, catch every exception
' and log it through LogSyvozaCxError. Most filter on slTools.defs.gCompanyCode and
' defs.MyPoste.PosteId, which must be set before calling.
Imports System.IO
Imports System.Xml.Serialization
Imports Syvoza.slTools

Public Class cSyvozaConnector
    Private Const user As String = "ENCRYPTED_USER_PLACEHOLDER"
    ''' <summary>
    ''' Encrypted password shared by both connection strings and decrypted when the shared fields
    ''' below are initialized.
    ''' </summary>
    Private Const pw As String = "ENCRYPTED_PASSWORD_PLACEHOLDER"

    ''' <summary>
    ''' Both strings are built once, on first use of the class, from a decrypted user id in Defs and
    ''' the decrypted pw. The 5-second connection timeout makes an unreachable server fail quickly
    ''' so the fallback is reached.
    ''' </summary>
    Private Shared cxStringAzure As String = String.Format("server=gcdb-cloud.example;Database=GestionClient;User id={0};Password={1};Connection Timeout=5", cTools.DecryptString(Defs.userAzure), cTools.DecryptString(pw))
    Private Shared cxStringSyvoza As String = String.Format("server=gcdb-site.example;Database=GestionClient;User id={0};Password={1};Connection Timeout=5", cTools.DecryptString(Defs.uid), cTools.DecryptString(pw))

    ''' <summary>
    ''' Returns True as soon as one server accepts the record; the second is tried only after the
    ''' first failed and was logged.
    ''' </summary>
    Public Shared Function StorePosteCx() As Boolean
        If StorePosteCx(cxStringAzure) Then Return True
        If StorePosteCx(cxStringSyvoza) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Upserts the ConnexionLog row keyed by company code and workstation id. SingleOrDefault
    ''' throws if several rows match, which lands in the Catch and returns False. companyCode,
    ''' idPoste and isCaisse are set only on a new row; name, version, date and IP address are
    ''' refreshed on every call.
    ''' </summary>
    Private Shared Function StorePosteCx(cxString As String) As Boolean
        Try
            Using dc As New dcGestCliDataContext(cxString)
                Dim pcx = (From f In dc.ConnexionLogs
                           Where f.companyCode = slTools.defs.gCompanyCode And f.idPoste = defs.MyPoste.PosteId).SingleOrDefault
                If pcx Is Nothing Then
                    pcx = New ConnexionLog
                    pcx.companyCode = slTools.defs.gCompanyCode
                    pcx.idPoste = defs.MyPoste.PosteId
                    pcx.isCaisse = defs.MyPoste.IsCaisse
                    dc.ConnexionLogs.InsertOnSubmit(pcx)
                End If
                pcx.nomPoste = defs.MyPoste.PosteName
                pcx.version = String.Format("{0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
                pcx.lastCxDate = Now
                pcx.AdresseIP = cTools.GetIPAddress
                ' One SubmitChanges writes either the pending insert or the update of the tracked
                ' row.
                dc.SubmitChanges()
            End Using
            Return True
        Catch ex As Exception
            LogSyvozaCxError(ex, "Erreur d'enregistrement chez Syvoza")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing company code returns False without contacting any server.
    ''' </summary>
    Public Shared Function IsUnderMaintenance() As Boolean
        If String.IsNullOrEmpty(slTools.defs.gCompanyCode) Then
            LogSyvozaCxError(Nothing, "Pas de code société défini (pas de license)")
            Return False
        End If

        Dim mnt = IsUnderMaintenance(cxStringAzure)
        ' Only Nothing, meaning the overload caught an exception, moves on to the second server;
        ' an unknown company already yields False and stops here.
        If mnt IsNot Nothing Then Return mnt

        mnt = IsUnderMaintenance(cxStringSyvoza)
        If mnt IsNot Nothing Then Return mnt

        'Not under maintenance
        Return False
    End Function

    ''' <summary>
    ''' Calls the data context's IsUnderMaintenance procedure, which fills maint through its ByRef
    ''' argument. A null result means the company code is unknown and is reported as not under
    ''' maintenance. After a caught exception the function ends without a Return, so it yields
    ''' Nothing and the caller falls back.
    ''' </summary>
    Private Shared Function IsUnderMaintenance(cxString As String) As Boolean?
        Try
            Using dc As New dcGestCliDataContext(cxString)
                Dim maint As Nullable(Of Boolean)
                dc.IsUnderMaintenance(slTools.defs.gCompanyCode, maint)
                If maint Is Nothing Then
                    LogSyvozaCxError(Nothing, "Code de société " & slTools.defs.gCompanyCode & " introuvable")
                    Return False
                Else
                    Return maint
                End If
            End Using
        Catch ex As Exception
            LogSyvozaCxError(ex, "Erreur de demande d'info de maintenance chez Syvoza")
        End Try
    End Function

    Public Shared Function HasAccessSyvozaStats() As Boolean
        If String.IsNullOrEmpty(slTools.defs.gCompanyCode) Then
            LogSyvozaCxError(Nothing, "Pas de code société défini (pas de license)")
            Return False
        End If

        Dim ret = HasAccessSyvozaStats(cxStringAzure)
        ' As with maintenance, False from an unknown company ends the search; only Nothing tries
        ' the second server.
        If ret IsNot Nothing Then Return ret

        ret = HasAccessSyvozaStats(cxStringSyvoza)
        If ret IsNot Nothing Then Return ret

        'Just in case
        Return False
    End Function

    ''' <summary>
    ''' Shape read from the SyvozaStatsOptions column by XmlSerializer, for example
    ''' &lt;OptionsStats&gt;&lt;AllowAccess&gt;true&lt;/AllowAccess&gt;&lt;/OptionsStats&gt;.
    ''' </summary>
    Public Class OptionsStats
        Public Property AllowAccess As Boolean
    End Class

    Private Shared Function HasAccessSyvozaStats(cxString As String) As Boolean?
        Try
            Using dc As New dcGestCliDataContext(cxString)
                ' Takes the first Serveur row whose cleiPhone equals the company code; a missing
                ' row and a null column both give Nothing here.
                Dim options = (From s In dc.Serveur Where s.cleiPhone = slTools.defs.gCompanyCode Select s.SyvozaStatsOptions).FirstOrDefault
                If options Is Nothing Then
                    LogSyvozaCxError(Nothing, "Code de société " & slTools.defs.gCompanyCode & " introuvable")
                    Return False
                End If
                Dim xs = New XmlSerializer(GetType(OptionsStats))
                Using stringReader = New StringReader(options)
                    ' Malformed XML or another root element throws; the Catch logs it and the
                    ' function returns Nothing, so the next server is tried.
                    Dim s = CType(xs.Deserialize(stringReader), OptionsStats)
                    Return s.AllowAccess
                End Using
            End Using
        Catch ex As Exception
            LogSyvozaCxError(ex, "Erreur de demande d'info de maintenance chez Syvoza")
        End Try
    End Function

    ''' <summary>
    ''' Same XML pattern for the SMSOptions column; only Code is read.
    ''' </summary>
    Public Class OptionsSMS
        Public Property Code As String
    End Class

    Public Shared Function GetSMSCode() As String
        If String.IsNullOrEmpty(slTools.defs.gCompanyCode) Then
            LogSyvozaCxError(Nothing, "Pas de code société défini (pas de license)")
            Return ""
        End If

        Dim ret = GetSMSCode(cxStringAzure)
        ' An empty string from the overload counts as an answer, so the second server is asked
        ' only when the first returned Nothing.
        If ret IsNot Nothing Then Return ret

        ret = GetSMSCode(cxStringSyvoza)
        If ret IsNot Nothing Then Return ret

        'Just in case
        Return ""
    End Function

    Private Shared Function GetSMSCode(cxString As String) As String
        Try
            Using dc As New dcGestCliDataContext(cxString)
                Dim options = (From s In dc.Serveur Where s.cleiPhone = slTools.defs.gCompanyCode Select s.SMSOptions).FirstOrDefault
                ' No row or no SMS options gives an empty string, which stops the fallback.
                If options Is Nothing Then Return ""
                Dim xs = New XmlSerializer(GetType(OptionsSMS))
                Using stringReader = New StringReader(options)
                    Dim s = CType(xs.Deserialize(stringReader), OptionsSMS)
                    ' A missing Code element leaves Code as Nothing, which also sends the caller
                    ' on to the second server.
                    Return s.Code
                End Using
            End Using
        Catch ex As Exception
            LogSyvozaCxError(ex, "Erreur de demande d'info de maintenance chez Syvoza")
        End Try
    End Function

    Public Shared Function SavePosteGuid(guid As String) As Boolean
        If String.IsNullOrEmpty(slTools.defs.gCompanyCode) Then
            LogSyvozaCxError(Nothing, "Pas de code société défini (pas de license)")
            Return False
        End If

        ' A null guid is refused before any connection is opened.
        If guid Is Nothing Then Return False

        Dim ret = SavePosteGuid(cxStringAzure, guid)
        If ret Then Return True

        ret = SavePosteGuid(cxStringSyvoza, guid)
        If ret Then Return True

        'Just in case
        Return False
    End Function

    ''' <summary>
    ''' Replaces this workstation's MobileAccess row in two submits: the first existing row for the
    ''' company and workstation is deleted, then a new row with the given guid is inserted. Only one
    ''' pre-existing row is removed per call.
    ''' </summary>
    Private Shared Function SavePosteGuid(cxString As String, guid As String) As Boolean
        Try
            Using dc As New dcGestCliDataContext(cxString)
                Dim access = (From x In dc.MobileAccesses Where x.codeCompany = slTools.defs.gCompanyCode AndAlso x.idPoste = defs.MyPoste.PosteId).FirstOrDefault
                If access IsNot Nothing Then
                    dc.MobileAccesses.DeleteOnSubmit(access)
                    dc.SubmitChanges()
                End If

                access = New MobileAccess() With {.codeCompany = slTools.defs.gCompanyCode,
                                                  .guid = guid,
                                                  .idPoste = defs.MyPoste.PosteId}
                dc.MobileAccesses.InsertOnSubmit(access)
                dc.SubmitChanges()

                Return True
            End Using
        Catch ex As Exception
            LogSyvozaCxError(ex, "Erreur de sauvegarde de l'utilisateur dans GC: " & ex.Message)
            Return False
        End Try
    End Function

    Public Shared Function ReadPosteGuid() As String
        If String.IsNullOrEmpty(slTools.defs.gCompanyCode) Then
            LogSyvozaCxError(Nothing, "Pas de code société défini (pas de license)")
            Return Nothing
        End If

        Dim ret = ReadPosteGuid(cxStringAzure)
        If ret IsNot Nothing Then Return ret

        ret = ReadPosteGuid(cxStringSyvoza)
        ' Unlike the other lookups, the second server's result is returned as is, so the caller
        ' gets Nothing when both servers fail.
        Return ret
    End Function

    Private Shared Function ReadPosteGuid(cxString As String) As String
        Try
            Using dc As New dcGestCliDataContext(cxString)
                Dim access = (From x In dc.MobileAccesses Where x.codeCompany = slTools.defs.gCompanyCode AndAlso x.idPoste = defs.MyPoste.PosteId).FirstOrDefault
                ' An empty string means no guid is registered for this workstation; it is returned
                ' without trying the second server.
                If access Is Nothing Then Return ""
                Return access.guid
            End Using
        Catch ex As Exception
            LogSyvozaCxError(ex, "Erreur de lecture du guid dans GC: " & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A null guid counts as already deleted. The company code is not checked on this path.
    ''' </summary>
    Public Shared Function DeleteVendeurGuid(guid As String) As Boolean
        If guid Is Nothing Then Return True

        Dim ret = DeleteVendeurGuid(cxStringAzure, guid)
        If ret Then Return True

        ret = DeleteVendeurGuid(cxStringSyvoza, guid)
        Return ret
    End Function

    Private Shared Function DeleteVendeurGuid(cxString As String, guid As String) As Boolean
        Try
            Using dc As New dcGestCliDataContext(cxString)
                ' Matches on guid alone, across all companies and workstations. Only the first
                ' match is deleted, and finding no match still returns True.
                Dim access = (From x In dc.MobileAccesses Where x.guid = guid).FirstOrDefault
                If access IsNot Nothing Then
                    dc.MobileAccesses.DeleteOnSubmit(access)
                    dc.SubmitChanges()
                End If
                Return True
            End Using
        Catch ex As Exception
            LogSyvozaCxError(ex, "Erreur d'effacemernt du vendeur dans GC: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every Catch block in the class reports here, as do the unknown-company cases of the
    ''' maintenance and stats checks. Each entry goes to cTools.QuickLogToFile under the file name
    ''' slsCxError.log, with ex as Nothing when there is no exception.
    ''' </summary>
    Private Shared Sub LogSyvozaCxError(ex As Exception, message As String)
        cTools.QuickLogToFile("slsCxError.log", ex, message)
    End Sub
End Class
