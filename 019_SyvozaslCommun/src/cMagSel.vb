' Selects stores (type 2) and handles the case where only one store is available. InitData asks
' InitializeMag2 how many stores can be selected. If exactly one can, that store becomes the fixed
' selection, and SelectOneElem returns it without opening a form. SaveMagSelection and
' RestoreMagSelection work as a pair: a restore acts only after a successful save, and it clears
' the saved flag when it finishes. When no MyPoste is set and InitializeMag2 fails, InitData
' retries once with InitializeMag.
Imports Syvoza.slBase
Imports Syvoza.slConnect

Public Class cMagSel
    Inherits cBaseElemSel

    ''' <summary>
    ''' This field and _singleMagName are filled only when the procedure reports a selCount of 1.
    ''' </summary>
    Private _singleMagId As Integer
    Private _singleMagName As String
    ''' <summary>
    ''' SaveMagSelection sets this flag and RestoreMagSelection clears it, so each save allows one
    ''' restore.
    ''' </summary>
    Private _savedMagList As Boolean
    ''' <summary>
    ''' This changes to InitializeMag on the fallback path. After the change, the retry guard no
    ''' longer matches, so a second failure is rethrown.
    ''' </summary>
    Private _procName As String = "InitializeMag2"

    Public Sub New()
        DSFilterName = "DSMagFilter"
        dvFilterName = "CTFilterMag"
        DSName = "DSMag"

        title1 = My.Resources.TxtSelectionDuMagasin
        titlem = My.Resources.TxtSelectionDesMagasins

        filterType = FilterTableType.MagFilter
        InitData()
        InitC1Data()

        If MyPoste Is Nothing Then
            DSElemFilterString = "type = 2"
        Else
            DSElemFilterString = "type = 2 AND " & SqlUtils.FilterMagString()
        End If
    End Sub

    Protected Overrides Sub InitData()
        Try
            Using ProcExec As New cProcExec(_procName)
                If MyPoste Is Nothing Then
                    ' The value -1 is passed when there is no MyPoste.
                    ProcExec.AddParam("idPosteSrc", -1)
                Else
                    ProcExec.AddParam("idPosteSrc", MyPoste.PosteId)
                End If
                ProcExec.AddParam("count", 0, ParameterDirection.Output)
                ProcExec.AddParam("selCount", 0, ParameterDirection.Output)
                ProcExec.AddParam("idMag", 0, ParameterDirection.Output)
                ' The output parameter for the store name holds up to 50 characters.
                ProcExec.AddParam("nomMag", "", 50, ParameterDirection.Output)
                ProcExec.Exec()

                ' ElemCount takes the selectable count from selCount, not the overall count.
                ElemCount = ProcExec.IntParamValue("selCount")

                If ElemCount = 1 Then
                    _singleMagId = ProcExec.IntParamValue("idMag")
                    _singleMagName = ProcExec.StrParamValue("nomMag")
                    SelectedElemName = _singleMagName
                    SelectedElemId = _singleMagId
                    SelectedElemCount = 1
                    AllElemSelected = True
                    Title = _singleMagName
                Else
                    InitVars()
                    Title = My.Resources.TxtTousMagasins
                End If
            End Using
        Catch ex As Exception
            ' The retry only happens without a MyPoste and only once, because after _procName
            ' changes the condition becomes false and the recursion stops. With MyPoste set, the
            ' first failure is rethrown.
            If MyPoste Is Nothing AndAlso _procName <> "InitializeMag" Then
                _procName = "InitializeMag"
                InitData()
            Else
                Throw ex
            End If
        End Try
    End Sub

    Public ReadOnly Property SingleMagId As Integer
        Get
            Return _singleMagId
        End Get
    End Property

    Public ReadOnly Property IsMagListSaved As Boolean
        Get
            Return _savedMagList
        End Get
    End Property

    Public Overrides Function SelectOneElem(ByRef elem As String, ByRef elemId As Integer, _
                                            aTitle As String, excludeId As Integer) As Boolean
        ' With a single store, the cached id and name are returned and excludeId is not applied.
        If ElemCount = 1 Then
            elem = _singleMagName
            elemId = _singleMagId
            Return True
        End If

        Return MyBase.SelectOneElem(elem, elemId, aTitle, excludeId)
    End Function

    Protected Overrides Function GetSingleFrm() As frmBaseElemList
        Return New frmMagList
    End Function

    Protected Overrides Function GetMultiFrm() As frmBaseMultiElemList
        Return New frmMultiMagList
    End Function

    Protected Overrides Sub SetFilter(value As Integer)
        SqlUtils.ExecSimpleProc("SetMagFilter", _
                                "uId", Syvoza.slConnect.defs.gDBConfigMgr.userId, _
                                "idMag", value)
    End Sub

    Public Sub SaveMagSelection()
        ' N.B. DO NOT SAVE IF NOMBRE DE MAGASIN = 1 :
        ' ALL LISTS GET SHORTED TO ONE COMPONENT WITH SAME ID AS IN FilterMag.idMag
        ' so SaveFilterMag would FAIL because the last FilterMag id was 
        ' unique and therefore no longer exists...

        If ElemCount <> 1 Then
            SqlUtils.ExecSimpleProc("SaveFilterMag")

            ' Setting this flag lets RestoreMagSelection run later. The selection itself is reset
            ' to id -1 with no name.
            _savedMagList = True
            SelectedElemId = -1
            SelectedElemName = Nothing
        End If
    End Sub

    Public Sub RestoreMagSelection()
        ' N.B. DO NOT RESTORE IF NOMBRE DE MAGASIN = 1 :
        ' ALL LISTS GET SHORTED TO ONE COMPONENT WITH SAME ID AS IN FilterMag.idMag
        ' so SaveFilterMag would FAIL because the last FilterMag id was 
        ' unique and therefore no longer exists...

        If ElemCount = 1 OrElse Not _savedMagList Then Return
        ' After the server restores its list, the local filter dataset is reloaded with this
        ' user's rows only.
        SqlUtils.ExecSimpleProc("RestoreFilterMag")

        ' The dataset is cleared only when the view already holds rows, so the Fill below starts
        ' from an empty set.
        If dvFilter.Count <> 0 Then DSFilter.Clear()

        DSFilter.Fill(New C1.Data.FilterCondition(DSFilter, _
                                                  dvFilter.TableViewName, _
                                                  "uId=" & Syvoza.slConnect.defs.gDBConfigMgr.userId), _
                      False)

        SelectedElemCount = dvFilter.Count

        ' Every store counts as selected when the restored row count equals ElemCount, for example
        ' 5 of 5.
        AllElemSelected = SelectedElemCount = ElemCount

        If AllElemSelected Then
            Title = My.Resources.TxtTousMagasins
        Else
            ' With a partial selection, the title joins the store names with "/". For example,
            ' rows A, B and C give "A/B/C".
            Title = CStr(dvFilter(0).Item("raison_sociale"))

            For i As Integer = 1 To dvFilter.Count - 1
                Title &= "/" & CStr(dvFilter(i).Item("raison_sociale"))
            Next
        End If

        ' Only a single restored row gives a concrete id, and its name equals Title. Any other
        ' count gives -1 and Nothing.
        If SelectedElemCount = 1 Then
            SelectedElemId = CInt(dvFilter(0).Item("id"))
            SelectedElemName = Title
        Else
            SelectedElemId = -1
            SelectedElemName = Nothing
        End If

        ' Clearing the flag means a second restore without a new save returns early.
        _savedMagList = False
    End Sub

End Class
