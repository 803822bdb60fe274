' Sets up the shared element-selection base for recipients, which are rows of type 2 or 3, and
' adds lookups of a recipient's name and discount by id. The constructor sets the dataset names,
' filter view name, titles and row filter before it calls InitData and InitC1Data, so both calls
' see these settings. When MyPoste is set, only the type-2 rows are narrowed by
' SqlUtils.FilterMagString, and type-3 rows stay unrestricted.
Imports Syvoza.slBase

Public Class cCliMagSel
    Inherits cBaseElemSel

    Public Sub New()
        DSFilterName = "DSCliMagFilter"
        dvFilterName = "CTFilterCliMag"
        DSName = "DSCliMag"

        title1 = "Sélection du destinataire"
        titlem = "Sélection des destinataires"

        filterType = FilterTableType.CliMagFilter

        If MyPoste Is Nothing Then
            DSElemFilterString = "type in (2,3)"
        Else
            DSElemFilterString = "(type = 2 AND " & SqlUtils.FilterMagString() & _
                                 ") OR type = 3"
        End If

        InitData()
        InitC1Data()
    End Sub

    Protected Overrides Sub InitData()
        ' ElemCount is the "count" output of the InitializeCliMag procedure, which is passed 0 as
        ' its starting value.
        ElemCount = SqlUtils.ExecReturnProc("InitializeCliMag", "count", 0)

        Title = "Tous destinataires"
        InitVars()
    End Sub

    Public Function CliMagName(id As Integer) As String
        Dim elemView As C1.Data.C1DataView = ElemList()

        ' This is a linear scan of the element view, and the first row whose id matches wins. An
        ' unknown id falls through to Nothing.
        For i As Integer = 0 To elemView.Count - 1
            If CInt(elemView(i).Item("id")) = id Then
                Return CStr(elemView(i).Item("raison_sociale"))
            End If
        Next

        Return Nothing
    End Function

    Public Function CliMagRemise(id As Integer) As Double
        Dim elemView As C1.Data.C1DataView = ElemList()

        For i As Integer = 0 To elemView.Count - 1
            If CInt(elemView(i).Item("id")) = id Then
                Return CDbl(elemView(i).Item("remise"))
            End If
        Next

        ' An unknown id returns 0.0, the same value as a recipient whose discount is zero.
        Return 0.0
    End Function

    Protected Overrides Function GetMultiFrm() As frmBaseMultiElemList
        Return New frmMultiCliMagList
    End Function

    Protected Overrides Function GetSingleFrm() As frmBaseElemList
        Return New frmCliMagList
    End Function

    Protected Overrides Sub SetFilter(value As Integer)
        ' The stored filter row is tied to the current user through userId.
        SqlUtils.ExecSimpleProc("SetCliMagFilter", _
                                "uId", Syvoza.slConnect.defs.gDBConfigMgr.userId, _
                                "idCliMag", value)
    End Sub

End Class
