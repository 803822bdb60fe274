' Client version of the multi-selection dialog: the constructor sets the "all" title and the
' client filter type, FillElemList loads FournMags rows of type 3 ordered by raison_sociale and
' drops the excluded id, and SaveFilter writes one FilterClis row per checked client with the
' current user id.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Public Class frmMultiCliList
    Inherits frmBaseMultiElemList

    Public Sub New()
        InitializeComponent()

        titleTous = My.Resources.TousClients
        filterType = FilterTableType.Client
    End Sub

    ''' <summary>
    ''' Uses the client-selection title and excludes nothing.
    ''' </summary>
    Overloads Function ShowDialog() As DialogResult
        Return ShowDialog(My.Resources.SélectionDesClients, 0)
    End Function

    Protected Overrides Sub FillElemList()
        Using dtx As New dcMultiListDataContext(slConnect.defs.gDBConfigMgr.cxString)
            elemList = (From m In dtx.FournMags Where m.type = 3 Order By m.raison_sociale _
                        Select New slTools.ListItem(m.raison_sociale, m.id)).ToList
            If ExcludedId <> 0 Then
                ' First requires the excluded id to be among the loaded rows.
                elemList.Remove((From x In elemList Where x.ID = ExcludedId).First)
            End If
        End Using
    End Sub

    Protected Overrides Sub SaveFilter()
        Using dtx As New dcMultiListDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' One FilterCli per checked client, tagged with the current user id and inserted
            ' together by SubmitChanges.
            Dim filter = From f In checkedElemList Select New EMultiList.FilterCli With {.id = f.ID, _
                                                                                         .uId = slConnect.defs.gDBConfigMgr.userId}
            dtx.FilterClis.InsertAllOnSubmit(filter)
            dtx.SubmitChanges()
        End Using
    End Sub

End Class
