''' <summary>
''' Globals of the back office: its options manager (DetailConfig.xml, read at start by
''' frmDetail) and the check that the loyalty search filters apply to the values entered.
''' </summary>
Public Module defs

    Public gDetailOptMgr As cDetailOptMgr

    ''' <summary>Returns False when a value entered in a ucFidelFilter is refused.</summary>
    Public Delegate Function FidelFilterValueCheck(ByVal value As Object) As Boolean

    ''' <summary>
    ''' Kinds of [Log] rows the events panel leaves out: sensitive ones (shown only with
    ''' UserAccess.ShowPrivate) and those of the specialised panels. Log.typeOp holds a
    ''' TypeOperation, so these take values past its members.
    ''' </summary>
    Public Enum eTraceType
        sensible = 100
        eSpecializedPanel = 101
    End Enum

    ''' <summary>
    ''' Runs a query on the database with its parameters given as name/value pairs
    ''' ("@idMag", 3, ...) and returns its rows: the search screens added to Detail fill their grid
    ''' from it.
    ''' </summary>
    Public Function QueryTable(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Dim dt As New DataTable
        Using cx As New SqlClient.SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            Using cmd As New SqlClient.SqlCommand(sql, cx)
                For i As Integer = 0 To args.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
                Next
                Using da As New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>Adds one grid row per table row, columns in the same order; returns the count.</summary>
    Public Function AddRows(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid, ByVal dt As DataTable) As Integer
        For Each r As DataRow In dt.Rows
            With fg.Rows.Add
                For i As Integer = 0 To dt.Columns.Count - 1
                    .Item(i) = r(i)
                Next
            End With
        Next
        Return dt.Rows.Count
    End Function

    ''' <summary>"IN (...)" list of the stores chosen in the store selector (0 when none).</summary>
    Public Function SelectedMagList() As String
        Dim ids = slCommun.defs.gMagSelector.SelectedElemListOfInt()
        Return If(ids.Count = 0, "0", String.Join(",", ids))
    End Function

End Module
