' Shows a filter dialog for ticking suppliers and categories. ShowDialog binds both lists from the
' database, checks the ids passed in, then opens the form. Callers read the checked ids afterwards
' through the two properties.
Imports System.Windows
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class frmRecherchePostFilter
    Overloads Function ShowDialog(ByVal lstFourn As List(Of Integer), ByVal lstCat As List(Of Integer)) As System.Windows.Forms.DialogResult

        Using cntxt As New dcCommunDataContext(gDBConfigMgr.cxString)

            ' When supplier display is off, the supplier list gets no data source and is hidden
            ' along with its label.
            If gGlobalOptions.ShowFourn Then
                Me.cFournList.DataSource = (From f In cntxt.FournMag
                              Where f.type = slConnect.TKUtils.TK_FOURN_FILTER
                              Order By f.raison_sociale
                              Select New ListItem(f.raison_sociale, f.id)).ToList
            Else
                Label1.Visible = False ' Fournisseurs
                cFournList.Visible = False
            End If
            Me.cCategList.DataSource = (From c In cntxt.Categorie
                                        Order By c.nom
                                        Select New ListItem(c.nom, c.id)).ToList
        End Using

        ' Runs after both lists are bound, so they already hold their items when the given ids are
        ' checked.
        cFournList.CheckListItems(lstFourn)
        cCategList.CheckListItems(lstCat)
        Return MyBase.ShowDialog
    End Function

    ReadOnly Property FournFilterList As List(Of Integer)
        Get
            Return cFournList.CheckedListItemIds
        End Get
    End Property
    ReadOnly Property CategFilterList As List(Of Integer)
        Get
            Return cCategList.CheckedListItemIds
        End Get
    End Property

    ''' <summary>
    ''' Only clears the ticks without closing the dialog.
    ''' </summary>
    Private Sub btClearFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClearFilter.Click
        cCategList.UncheckAll()
        cFournList.UncheckAll()
    End Sub
End Class
