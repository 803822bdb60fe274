' Keeps the set of (idPoste, idMag) pairs in the magView table that say which poste may see which
' store. Init first deletes pairs whose idMag is not the id of a FournMags row of type
' MagasinNormal, then loads the rest into a view sorted on both ids. CanView and SetVisibility
' look up and toggle pairs in memory only, and Save writes the pending additions and deletions
' back.
Imports Syvoza.slConnect

Public Class cMagView
    Dim DSMagView As C1.Data.C1DataSet = Nothing
    Dim dvMagView As C1.Data.C1DataView = Nothing

    Public Sub New()
        MyBase.New()
        DSMagView = New C1.Data.C1DataSet
        dvMagView = New C1.Data.C1DataView

        DSMagView.DataLibrary = "slDataLibrary"
        DSMagView.DataSetDef = "DSMagView"
        DSMagView.FillOnRequest = False
        DSMagView.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
        dvMagView.AllowAddNew = True
        dvMagView.AllowDelete = True
        dvMagView.DataSet = DSMagView
        dvMagView.ReadOnly = False
        dvMagView.TableViewName = "magView"
        ' The sort must list idPoste then idMag, the same order as the key arrays in CanView and
        ' SetVisibility, because Find searches on the sort columns.
        dvMagView.Sort = "idPoste, idMag"
    End Sub

    Sub Init()

        ' Cleaning runs before Fill, so the deleted orphan pairs are not loaded into the view.
        CleanMagView()
        DSMagView.Fill()

    End Sub

    Private Sub CleanMagView()
        Using DB = New dcAdminDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim orphanViews As IEnumerable(Of magView) = (From s In DB.magViews Where Not (From m In DB.FournMags Where m.type = CInt(slBase.DestType.MagasinNormal)).Select(Function(mag) mag.id).Contains(s.idMag) Select (s))
            For Each orphanView In orphanViews
                DB.magViews.DeleteOnSubmit(orphanView)
            Next
            DB.SubmitChanges()
        End Using
    End Sub

    Function CanView(ByVal idPoste As Integer, ByVal idMag As Integer) As Boolean
        Dim key(1) As Object

        key(0) = idPoste
        key(1) = idMag
        Return dvMagView.Find(key) >= 0
    End Function

    Sub SetVisibility(ByVal idPoste As Integer, ByVal idMag As Integer, ByVal mayView As Boolean)
        Dim key(1) As Object
        Dim dr As C1.Data.C1DataRow

        key(0) = idPoste
        key(1) = idMag
        Dim idx As Integer = dvMagView.Find(key)

        ' The view changes only when the state differs. An existing pair with mayView False is
        ' deleted, and a missing pair with mayView True is added. In every other case nothing
        ' happens.
        If idx >= 0 And Not mayView Then
            dvMagView.Item(idx).Delete()
        ElseIf idx < 0 And mayView Then
            dr = dvMagView.AddNew
            dr("idPoste") = idPoste
            dr("idMag") = idMag
            dr.EndEdit()
        End If
    End Sub

    Sub Save()
        DSMagView.Update()
    End Sub

End Class
