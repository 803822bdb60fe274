''' <summary>
''' Dialog for choosing clients and stores as recipients: FillElemList loads the candidates from
''' FournMags and SaveFilter writes the checked ones to FilterCliMags for the current user. With no
''' current workstation, every client and store is listed, sorted by raison_sociale in the database.
''' With a workstation, clients and workstation-visible stores are loaded separately, joined and
''' sorted in memory. The item whose ID equals ExcludedId is then removed from either list.
''' </summary>
Public Class frmMultiCliMagList
    Public Sub New()
        InitializeComponent()
        titleTous = My.Resources.TousDestinataires
        filterType = Syvoza.slBase.FilterTableType.clientMagasin
    End Sub
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        Return MyBase.ShowDialog(My.Resources.SélectionDesDestinataires, 0)
    End Function

    Protected Overrides Sub FillElemList()
        Using dc As New dcMultiListDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            If Syvoza.slBase.defs.MyPoste Is Nothing Then
                elemList = (From m In dc.FournMags _
                           Where (m.type = MFTypes.Client) _
                           Or (m.type = MFTypes.Magasin) _
                           Order By m.raison_sociale _
                           Select New Syvoza.slTools.ListItem(m.raison_sociale, m.id)).ToList
            Else
                ' Only stores are limited to the current workstation through magViews; every
                ' client is listed whatever the workstation.
                Dim lMag = (From m In dc.FournMags _
                            Join mv In dc.magViews _
                            On m.id Equals mv.idMag _
                            Where (m.type = MFTypes.Magasin) _
                            And (mv.idPoste = Syvoza.slBase.defs.MyPoste.PosteId) _
                            Select New Syvoza.slTools.ListItem(m.raison_sociale, m.id)).ToList

                Dim lCli = (From m In dc.FournMags _
                            Where (m.type = MFTypes.Client) _
                            Select New Syvoza.slTools.ListItem(m.raison_sociale, m.id)).ToList

                elemList = lCli.Concat(lMag).ToList

                ' The ordinal comparison sorts by character code, so the order can differ from the
                ' database ORDER BY: "Zeta" comes before "alpha" here.
                elemList.Sort(AddressOf CompareListItems)
            End If
            If ExcludedId <> 0 Then
                ' First throws if no item has this ID, and only the first match is removed.
                elemList.Remove(elemList.First(Function(x) x.ID = ExcludedId))
            End If
        End Using
    End Sub

    Private Function CompareListItems(x As Syvoza.slTools.ListItem, y As Syvoza.slTools.ListItem) As Integer
        Return String.Compare(x.Value, y.Value, StringComparison.Ordinal)
    End Function

    Protected Overrides Sub SaveFilter()
        Using dc As New dcMultiListDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)
            ' The query is lazy; it runs when InsertAllOnSubmit enumerates it, giving one row per
            ' checked item.
            Dim auxl = (From f In checkedElemList _
                            Select New Syvoza.slCommun.EMultiList.FilterCliMag With {.id = f.ID, .uId = Syvoza.slConnect.defs.gDBConfigMgr.userId})
            dc.FilterCliMags.InsertAllOnSubmit(auxl)
            dc.SubmitChanges()
        End Using
    End Sub

End Class
