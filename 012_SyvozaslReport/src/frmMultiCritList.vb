' Lets the user pick criteria from the database in a checklist and saves the picks as the current
' user's criteria filter. The constructor loads every criterion as a name/id item. The properties
' turn the checks into a display title or an id list. When the selection is validated, the stored
' filter is cleared and rewritten.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class frmMultiCritList : Inherits frmChkList

#Region "Properties"
    '----------------------------------------------------------------------------------------------------
    Public ReadOnly Property GetCritTitle() As String
        Get
            ' Checking "all" shows a fixed resource text instead of joining the checked names with
            ' "/ ".
            If chkAll.Checked = True Then
                Return My.Resources.TxtAucunFiltrage
            Else
                Using s As New cStringSeparator("/ ")
                    s.AddElementsFromValue(lstItems.CheckedListItems)
                    Return s.Build
                End Using
            End If
        End Get
    End Property '*****************************************************************************************

    Public Property ResultList() As List(Of Integer)
        Get
            ' Nothing means no filtering, so "all" and an empty selection give the same result.
            If chkAll.Checked = True OrElse lstItems.CheckedItems.Count = 0 Then
                Return Nothing
            Else
                Return lstItems.CheckedListItemIds
            End If

        End Get
        Set(value As List(Of Integer))
            ' Count is used as a Boolean here, so an empty list changes no checks.
            If Not IsNothing(value) AndAlso value.Count Then lstItems.CheckListItems(value)
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
#End Region

#Region "Construction"

    Public Sub New()
        InitializeComponent()
        Using dc = New dcBornesDataContext(slConnect.defs.gDBConfigMgr.cxString)
            ' ToList loads the items before the context is disposed.
            lstItems.DataSource = (From c In dc.Criteres Select New ListItem(c.nom, c.id)).ToList
        End Using
        btOK.Enabled = False
    End Sub '*****************************************************************************************

#End Region

#Region "Private methods"
    '----------------------------------------------------------------------------------------------------
    Protected Overrides Sub ValidateSelection()
        ' Clearing first makes each save replace the previous criteria rather than add to them.
        EmptyFilter(FilterTableType.Criteres)

        Using dc As New dcBornesDataContext(slConnect.defs.gDBConfigMgr.cxString)

            ' Each selected entry becomes one row tagged with the current user's id.
            Dim r = From c In Result Select New FilterCrit With {.id = c.ID, .uId = slConnect.defs.gDBConfigMgr.userId}
            dc.FilterCrits.InsertAllOnSubmit(r)
            dc.SubmitChanges()
        End Using
    End Sub '*****************************************************************************************


    '----------------------------------------------------------------------------------------------------
#End Region

End Class
