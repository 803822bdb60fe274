' Configures the shared element-selection base for clients only (type 3) and adds a discount
' lookup by id. The dataset names, titles and filter are set before InitData and InitC1Data run,
' so both calls use them. On OK, the chosen client is written through the SetClientFilter
' procedure for the current user.
Imports Syvoza.slBase

Public Class cClientSel
    Inherits cBaseElemSel

    Public Sub New()
        DSFilterName = "DSClientFilter"
        dvFilterName = "CTFilterClient"
        DSName = "DSClient"
        DSElemFilterString = "type = 3"

        title1 = "Sélection du client"
        titlem = "Sélection des clients"

        filterType = FilterTableType.ClientFilter

        InitData()
        InitC1Data()
    End Sub

    Protected Overrides Sub InitData()
        ' ElemCount is the "count" output of InitializeClient.
        ElemCount = SqlUtils.ExecReturnProc("InitializeClient", "count", 0)

        Title = "Tous clients"
        InitVars()
    End Sub

    Public Function ClientRemise(id As Integer) As Double
        Dim elemView As C1.Data.C1DataView = ElemList()

        ' The scan returns the discount of the first row with a matching id. If no row matches, it
        ' returns 0.0.
        For i As Integer = 0 To elemView.Count - 1
            If CInt(elemView(i).Item("id")) = id Then
                Return CDbl(elemView(i).Item("remise"))
            End If
        Next

        Return 0.0
    End Function

    Protected Overrides Function GetMultiFrm() As frmBaseMultiElemList
        Return New frmMultiCliList
    End Function

    Protected Overrides Function GetSingleFrm() As frmBaseElemList
        Return New frmCliList
    End Function

    Protected Overrides Sub SetFilter(value As Integer)
        SqlUtils.ExecSimpleProc("SetClientFilter", _
                                "uId", Syvoza.slConnect.defs.gDBConfigMgr.userId, _
                                "idClient", value)
    End Sub

End Class
