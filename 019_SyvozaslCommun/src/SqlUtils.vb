Imports System.Data.SqlClient
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect.defs

''' <summary>
''' Small helpers around the shared connection of gTxMgr: stored procedures called by name with
''' their parameters given as name/value pairs, and single values or lists read from a query.
''' Every command runs on gTxMgr.cx, inside its current transaction when there is one.
''' </summary>
Public Module SqlUtils

    ''' <summary>
    ''' Table hint added after a table name in read-only queries.
    ''' </summary>
    Public Const WithNoLock As String = " WITH (NOLOCK) "

    ''' <summary>args: parameters as name/value pairs.</summary>
    Private Function NewCommand(ByVal sql As String, ByVal ParamArray args() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, gTxMgr.cx)
        For i As Integer = 0 To args.Length - 2 Step 2
            cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
        Next
        If gTxMgr.cx.State <> ConnectionState.Open Then gTxMgr.cx.Open()
        cmd.Transaction = gTxMgr.CurrentTransaction
        cmd.CommandTimeout = 120
        Return cmd
    End Function

    ''' <summary>
    ''' Runs a stored procedure. args holds input parameters as name/value pairs.
    ''' </summary>
    Public Sub ExecSimpleProc(ByVal procName As String, ByVal ParamArray args() As Object)
        Using proc As New cProcExec(procName)
            For i As Integer = 0 To args.Length - 2 Step 2
                proc.AddParam(CStr(args(i)), If(args(i + 1), DBNull.Value))
            Next
            proc.Exec()
        End Using
    End Sub

    ''' <summary>
    ''' Runs a stored procedure and returns its output parameter. args holds the input parameters
    ''' as name/value pairs, then the output parameter name and its initial value (which gives
    ''' its type); a string output parameter may be followed by its size.
    ''' </summary>
    Public Function ExecReturnProc(ByVal procName As String, ByVal ParamArray args() As Object) As Object
        Dim size As Integer = 0
        Dim count As Integer = args.Length
        If count Mod 2 = 1 Then
            size = CInt(args(count - 1))
            count -= 1
        End If
        Dim outName As String = CStr(args(count - 2))
        Dim outValue As Object = args(count - 1)
        Using proc As New cProcExec(procName)
            For i As Integer = 0 To count - 4 Step 2
                proc.AddParam(CStr(args(i)), If(args(i + 1), DBNull.Value))
            Next
            If TypeOf outValue Is String Then
                proc.AddParam(outName, CStr(outValue), If(size > 0, size, 4000), ParameterDirection.Output)
            Else
                proc.AddParam(outName, outValue, ParameterDirection.Output)
            End If
            proc.Exec()
            If TypeOf outValue Is String Then Return proc.StrParamValue(outName)
            If TypeOf outValue Is Double Then Return proc.DblParamValue(outName)
            If TypeOf outValue Is Long Then Return proc.LngParamValue(outName)
            If TypeOf outValue Is Boolean Then Return proc.BoolParamValue(outName)
            If TypeOf outValue Is Date Then Return proc.DateParamValue(outName)
            If TypeOf outValue Is Decimal Then Return proc.DecParamValue(outName)
            Return proc.IntParamValue(outName)
        End Using
    End Function

    Private Function GetScalar(ByVal sql As String) As Object
        Using cmd As SqlCommand = NewCommand(sql)
            Dim res As Object = cmd.ExecuteScalar()
            If res Is DBNull.Value Then Return Nothing
            Return res
        End Using
    End Function

    ''' <summary>
    ''' First column of the first row, 0 when there is no row or the value is NULL.
    ''' </summary>
    Public Function GetIntegerFromBase(ByVal sql As String) As Integer
        Dim res As Object = GetScalar(sql)
        If res Is Nothing Then Return 0
        Return CInt(res)
    End Function

    Public Function GetDoubleFromBase(ByVal sql As String) As Double
        Dim res As Object = GetScalar(sql)
        If res Is Nothing Then Return 0
        Return CDbl(res)
    End Function

    Public Function GetStringFromBase(ByVal sql As String) As String
        Dim res As Object = GetScalar(sql)
        If res Is Nothing Then Return ""
        Return CStr(res)
    End Function

    ''' <summary>
    ''' Runs a command. Returns Nothing when it succeeds, the error text otherwise.
    ''' </summary>
    Public Function ExecuteCommand(ByVal sql As String) As String
        Try
            Using cmd As SqlCommand = NewCommand(sql)
                cmd.ExecuteNonQuery()
            End Using
            Return Nothing
        Catch ex As SqlException
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Same as ExecuteCommand, inside the transaction started with gTxMgr.StartTransaction.
    ''' </summary>
    Public Function ExecuteCommandInTransaction(ByVal sql As String) As String
        Return ExecuteCommand(sql)
    End Function

    Private Function ReadRows(Of T)(ByVal sql As String, ByVal readRow As Func(Of SqlDataReader, T), ByVal ParamArray args() As Object) As List(Of T)
        Dim lst As New List(Of T)
        Using cmd As SqlCommand = NewCommand(sql, args)
            Using rd As SqlDataReader = cmd.ExecuteReader()
                While rd.Read()
                    lst.Add(readRow(rd))
                End While
            End Using
        End Using
        Return lst
    End Function

    Public Function GetListOfIntFromDB(ByVal sql As String) As List(Of Integer)
        Return ReadRows(sql, Function(rd) CInt(rd(0)))
    End Function

    Public Function GetListOfStringFromDB(ByVal sql As String) As List(Of String)
        Return ReadRows(sql, Function(rd) If(rd.IsDBNull(0), "", CStr(rd(0))))
    End Function

    ''' <summary>
    ''' Reads (id, text) rows as ListItem(text, id); args: the query's parameters as name/value pairs.
    ''' </summary>
    Public Function GetListOfListItemFromDB(ByVal sql As String, ByVal ParamArray args() As Object) As List(Of ListItem)
        Return ReadRows(sql, Function(rd) New ListItem(If(rd.IsDBNull(1), "", CStr(rd(1))), CInt(rd(0))), args)
    End Function

    ''' <summary>
    ''' Binds the combo box to the (id, text) rows of the query, after the items added to it before
    ''' (a list bound earlier is replaced), so that SelectedValue is the id of the row picked.
    ''' </summary>
    Public Sub FillComboBox(ByVal cb As ComboBox, ByVal sql As String)
        Dim items As List(Of ListItem) = If(cb.DataSource Is Nothing, cb.Items.OfType(Of ListItem).ToList(), New List(Of ListItem))
        items.AddRange(GetListOfListItemFromDB(sql))
        cb.DataSource = Nothing
        cb.DisplayMember = "Value"
        cb.ValueMember = "ID"
        cb.DataSource = items
    End Sub

    Public Sub FillListBox(ByVal lb As ListBox, ByVal sql As String)
        For Each item As ListItem In GetListOfListItemFromDB(sql)
            lb.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Condition on a FournMag id limiting it to the shops this workstation sees (magView).
    ''' </summary>
    Public Function FilterMagString() As String
        Return "id IN (SELECT idMag FROM magView WHERE idPoste = " & CStr(MyPoste.PosteId) & ")"
    End Function

End Module
