' Lists the company-type stores for a multi-selection dialog and saves the ticked stores as the
' current user's filter rows. The base form supplies the shared state: FillElemList fills
' elemList, and SaveFilter reads checkedElemList. When MyPoste is set, the store list is limited
' to the stores linked to that post.
Imports System.Data.Linq
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slCommun.EMultiList

Partial Public Class frmMultiMagList
    Inherits frmBaseMultiElemList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        titleTous = My.Resources.TxtTousMagasins
        ' Tells the base form which filter table this dialog works with.
        filterType = FilterTableType.FilterTableMag
    End Sub

    Public Overloads Function ShowDialog() As DialogResult
        Return (ShowDialog(My.Resources.TxtSelectionDesMagasins, 0))
    End Function

    Protected Overrides Sub FillElemList()
        Using db As New dcMultiListDataContext(gDBConfigMgr.cxString)
            Dim list As IQueryable(Of ListItem)

            If MyPoste Is Nothing Then
                list = From m As EMultiList.FournMag In db.FournMags _
                    Where m.type = Constantes.kCliMagSociete _
                    Order By m.raison_sociale _
                    Select New ListItem(m.raison_sociale, m.id)
            Else
                ' Joins magView so that only stores whose idMag is linked to the current post id
                ' are kept.
                list = From m As EMultiList.FournMag In db.FournMags, mv As magView In db.magViews _
                    Where m.type = Constantes.kCliMagSociete AndAlso mv.idMag = m.id AndAlso mv.idPoste = MyPoste.PosteId() _
                    Order By m.raison_sociale _
                    Select New ListItem(m.raison_sociale, m.id)
            End If

            elemList = list.ToList

            ' When an ExcludedId is given, the store with that ID is taken out of the loaded list.
            If ExcludedId <> Nothing Then
                elemList.Remove(elemList.First(Function(x) x.ID = ExcludedId))
            End If
        End Using
    End Sub

    Protected Overrides Sub SaveFilter()
        Using db As New dcMultiListDataContext(gDBConfigMgr.cxString)
            ' Builds one FilterMag row per checked item, with the item ID and the current user id;
            ' InsertAllOnSubmit enumerates the query.
            Dim newFilter = From f As ListItem In Me.checkedElemList _
                Select New FilterMag With {.id = f.ID, .uId = gDBConfigMgr.userId}

            db.FilterMags.InsertAllOnSubmit(newFilter)
            db.SubmitChanges()
        End Using
    End Sub

End Class
