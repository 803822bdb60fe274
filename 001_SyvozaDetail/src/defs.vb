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
    ''' from it. A list of ids as value ("IN (@mags)", "@mags", SelectedMagList()) gives one
    ''' parameter per id (@mags0, @mags1...).
    ''' </summary>
    Public Function QueryTable(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Dim dt As New DataTable
        Using cx As New SqlClient.SqlConnection(slConnect.defs.gDBConfigMgr.cxString)
            Using cmd As New SqlClient.SqlCommand(sql, cx)
                For i As Integer = 0 To args.Length - 2 Step 2
                    Dim name As String = CStr(args(i))
                    Dim ids = TryCast(args(i + 1), List(Of Integer))
                    If ids Is Nothing Then
                        cmd.Parameters.AddWithValue(name, If(args(i + 1), DBNull.Value))
                    Else
                        cmd.CommandText = cmd.CommandText.Replace(name, String.Join(",", ids.Select(Function(id, k) name & k)))
                        For k As Integer = 0 To ids.Count - 1
                            cmd.Parameters.AddWithValue(name & k, ids(k))
                        Next
                    End If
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

    ''' <summary>Ids of the stores chosen in the store selector ({0} when none): QueryTable's value for "IN (@mags)".</summary>
    Public Function SelectedMagList() As List(Of Integer)
        Dim ids = slCommun.defs.gMagSelector.SelectedElemListOfInt()
        Return If(ids.Count = 0, New List(Of Integer) From {0}, ids)
    End Function

End Module
