Imports Syvoza.slTools
Imports Syvoza.slConfigMgr

Public Class cProcExec
  Implements System.IDisposable
  ''' <summary>
  ''' Set after the first Dispose so the cleanup below runs once.
  ''' </summary>
  Private disposed As Boolean

  Private tr As CBaseTrace = CBaseTrace.GetTracePtr()

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  ''' <summary>
  ''' The connection taken from gTxMgr.cx is left open. Only a connection this instance opened, in
  ''' the constructor or during a reconnect in Exec, is closed and disposed. With disposing False,
  ''' no managed object is touched.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Me.disposed = False Then
      If disposing Then
        sqlComm.Dispose()
        sqlComm = Nothing
        If myCon IsNot gTxMgr.cx Then
          myCon.Close()
          myCon.Dispose()
          myCon = Nothing
        End If
      End If
    End If
    Me.disposed = True
  End Sub

  Private procName As String
  Private displayError As Boolean = True

  Private sqlComm As SqlClient.SqlCommand
  Private myCon As SqlClient.SqlConnection

  ''' <summary>
  ''' Separates the procedure name and each parameter value in the lines built by WriteProcValues
  ''' and split by ReadProcValues, so saved values must not contain this character or the field
  ''' count read back will not match.
  ''' </summary>
  Private procParamSep As Char = Chr(&HA6) ' Chr(166)

  Public Sub New(ByVal storedProcName As String)
    Me.New(storedProcName, False)
  End Sub

  ''' <summary>
  ''' With createConnection True, the instance owns a newly opened connection and runs outside any
  ''' transaction. Otherwise it reuses gTxMgr.cx and enlists in gTxMgr.CurrentTransaction as it
  ''' stands at construction time, so a transaction begun later is not picked up. Commands start
  ''' with a 120 second timeout.
  ''' </summary>
  Public Sub New(ByVal storedProcName As String, ByVal createConnection As Boolean)
    procName = storedProcName
    If createConnection Then
      myCon = New SqlClient.SqlConnection(gDBConfigMgr.cxString)
      myCon.Open()
    Else
      myCon = gTxMgr.cx
    End If

    sqlComm = New SqlClient.SqlCommand
    sqlComm.CommandType = CommandType.StoredProcedure
    sqlComm.CommandText = procName
    sqlComm.Connection = myCon
    sqlComm.CommandTimeout = 120
    If Not createConnection Then
      sqlComm.Transaction = gTxMgr.CurrentTransaction
    End If
  End Sub

  Public Property CommandTimeout() As Integer
    Get
      Return sqlComm.CommandTimeout
    End Get
    Set(ByVal Value As Integer)
      sqlComm.CommandTimeout = Value
    End Set
  End Property

  Public Sub NoErrorDisplay()
    displayError = False
  End Sub

  Public Sub SetExecutionTimeout(ByVal timeout As Integer)
    sqlComm.CommandTimeout = timeout
  End Sub

  Public Sub AddParam(ByVal paramName As String, ByVal paramVal As Object)
    AddParam(paramName, paramVal, ParameterDirection.Input)
  End Sub

  Public Sub AddParam(ByVal paramName As String, ByVal paramVal As Object, ByVal direction As ParameterDirection)
    Dim param As SqlClient.SqlParameter
    param = New SqlClient.SqlParameter("@" + paramName, paramVal)
    param.Direction = direction
    If paramVal.GetType Is GetType(Decimal) Then
      param.Scale = 2
      param.Precision = 19
    End If
    sqlComm.Parameters.Add(param)
  End Sub

  ''' <summary>
  ''' Declares a VarChar of explicit size, which output strings need for their returned length;
  ''' paramVal may be Nothing here since its type is not inspected.
  ''' </summary>
  Public Sub AddParam(ByVal paramName As String, ByVal paramVal As String, ByVal size As Integer, ByVal direction As ParameterDirection)
    Dim param As SqlClient.SqlParameter
    param = New SqlClient.SqlParameter("@" + paramName, SqlDbType.VarChar, size)
    param.Direction = direction
    param.Value = paramVal
    sqlComm.Parameters.Add(param)
  End Sub

  Public Sub AddIntReturnValue()
    AddParam("retValue", 0, ParameterDirection.ReturnValue)
  End Sub

  ''' <summary>
  ''' Checks the name first and throws if it was never added, so the same command can be rerun with
  ''' new values without rebuilding its parameter list.
  ''' </summary>
  Public Sub ChangeParamValue(ByVal paramName As String, ByVal paramVal As Object)
    If Not sqlComm.Parameters.Contains("@" + paramName) Then
      Throw New cTools.SyvozaException("Nom de paramètre incorrect.")
    End If
    sqlComm.Parameters("@" + paramName).Value = paramVal
  End Sub

  ''' <summary>
  ''' Unlike ChangeParamValue there is no existence check; an unknown name fails inside the
  ''' parameter collection.
  ''' </summary>
  Private ReadOnly Property GetParamValue(ByVal paramName As String) As Object
    Get
      Return sqlComm.Parameters("@" + paramName).Value
    End Get
  End Property

  ''' <summary>
  ''' These getters are meant for after Exec. DBNull maps to the type's default, here False; any
  ''' other value goes through Visual Basic's implicit conversion, so a value of an incompatible
  ''' type raises InvalidCastException.
  ''' </summary>
  Public ReadOnly Property BoolParamValue(ByVal paramName As String) As Boolean
    Get
      Dim retVal As Object
      retVal = GetParamValue(paramName)
      If retVal Is DBNull.Value Then
        Return False
      Else
        Return retVal
      End If
    End Get
  End Property
  Public ReadOnly Property IntParamValue(ByVal paramName As String) As Integer
    Get
      Dim retVal As Object
      retVal = GetParamValue(paramName)
      If retVal Is DBNull.Value Then
        Return 0
      Else
        Return retVal
      End If
    End Get
  End Property
  Public ReadOnly Property LngParamValue(ByVal paramName As String) As Long
    Get
      Dim retVal As Object
      retVal = GetParamValue(paramName)
      If retVal Is DBNull.Value Then
        Return 0
      Else
        Return retVal
      End If
    End Get
  End Property
  ''' <summary>
  ''' DBNull gives DateTime.MinValue, which callers can test for as "no date".
  ''' </summary>
  Public ReadOnly Property DateParamValue(ByVal paramName As String) As DateTime
    Get
      Dim retVal As Object
      retVal = GetParamValue(paramName)
      If retVal Is DBNull.Value Then
        Return DateTime.MinValue
      Else
        Return retVal
      End If
    End Get
  End Property
  Public ReadOnly Property StrParamValue(ByVal paramName As String) As String
    Get
      Return StrParamValue(paramName, True)
    End Get
  End Property
  ''' <summary>
  ''' allowNULL picks what a DBNull becomes: Nothing when True (the default through the one-argument
  ''' overload), an empty string when False.
  ''' </summary>
  Public ReadOnly Property StrParamValue(ByVal paramName As String, ByVal allowNULL As Boolean) As String
    Get
      Dim retVal As Object
      retVal = GetParamValue(paramName)
      If retVal Is DBNull.Value Then
        If allowNULL Then
          Return Nothing
        Else
          Return ""
        End If
      Else
        Return retVal
      End If
    End Get
  End Property
  Public ReadOnly Property DblParamValue(ByVal paramName As String) As Double
    Get
      Dim retVal As Object
      retVal = GetParamValue(paramName)
      If retVal Is DBNull.Value Then
        Return 0
      Else
        Return retVal
      End If
    End Get
  End Property
  Public ReadOnly Property DecParamValue(ByVal paramName As String) As Decimal
    Get
      Dim retVal As Object
      retVal = GetParamValue(paramName)
      If retVal Is DBNull.Value Then
        ' Nothing converted to Decimal is 0, so a DBNull reads as 0 here like the other numeric
        ' getters.
        Return Nothing
      Else
        Return retVal
      End If
    End Get
  End Property

  ''' <summary>
  ''' Reads the value registered by AddIntReturnValue; a null return reads as 0.
  ''' </summary>
  Public ReadOnly Property IntReturnValue() As Integer
    Get
      Return IntParamValue("retValue")
    End Get
  End Property


  ''' <summary>
  ''' Removes all parameters but keeps the procedure name, connection, transaction and timeout, so
  ''' the object can be refilled for another call.
  ''' </summary>
  Public Sub ClearParam()
    sqlComm.Parameters.Clear()
  End Sub

  ''' <summary>
  ''' Returns True when the call succeeds. It returns False only after NoErrorDisplay has been
  ''' called and a SqlException occurs; with error display on, a failure ends in an exception, a
  ''' retry or process exit. A closed connection is reopened before running.
  ''' </summary>
  Public Function Exec() As Boolean
    tr.TraceFunctionEntry(False)
    tr.TraceVar("procName", procName, TraceLevel.Verbose)
    If gTxMgr Is Nothing Then
      tr.TraceFunctionExit("Throw Ex (erreur txMgr)")
      Throw New cTools.SyvozaException("Erreur d'initialisation de la procédure stockée. txMgr non initialisé")
    End If


    If myCon.State <> ConnectionState.Open Then
      myCon.Open()
    End If
    sqlComm.Connection = myCon
    Try
      sqlComm.ExecuteNonQuery()
    Catch ex As SqlClient.SqlException
      If displayError Then
        ' If the connection dropped, it is replaced by a new private one, closing the old one only
        ' when it is not gTxMgr.cx; from then on Dispose closes it. Inside a transaction the
        ' command is not rerun on the new connection. A failed reconnect is only traced and falls
        ' through to the check below.
        If Not gTxMgr.IsCurrentConnectionStillOpened(myCon) Then
          tr.TraceMsg("La connexion a été fermée: reconnexion et reexecution", TraceLevel.Verbose)
          Try
            If myCon IsNot gTxMgr.cx Then
              myCon.Close()
              myCon.Dispose()
            End If
            myCon = New SqlClient.SqlConnection(gDBConfigMgr.cxString)
            myCon.Open()
            sqlComm.Connection = myCon
            If gTxMgr.CurrentTransaction IsNot Nothing Then
              tr.TraceMsg("dans une transaction: on laisse passer sans retenter l'execution", TraceLevel.Verbose)
            Else
              sqlComm.ExecuteNonQuery()
              tr.TraceFunctionExit("True 2")
              Return True
            End If
          Catch ex2 As Exception
            tr.TraceMsg("impossible de se reconnecter: " & ex2.ToString(), TraceLevel.Verbose)
          End Try
        End If
        Dim catchErr As ConnectionStatus
        ' A result of zero, traced as still connected, means the server is reachable. The
        ' exception is then treated as an SQL error and rethrown with procName followed by a
        ' name/value pair for each parameter in order, DBNull shown as "<NULL>".
        catchErr = gTxMgr.CheckSQLConnection()
        If catchErr = 0 Then
          tr.TraceMsg("On est encore connecté", TraceLevel.Verbose)
          ' C'est une erreur SQL.
          Dim err As New cTools.SyvozaException(My.Resources.ErrorErreurDExecutionDeProcedureStockee, ex)
          err.AddParam("procName", procName)
          Dim p As SqlClient.SqlParameter
          For Each p In sqlComm.Parameters
            err.AddParam("paramName", p.ParameterName)
            If p.Value Is DBNull.Value Then
              err.AddParam("paramValue", "<NULL>")
            Else
              err.AddParam("paramValue", CStr(p.Value))
            End If
          Next
          tr.TraceFunctionExit("Throw Ex")
          Throw err
        Else
          tr.TraceMsg("C'est un pb de connexion: affichage message", TraceLevel.Verbose)
          ' Encore une pb de connexion ... on reessaie.
          Dim res As System.Windows.Forms.DialogResult = SyvozaMessage.Show(cTools.GetConnexionErrorStr(catchErr) _
            , My.Resources.ErrorVousPouvezArreterLeProgrammeReessayerLOperationOuEssayer _
            , "Erreur de connexion" _
            , SyvozaMessageBoxButtons.AbortRetryIgnore _
            , Windows.Forms.MessageBoxIcon.Error)

          ' Abort ends the process with exit code 1. Retry calls Exec again, so every retry reruns
          ' the whole flow, including a new dialog if it fails. Ignore throws a connection-error
          ' exception to the caller.
          Select Case res
            Case Windows.Forms.DialogResult.Abort
              tr.TraceMsg("Abort", TraceLevel.Verbose)
              Environment.Exit(1)
              Dim tmpErr As New cTools.SyvozaException(My.Resources.ErrorErreurDeConnexionLorsDeLExecutionDeProcedureStockee, ex)
              tmpErr.AddParam("procName", procName)
              tr.TraceFunctionExit("Throw Ex (fin de l'appli)")
              Throw tmpErr
            Case Windows.Forms.DialogResult.Retry ' On retente
              tr.TraceMsg("Retry", TraceLevel.Verbose)
              Dim res2 As Boolean = Exec()
              tr.TraceFunctionExit(res2)
              Return res2
            Case Windows.Forms.DialogResult.Ignore ' on l'ignore...
              tr.TraceMsg("Ignore", TraceLevel.Verbose)
              tr.TraceFunctionExit(My.Resources.ErrorThrowExErreurExecutionTentativeDIgnorer)
              Dim tmpErr As New cTools.SyvozaException(My.Resources.ErrorErreurDeConnexionLorsDeLExecutionDeProcedureStockee, ex)
              tmpErr.AddParam("procName", procName)
              Throw tmpErr
          End Select
        End If
      End If
      tr.TraceFunctionExit("False (erreur execution mais NoDisplay)")
      Return False
    End Try
    tr.TraceFunctionExit(True)
    Return True
  End Function


  ''' <summary>
  ''' Uses the same error flow as Exec, with these differences: a dropped connection is reopened in
  ''' place rather than replaced, and Ignore or NoErrorDisplay returns Nothing instead of throwing.
  ''' Callers must check the returned reader for Nothing.
  ''' </summary>
  Public Function ExecReader() As SqlClient.SqlDataReader
    tr.TraceFunctionEntry(False)
    tr.TraceVar("procName", procName, TraceLevel.Verbose)
    If gTxMgr Is Nothing Then
      Throw New cTools.SyvozaException("Erreur d'initialisation de la procédure stockée. txMgr non initialisé")
    End If

    If myCon.State <> ConnectionState.Open Then
      myCon.Open()
    End If
    sqlComm.Connection = myCon
    Dim dr As SqlClient.SqlDataReader
    Try
      dr = sqlComm.ExecuteReader()
    Catch ex As SqlClient.SqlException
      If displayError Then
        If Not gTxMgr.IsCurrentConnectionStillOpened(myCon) Then
          tr.TraceMsg("La connexion a été fermée: reconnexion et reexecution", TraceLevel.Verbose)
          Try
            ' Reopens the existing myCon, so the command keeps its connection and any transaction
            ' assigned in the constructor.
            myCon.Open()
            dr = sqlComm.ExecuteReader()
            tr.TraceFunctionExit("True 2")
            Return dr
          Catch tmpEx As Exception
            tr.TraceMsg("impossible de se reconnecter", TraceLevel.Verbose)
          End Try
        End If
        Dim catchErr As ConnectionStatus = gTxMgr.CheckSQLConnection()
        If catchErr = 0 Then
          Dim err As New cTools.SyvozaException(My.Resources.ErrorErreurDExecutionDeProcedureStockee, ex)
          err.AddParam("procName", procName)
          Dim p As SqlClient.SqlParameter
          For Each p In sqlComm.Parameters
            err.AddParam("paramName", p.ParameterName)
            If p.Value Is DBNull.Value Then
              err.AddParam("paramValue", "<NULL>")
            Else
              err.AddParam("paramValue", CStr(p.Value))
            End If
          Next
          Throw err
        Else
          ' Encore une pb de connexion ... on reessaie.
          Dim res As System.Windows.Forms.DialogResult = SyvozaMessage.Show(cTools.GetConnexionErrorStr(catchErr) _
                                                      , My.Resources.ErrorVousPouvezArreterLeProgrammeReessayerLOperationOuEssayer _
                                                      , "Erreur de connexion" _
                                                      , SyvozaMessageBoxButtons.AbortRetryIgnore _
                                                      , Windows.Forms.MessageBoxIcon.Error)

          Select Case res
            Case Windows.Forms.DialogResult.Abort
              Environment.Exit(1)
              Return Nothing
            Case Windows.Forms.DialogResult.Retry ' On retente
              Return ExecReader()
            Case Windows.Forms.DialogResult.Ignore ' on l'ignore...
              tr.TraceFunctionExit("False (erreur execution). Tentative d'ignorer")
              Return Nothing
          End Select
        End If
      End If
      tr.TraceFunctionExit("erreur execution")
      Return Nothing
    End Try
    tr.TraceFunctionExit("reader")
    Return dr
  End Function

  ''' <summary>
  ''' Writes one line: the procedure name, then each value, each followed by the separator. For
  ''' example, procedure P with values 5 and DBNull gives P, 5 and {System.DBNull}, each followed by
  ''' the separator. Values go through CStr, so dates and numbers are written in the current culture
  ''' and must be read back under the same one.
  ''' </summary>
  Public Sub WriteProcValues(ByVal sw As System.IO.StreamWriter)
    Dim paramEnum As System.Collections.IEnumerator
    Dim param As SqlClient.SqlParameter
    Dim line As New System.Text.StringBuilder(sqlComm.CommandText & procParamSep)
    Try
      paramEnum = sqlComm.Parameters.GetEnumerator
      Do While paramEnum.MoveNext()
        param = CType(paramEnum.Current, SqlClient.SqlParameter)
        If param.Value Is DBNull.Value Then
          line.Append("{System.DBNull}")
        Else
          line.Append(CStr(param.Value))
        End If
        line.Append(procParamSep)
      Loop
    Finally
      ' Disposes the enumerator only if it implements IDisposable; the collection's enumerator may
      ' not.
      If TypeOf paramEnum Is IDisposable Then
        TryCast(paramEnum, IDisposable).Dispose()
      End If
    End Try
    ' Newlines inside values become "¤", so each call stays on one line; ReadProcValues turns them
    ' back.
    line.Replace(vbNewLine, "¤")
    sw.WriteLine(line.ToString())
  End Sub

  ''' <summary>
  ''' Loads values by position, not by name, so the command's parameters must have been added in the
  ''' same order as when the line was written. The trailing separator makes Split return one empty
  ''' last field, hence the count check against fields minus two: two parameters give four fields.
  ''' It either returns True or throws.
  ''' </summary>
  Public Function ReadProcValues(ByVal paramStr As String) As Boolean
    Dim params() As String
    paramStr = paramStr.Replace("¤", vbNewLine)
    params = paramStr.Split(New Char() {procParamSep})
    If params(0) <> sqlComm.CommandText Then
      Throw New cTools.SyvozaException(String.Format(My.Resources.ErreurDeLectureDeLaSauvegardeDeVente0NomDeProcédureAttendu1NomDeProcédureLu2, vbNewLine, sqlComm.CommandText, params(0)))
    End If
    If params.Length - 2 <> sqlComm.Parameters.Count Then
      Throw New cTools.SyvozaException(String.Format(My.Resources.ErreurDeLectureDeLaSauvegardeDeVente0NombreDeParamètresAttendus1NombreDeParamètresLus2, vbNewLine, sqlComm.Parameters.Count, params.Length - 2))
    End If
    For i As Integer = 0 To sqlComm.Parameters.Count - 1
      If params(i + 1).ToString = "{System.DBNull}" Then
        sqlComm.Parameters(i).Value = DBNull.Value
      Else
        ' The conversion follows each parameter's DbType. When AddParam got an Object, that type
        ' was inferred from the value, so an Integer value gives Int32 and CInt here. Byte and
        ' Int16 also receive an Integer, and Decimal receives a Double. Any other DbType throws.
        Select Case sqlComm.Parameters(i).DbType
          Case DbType.AnsiString, DbType.String
            sqlComm.Parameters(i).Value = params(i + 1)
          Case DbType.Boolean
            sqlComm.Parameters(i).Value = CBool(params(i + 1))
          Case DbType.Byte, DbType.Int16, DbType.Int32
            sqlComm.Parameters(i).Value = CInt(params(i + 1))
          Case DbType.Int64
            sqlComm.Parameters(i).Value = CLng(params(i + 1))
          Case DbType.Decimal, DbType.Double
            sqlComm.Parameters(i).Value = CDbl(params(i + 1))
          Case DbType.DateTime
            sqlComm.Parameters(i).Value = CDate(params(i + 1))
          Case Else
            Throw New cTools.SyvozaException("Type de paramètre non supporté: " & sqlComm.Parameters(i).DbType.ToString())
        End Select
      End If
    Next
    Return True
  End Function

End Class
