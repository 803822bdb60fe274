' Owns one SQL Server connection and at most one transaction on it. The constructor registers the
' instance in defs.gTxMgr, and Login stores the credentials in defs.gDBConfigMgr before opening a
' connection from its connection string. StartTransaction, CommitTransaction and
' RollbackTransaction then work on that open connection through a shared field. CheckSQLConnection
' probes network and database reachability with separate short-lived connections, and Disconnect
' or Dispose closes the main one. All tracing goes through the shared CBaseTrace object.
Imports System.Data.SqlClient
Imports Syvoza.slTools

Public Class TransactionMgr : Implements IDisposable
    Private disposed As Boolean = False
    ''' <summary>
    ''' Closes the main connection only when called with disposing True; the flag is set on either
    ''' path, so any later call does nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                Disconnect()
            End If
        End If
        Me.disposed = True
    End Sub
    Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    
    Dim tr As CBaseTrace = CBaseTrace.GetTracePtr()
    ''' <summary>
    ''' Main connection, created by ConnectToDB and set to Nothing by Disconnect; cx exposes it and
    ''' transactions are begun on it.
    ''' </summary>
    Dim dbConnection As SqlConnection
    ''' <summary>
    ''' Backs isConnected; set only after Open succeeds and cleared by Disconnect.
    ''' </summary>
    Dim isCon As Boolean

    Public changeServerIfNoConnect As Boolean = True
    
    ''' <summary>
    ''' Derives the password text from the given string: Azure databases use cTools.BuildPassword,
    ''' other servers use cTools.ScrambleString. Login(user) passes the user name itself as the
    ''' input.
    ''' </summary>
    Public Shared Function BuildPassword(ByVal str As String, ByVal isForAzureDB As Boolean) As String
        Dim pwd As String
        If isForAzureDB Then
            pwd = cTools.BuildPassword(str)
        Else
            pwd = cTools.ScrambleString(str)
        End If
        Return pwd
    End Function
    
    ''' <summary>
    ''' Each new instance replaces the global defs.gTxMgr, and Login connects through defs.gTxMgr
    ''' rather than Me, so it relies on this instance being the one registered.
    ''' </summary>
    Public Sub New()
        defs.gTxMgr = Me
    End Sub
    
    ''' <summary>
    ''' Logs in with a user name and password decrypted from built-in strings, showing only the
    ''' short error message on failure.
    ''' </summary>
    Public Function LoginSa() As Boolean
        Return Login(cTools.DecryptString("ÆÉßÜ¦ÏÉå"), cTools.DecryptString(""), False)
    End Function
    
    ''' <summary>
    ''' The password is derived from the user name by BuildPassword, with the Azure choice read from
    ''' the current configuration, and a failed connection shows the detailed SQL error.
    ''' </summary>
    Public Function Login(ByVal user As String) As Boolean
        Return Login(user, BuildPassword(user, defs.gDBConfigMgr.AzureDB), True)
    End Function

    ''' <summary>
    ''' Explicit password; a failed connection shows only the short message.
    ''' </summary>
    Public Function Login(ByVal user As String, ByVal password As String) As Boolean
        Return Login(user, password, False)
    End Function
    
    ''' <summary>
    ''' If already connected this returns True at once and keeps the earlier credentials. Otherwise
    ''' the credentials are written into the configuration first, because ConnectToDB builds its
    ''' connection string from there; on success the database user id is stored and the options are
    ''' saved.
    ''' </summary>
    Private Function Login(ByVal user As String, ByVal password As String, ByVal displayDetailledError as Boolean) As Boolean
        tr.TraceFunctionEntry()
        Try
        If isConnected Then
            tr.TraceMsg("Déjà connecté")
            Return True
        End If

        defs.gDBConfigMgr.UserName = user
        defs.gDBConfigMgr.Password = password

        If defs.gTxMgr.ConnectToDB(displayDetailledError) Then
            ' A failed GetUserId call is ignored, leaving the previous userId in place rather than
            ' failing the login.
            Try : defs.gDBConfigMgr.userId = UserId : Catch ex As Exception : End Try
            defs.gDBConfigMgr.SaveOptions()
            Return True
        End If
        Return False
        Finally
            tr.TraceFunctionExit()
        End Try
    End Function
    
    ''' <summary>
    ''' Runs the stored procedure GetUserId and returns its output parameter id; the 0 passed in is
    ''' only the initial value.
    ''' </summary>
    Private Shared ReadOnly Property UserId As Integer
        Get
            Using p As New cProcExec("GetUserId")
                p.AddParam("id", 0, ParameterDirection.Output)
                p.Exec()
                Return p.IntParamValue("id")
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Opens a new connection on each call from the configured connection string. Only SqlException
    ''' is caught: it is traced and shown in a message box, with the full exception text when
    ''' displayDetailledError is True, and the method returns False. Other exceptions reach the
    ''' caller after the Finally block traces.
    ''' </summary>
    Private Function ConnectToDB(ByVal displayDetailledError as Boolean) As Boolean
        tr.TraceFunctionEntry()
        Try
            dbConnection = New SqlConnection(defs.gDBConfigMgr.cxString)
            dbConnection.Open()
            isCon = True
        Catch ex As SqlException
            tr.TraceMsg("Connexion à la base de données impossible: " & cTools.GetFullExceptionText(ex))
            If displayDetailledError Then
                SyvozaMessage.Show(My.Resources.TxtConnexionALaBaseDeDonneesImpossible & ControlChars.NewLine & cTools.GetFullExceptionText(ex), My.Resources.TxtConnectionALaBase, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
            Else
                SyvozaMessage.Show(My.Resources.ErrorConnexionALaBaseDeDonneesImpossibleVerifiezVotreNom, My.Resources.TxtConnectionALaBase, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
            End If
        Finally
            tr.TraceVar("isCon", isCon)
            tr.TraceVar("cxString", defs.gDBConfigMgr.tracecxString)
        End Try
        tr.TraceFunctionExit()
        Return isCon
    End Function

    ''' <summary>
    ''' Does nothing when not connected, so a second call, or Dispose after a manual Disconnect, has
    ''' no effect.
    ''' </summary>
    Public Sub Disconnect()
        tr.TraceFunctionEntry()
        If isConnected Then
            tr.TraceMsg("disconnect")
            dbConnection.Close()
            dbConnection.Dispose()
            dbConnection = Nothing
            isCon = False
        End If
        tr.TraceFunctionExit()
    End Sub

    Public ReadOnly Property cx() As SqlConnection
        Get
            Return dbConnection
        End Get
    End Property

    Public ReadOnly Property isConnected() As Boolean
        Get
            Return isCon
        End Get
    End Property

    ''' <summary>
    ''' Tests a connection by running a trivial SELECT; any exception, including one from a closed
    ''' connection or Nothing, yields False instead of propagating.
    ''' </summary>
    Public Function IsCurrentConnectionStillOpened(ByVal aConnection As SqlConnection) As Boolean
        Try
            Dim cmd As New SqlCommand("SELECT date=getdate()", aConnection)
            Dim dr As SqlDataReader = cmd.ExecuteReader
            dr.Close()

            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks in two stages. The network check runs only for a remote server, not for (local) or
    ''' this computer's name. If that passes, a separate connection is opened with the current
    ''' connection string: when logged in it also runs a query, and when not logged in it first
    ''' replaces the configured credentials with the built-in ones. The main connection is left
    ''' untouched.
    ''' </summary>
    Public Function CheckSQLConnection() As Syvoza.slTools.defs.ConnectionStatus
        tr.TraceFunctionEntry()
        Dim err As Syvoza.slTools.defs.ConnectionStatus = Syvoza.slTools.defs.ConnectionStatus.Success
        
        If defs.gDBConfigMgr.server <> "(local)" AndAlso defs.gDBConfigMgr.server <> My.Computer.Name Then
            tr.TraceMsg("Verification de la connexion à " & defs.gDBConfigMgr.server)
            err = cTools.CheckNetworkConnection(defs.gDBConfigMgr.server)
        End If

        If err <> Syvoza.slTools.defs.ConnectionStatus.Success Then
            tr.TraceMsg("Erreur: " & cTools.GetConnexionErrorStr(err))
        Else
            tr.TraceMsg("Pas d'erreur")
            If isConnected Then
                tr.TraceMsg("Verification de l'acces à la base")
                Dim dr As SqlDataReader = Nothing
                Dim sql As String = "SELECT date=getdate()"
                Dim cx As SqlConnection = Nothing

                Try
                    cx = New SqlConnection(defs.gDBConfigMgr.cxString)
                    cx.Open()

                    Dim cmd As New SqlCommand(sql, cx)
                    dr = cmd.ExecuteReader

                    err = Syvoza.slTools.defs.ConnectionStatus.Success
                    tr.TraceMsg("Acces à la base ok")
                Catch e As Exception
                    tr.TraceMsg("Erreur: " & cTools.GetFullExceptionText(e))
                    ' Any failure of the open or the query counts as AccessDenied.
                    err = Syvoza.slTools.defs.ConnectionStatus.AccessDenied
                Finally
                    If dr IsNot Nothing Then dr.Close()
                    If cx IsNot Nothing Then cx.Close()
                End Try
            Else
                ' These values stay in the configuration after the check, so the next Login must
                ' write its own credentials, which it does before connecting.
                defs.gDBConfigMgr.UserName = cTools.DecryptString("ÆÉßÜ¦ÏÉå")
                defs.gDBConfigMgr.Password = cTools.DecryptString("")

                Dim cx As SqlConnection = Nothing

                Try
                    cx = New SqlConnection(defs.gDBConfigMgr.cxString)
                    cx.Open()
                    err = Syvoza.slTools.defs.ConnectionStatus.Success

                    ' Exit Try leaves the block once the Finally has closed the test connection.
                    Exit Try
                Catch ex As SqlException
                    tr.TraceMsg(cTools.GetFullExceptionText(ex))
                    err = Syvoza.slTools.defs.ConnectionStatus.AccessDenied
                Catch ex As Exception
                    tr.TraceMsg("EXCEPTION inconnue lors de l'ouverture de la connection: " + ex.Message)
                    tr.TraceMsg(cTools.GetFullExceptionText(ex))
                    err = Syvoza.slTools.defs.ConnectionStatus.Success
                Finally
                    If cx IsNot Nothing Then cx.Close()
                End Try
            End If
        End If

        tr.TraceFunctionExit(err.ToString)
        Return err
    End Function

    ''' <summary>
    ''' Nothing means no transaction is in progress, which HasTransactionInProgress reports.
    ''' </summary>
    Private _currentTransaction As SqlTransaction
    Public ReadOnly Property CurrentTransaction() As SqlTransaction
        Get
            Return _currentTransaction
        End Get
    End Property
    ''' <summary>
    ''' Does nothing if a transaction is already open, so nested calls share the outer one. If
    ''' BeginTransaction fails and the probe shows the connection is unusable, the same connection
    ''' is reopened and the begin retried once. If the connection still answers or the retry fails,
    ''' the original exception is rethrown.
    ''' </summary>
    Public Sub StartTransaction()
        tr.TraceFunctionEntry()
        If _currentTransaction Is Nothing Then
            Try
                _currentTransaction = dbConnection.BeginTransaction("slTrans")
            Catch ex As Exception
                tr.TraceMsg("Exception lors de l'ouverture de la transaction:" + cTools.GetFullExceptionText(ex))
                If Not IsCurrentConnectionStillOpened(dbConnection) Then
                    tr.TraceMsg("La connexion a été fermée: reconnexion et ré-exécution")
                    Try
                        dbConnection.Open()
                        _currentTransaction = dbConnection.BeginTransaction("slTrans")
                        Return
                    Catch ex2 As Exception
                        tr.TraceMsg("impossible de se reconnecter")
                    End Try
                End If
                ' Throw without an argument rethrows ex from the enclosing Catch, keeping its
                ' stack trace.
                Throw
            End Try
        End If
        tr.TraceFunctionExit()

    End Sub

    ''' <summary>
    ''' Commits, disposes and clears the transaction so the next StartTransaction begins a new one;
    ''' with no open transaction it does nothing. If Commit throws, the field keeps the transaction.
    ''' </summary>
    Public Sub CommitTransaction()
        If _currentTransaction IsNot Nothing Then
            _currentTransaction.Commit()
            _currentTransaction.Dispose()
            _currentTransaction = Nothing
        End If
    End Sub

    Public Sub RollbackTransaction()
        If _currentTransaction IsNot Nothing Then
            ' The name matches the one given to BeginTransaction in StartTransaction.
            _currentTransaction.Rollback("slTrans")
            _currentTransaction.Dispose()
            _currentTransaction = Nothing
        End If
    End Sub

    Public Function HasTransactionInProgress() As Boolean
        Return _currentTransaction IsNot Nothing
    End Function
End Class
