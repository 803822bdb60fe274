' Keeps the label page formats in memory and in step with the database through a C1 data set and a
' view on its EtiqFormat table. A Hashtable maps each page id to a cEtiqPage built from a view
' row. Load fills both, GetEtiqPage reloads everything on a cache miss, and PreserveEtiqPage
' writes a page back into the view. Save sends deletions, then the other changes, and re-keys
' cached pages by name when their id is no longer in the view.
Imports C1.Data
Imports Syvoza.slConnect
Imports System.Globalization
Imports Syvoza.slTools
Imports Syvoza.slCommun

''' <summary>
''' Store, Load, Save label page
''' </summary>
Public Class cEtiqPageManager
    Implements IDisposable

    Private etiqPageList As Hashtable = New Hashtable()

    Private DSEtiqFormat As New C1DataSet With {
        .DataLibrary = "slDataLibrary",
        .DataSetDef = "DSEtiqFormat",
        .Locale = New CultureInfo("fr-FR"),
        .Name = "DSEtiqFormat",
        .SchemaClassName = "Syvoza.slDataLibrary.DataClass",
        .FillOnRequest = False
    }

    ''' <summary>
    ''' Find calls in this class look pages up by id, which relies on this sort order.
    ''' </summary>
    Private dvEtiqFormat As New C1.Data.C1DataView() With {
        .DataSet = DSEtiqFormat,
        .Sort = "id",
        .TableName = "EtiqFormat"
    }

    Public ReadOnly Property HasChanges As Boolean
        Get
            Return DSEtiqFormat.HasChanges
        End Get
    End Property

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private disposed As Boolean = False

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                etiqPageList.Clear()
                dvEtiqFormat.Dispose()
                DSEtiqFormat.Dispose()
            End If
        End If
        disposed = True
    End Sub

    Public Function GetEtiqPage(etiqPageId As Integer) As cEtiqPage

        ' On a miss the cache and the data set are both cleared and reloaded, which drops any
        ' unsaved edits; if the id is still absent the result is Nothing.
        If etiqPageList.Contains(etiqPageId) Then
            Return DirectCast(etiqPageList.Item(etiqPageId), cEtiqPage)
        Else
            etiqPageList.Clear()
            Me.DSEtiqFormat.Clear()
            Load()
            If etiqPageList.Contains(etiqPageId) Then
                Return DirectCast(etiqPageList.Item(etiqPageId), cEtiqPage)
            Else
                Return Nothing
            End If
        End If
    End Function

    Public Function CreateEtiqPage(etiqPageName As String) As cEtiqPage
        ' The name check ignores case and covers only cached pages; a duplicate returns Nothing,
        ' and the new page is not cached until PreserveEtiqPage.
        For Each pageId As Integer In etiqPageList.Keys
            If DirectCast(etiqPageList(pageId), cEtiqPage).pageName.ToUpper = etiqPageName.ToUpper Then
                Return Nothing
            End If
        Next
        Dim etiqPage As New cEtiqPage With {
            .pageName = etiqPageName
        }
        Return etiqPage
    End Function

    Public Function CountEtiqUsingFormat(etiqPageId As Integer) As Integer
        If etiqPageId < 0 Then Return 0
        Return SqlUtils.ExecReturnProc("GetEtiqCountWithFormat", "idFormat", etiqPageId, "cnt", 0)
    End Function

    Public Function DeleteEtiqPage(etiqPageId As Integer) As Boolean
        ' Only cached pages can be deleted; the view row is found by id and marked deleted, and
        ' Save sends the deletion.
        If etiqPageList.Contains(etiqPageId) Then
            etiqPageList.Remove(etiqPageId)
            dvEtiqFormat.Delete(dvEtiqFormat.Find(etiqPageId))
            dvEtiqFormat.Refresh()
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetEtiqPageList() As ArrayList
        Dim i As Integer

        Dim list As New ArrayList
        ' The view is sorted by nom to list pages by name, then put back to id so later Find calls
        ' still work.
        dvEtiqFormat.Sort = "nom"
        For i = 0 To dvEtiqFormat.Count - 1
            list.Add(New ListItem(CStr(dvEtiqFormat.Item(i).Item("nom")), CInt(dvEtiqFormat.Item(i).Item("id"))))
        Next
        dvEtiqFormat.Sort = "id"

        Return list
    End Function

    ''' <summary>
    ''' Store a pages is the dataset
    ''' </summary>
    Public Sub PreserveEtiqPage(etiqPage As cEtiqPage)
        ' Find returns a row index, not a page id; a negative value means the page has no row yet.
        Dim id As Integer = dvEtiqFormat.Find(etiqPage.PageId)
        Dim row As C1.Data.C1DataRow

        If id >= 0 Then
            ' Update existing row
            etiqPage.SaveData(dvEtiqFormat.Item(id))
        Else
            ' Create a new row
            row = dvEtiqFormat.AddNew
            ' The new row's id is read before SaveData so the cache key matches the row.
            etiqPageList.Add(CInt(row.Item("id")), etiqPage)
            etiqPage.SaveData(row)
            row.EndEdit()
            dvEtiqFormat.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Load all the page from the database
    ''' </summary>
    Public Sub Load()
        Dim etiqPage As cEtiqPage
        Dim i As Integer

        DSEtiqFormat.Fill()
        ' An empty table triggers a stored procedure that creates the default data, followed by a
        ' second fill.
        If dvEtiqFormat.Count = 0 Then
            SqlUtils.ExecSimpleProc("CreateDefaultEtiqData")
            DSEtiqFormat.Fill()
        End If

        For i = 0 To dvEtiqFormat.Count - 1
            etiqPage = New cEtiqPage
            etiqPage.LoadData(dvEtiqFormat.Item(i))
            ' Add throws on an id already cached, so Load must only run on a cleared etiqPageList,
            ' as in GetEtiqPage.
            etiqPageList.Add(etiqPage.PageId, etiqPage)
        Next
    End Sub

    ''' <summary>
    ''' Update the database
    ''' </summary>
    Public Sub Save()
        Dim id, i As Integer
        Dim etiq As cEtiqPage
        Dim save As Boolean = True
        Dim changes As C1DataSet

        If Not DSEtiqFormat.HasChanges Then Exit Sub

        'save changes
        changes = DSEtiqFormat.GetChanges(New String() {dvEtiqFormat.TableName}, C1.Data.DataRowStateEnum.Deleted)
        ' Deleted rows go out in their own update before the full Update of the remaining changes.
        If changes IsNot Nothing Then changes.Update()
        DSEtiqFormat.Update()

        ' Dans le cas d'une sauvegarde multiple on doit identifier les nouveaux enregistrements
        ' et recharger leur id
        While save
            save = False
            For Each id In etiqPageList.Keys
                ' Each pass re-keys at most one page and then leaves the For Each, because the
                ' Hashtable cannot change while it is enumerated. The While loop repeats until a
                ' pass re-keys nothing, so two new pages take two passes plus a final empty one.
                If dvEtiqFormat.Find(id) < 0 Then
                    etiq = DirectCast(etiqPageList(id), cEtiqPage)
                    For i = 0 To dvEtiqFormat.Count - 1
                        ' Names are matched case-sensitively here; if no row matches, save stays
                        ' False and the loop ends.
                        If CStr(dvEtiqFormat.Item(i).Item("nom")) = etiq.pageName Then
                            etiqPageList.Remove(id)
                            etiqPageList.Add(CInt(dvEtiqFormat.Item(i).Item("id")), etiq)
                            etiq.LoadData(dvEtiqFormat.Item(i))
                            save = True
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
        End While
    End Sub
End Class
