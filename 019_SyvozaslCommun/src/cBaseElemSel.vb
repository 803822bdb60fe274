' Supports choosing one or several elements from a table through dialogs supplied by subclasses,
' and exposes the current choice as counts, an id, a name, lists and a filter string. Two C1 data
' sets are kept. DSFilter/dvFilter hold the selected rows, filled for the current user id.
' DSElem/dvElem hold the full element list, built on the first ElemList call. Subclasses must set
' the name fields and call InitC1Data before any method that reads dvFilter, which is dereferenced
' without a null check. After each dialog choice the loaded filter rows are cleared, so the next
' read fills them again.
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports C1.Data

Public MustInherit Class cBaseElemSel
	Implements IDisposable

	Private _elemCount As Integer
	Private _selectedElemCount As Integer
	Private _allElemSelected As Boolean
	Private _elemTitle As String
	Private _selectedElemId As Integer
	Private _selectedElemName As String
#Region "Selection des elements : Données supplementaire particulieres"
	Protected DSFilterName As String
	Protected dvFilterName As String
	Protected DSFilter As C1DataSet = Nothing
	Protected dvFilter As C1DataView = Nothing
#End Region
#Region "Selection des elements : Données concernant les éléments de la table"
	Protected DSName As String
	Protected DSElemFilterString As String
	Protected DSElem As C1DataSet = Nothing
	Private dvElem As C1DataView = Nothing
#End Region
	Protected filterType As FilterTableType
	Protected title1 As String
	Protected titlem As String
	Private disposed As Boolean

	Protected Sub New()

	End Sub

#Region "Methodes et proprietes de lecture ecriture des données de la classe"
	Public Property ElemCount() As Integer
		Get
			Return _elemCount
		End Get
		Protected Set(value As Integer)
			_elemCount = value
		End Set
	End Property

	Public Property SelectedElemCount() As Integer
		Get
			Return _selectedElemCount
		End Get
		Protected Set(value As Integer)
			_selectedElemCount = value
		End Set
	End Property

	Public Property AllElemSelected() As Boolean
		Get
			Return _allElemSelected
		End Get
		Protected Set(value As Boolean)
			_allElemSelected = value
		End Set
	End Property
	Public Property Title() As String
		Get
			Return _elemTitle
		End Get
		Protected Set(value As String)
			_elemTitle = value
		End Set
	End Property
	Public Property SelectedElemId() As Integer
		Get
			Return _selectedElemId
		End Get
		Protected Set(value As Integer)
			_selectedElemId = value
		End Set
	End Property
	Public Property SelectedElemName() As String
		Get
			Return _selectedElemName
		End Get
		Protected Set(value As String)
			_selectedElemName = value
		End Set
	End Property
	''' <summary>
	''' Resets to the "everything selected" state: no single element, and the selected count copied
	''' from _elemCount, so ElemCount should be set before this is called.
	''' </summary>
	Protected Sub InitVars()
		_selectedElemName = Nothing
		' -1 marks that no single element is chosen; InitMonoSelection can hand this value back to
		' callers.
		_selectedElemId = -1
		_selectedElemCount = _elemCount
		_allElemSelected = True
	End Sub

	Protected MustOverride Sub InitData()
	Protected MustOverride Function GetSingleFrm() As frmBaseElemList
	Protected MustOverride Function GetMultiFrm() As frmBaseMultiElemList
	Protected MustOverride Sub SetFilter(value As Integer)

	''' <summary>
	''' DSFilterName and dvFilterName are copied into the data set definition and the view name
	''' here, so they must be assigned before this call.
	''' </summary>
	Protected Sub InitC1Data()

		' the DataSet object is used to retrieve and update data
		DSFilter = New C1DataSet()
		dvFilter = New C1DataView()

		DSFilter.DataLibrary = "slDataLibrary"
		DSFilter.DataSetDef = DSFilterName
		DSFilter.FillOnRequest = False
		DSFilter.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
		DSFilter.CaseSensitive = False

		' the DataView object provides sorted, filtered access to the DataSet
		' (use a different TableViewName for each DataView you want to create)

		dvFilter.AllowAddNew = True
		dvFilter.AllowDelete = False
		dvFilter.DataSet = DSFilter
		dvFilter.ReadOnly = True
		' Sorting needs a raison_sociale column, which MonoSelection, SelectedElemeListNames and
		' ElemName also read.
		dvFilter.Sort = "raison_sociale"
		dvFilter.TableViewName = dvFilterName

	End Sub

#End Region
#Region "Selection dans la DB de Factures : Implementation de la methode Dispose"
	'This code added by Visual Basic to correctly implement the disposable pattern.
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposed Then

			If disposing Then
				' Dispose selection list DataView
				If dvFilter IsNot Nothing Then dvFilter.Dispose()
				' Dispose selection list DataSet
				If DSFilter IsNot Nothing Then DSFilter.Dispose()
				' Dispose element list DataView
				If dvElem IsNot Nothing Then dvElem.Dispose()
				' Dispose element list DataSet
				If DSElem IsNot Nothing Then DSElem.Dispose()
			End If
		End If
		' The flag is set even on repeated calls, and those calls find it set and skip the
		' disposal block.
		Me.disposed = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region
#Region "Selection de 1 element"
	Public Overloads Function SelectOneElem(ByRef elem As String, ByRef elemId As Integer) As Boolean
		Return SelectOneElem(elem, elemId, title1, 0)
	End Function
	Public Overloads Function SelectOneElem(ByRef elem As String, ByRef elemId As Integer, title As String) As Boolean
		Return SelectOneElem(elem, elemId, title, 0)
	End Function
	Public Overloads Function SelectOneElem(title As String) As Boolean
		Dim retElemId As Integer = -1
		Dim retElem As String = Nothing
		Return SelectOneElem(retElem, retElemId, title, 0)
	End Function
	''' <summary>
	''' Main overload, which the others call with title1 or an exclude id of 0. The incoming elemId
	''' is also passed to the dialog, so the ByRef argument serves as both input and result. On
	''' success the selection becomes exactly one element.
	''' </summary>
	Public Overridable Overloads Function SelectOneElem(ByRef elem As String, ByRef elemId As Integer, title As String, excludeId As Integer) As Boolean
		Dim frmOneElem As frmBaseElemList = Me.GetSingleFrm()
		If frmOneElem.ShowDialog(title, excludeId, elemId) <> DialogResult.Cancel Then
			elem = frmOneElem.Result
			elemId = frmOneElem.ResultValue
			_selectedElemCount = 1
			_allElemSelected = False
			_elemTitle = elem
			_selectedElemId = elemId
			_selectedElemName = elem

			' Clearing leaves dvFilter empty, which makes SelectedElemList and BuildElemFilter
			' fill it again with the newly stored selection.
			If dvFilter.Count <> 0 Then DSFilter.Clear()
			Return True
		End If
		Return False

	End Function

#End Region
#Region "Selection d'un ou plusieurs elements : Utilisé quand l'interface de selection d'un element a un bouton pour selectionner plusieurs elements"
	Public Function SelectMultiElem() As Boolean
		Return SelectMultiElem(titlem, 0)
	End Function

	Public Function SelectMultiElem(title As String) As Boolean
		Return SelectMultiElem(title, 0)
	End Function
	Public Function SelectMultiElem(title As String, excludeId As Integer) As Boolean

		' With exactly one element there is nothing to pick. That case, and a count of zero or
		' below, returns True without touching the selection state.
		If _elemCount = 1 Then
			Return True
		ElseIf _elemCount > 1 Then
			Dim frmMultiModel As frmBaseMultiElemList = GetMultiFrm()

			' Get model selection
			If frmMultiModel.ShowDialog(title, excludeId) = DialogResult.Cancel Then Return False
			' Get mono/multi model selection flag
			_selectedElemCount = If(frmMultiModel.Count = -1, _elemCount, frmMultiModel.Count)
			_allElemSelected = (_selectedElemCount = _elemCount)
			' Get Title
			_elemTitle = frmMultiModel.GetTitle
			' Get model Id & name
			If _selectedElemCount = 1 Then
				_selectedElemId = frmMultiModel.SelectedId
				_selectedElemName = frmMultiModel.SelectedName
			Else
				_selectedElemId = -1
				_selectedElemName = Nothing
			End If
			If dvFilter.Count <> 0 Then DSFilter.Clear()

			Return True
		Else
			Return True
		End If

	End Function

#End Region
#Region "Import d'un ensemble de element (par defaut pas d'import)"
	''' <summary>
	''' Lets the subclass rebuild its data through InitData, then drops any loaded filter rows so
	''' they are fetched again on next use.
	''' </summary>
	Public Sub SelectAllElem()

		Me.InitData()

		If dvFilter.Count <> 0 Then DSFilter.Clear()

	End Sub
	''' <summary>
	''' A filter holding more than one row cannot stand for one element, so the filter for
	''' filterType is emptied and -1 is returned. Otherwise the stored id is returned, which may
	''' itself be -1.
	''' </summary>
	Public Function InitMonoSelection() As Integer

		' Count selected elements
		If dvFilter.Count > 1 Then
			' Error, can set a unique element from a multi element selection => invalid selection
			Call Utils.EmptyFilter(filterType)
			' Set selected element count to 0
			Return -1
		Else
			' Return model ID
			Return _selectedElemId
		End If

	End Function

	Public Property MonoSelection() As Integer
		Get
			Return _selectedElemId

		End Get
		Set(value As Integer)

			' Acts only on a changed id. SetFilter lets the subclass record the new choice, then
			' the filter set is filled for the current user and its first row supplies the title
			' and name. This requires the fill to return at least one row.
			If _selectedElemId <> value Then
				SetFilter(value)
				DSFilter.Fill(New FilterCondition(DSFilter, dvFilter.TableViewName, "uId=" & gDBConfigMgr.userId), False)
				_elemTitle = dvFilter(0)("raison_sociale")
				_selectedElemName = dvFilter(0)("raison_sociale")
				_selectedElemId = value
				_selectedElemCount = 1
				' A single chosen element counts as "all" only when the table holds exactly one
				' element.
				_allElemSelected = (_elemCount = 1)
			End If
		End Set
	End Property
	Public Function ElemList() As C1DataView
		' Built once; later calls return the same view. DSName and DSElemFilterString must be set
		' before the first call. The table name FournMagSimple is fixed and is also passed as the
		' case-sensitive table list for the fill.
		If DSElem Is Nothing Then
			' the DataSet object is used to retrieve and update data
			DSElem = New C1DataSet()
			dvElem = New C1DataView()
			Dim conditions As New FilterConditions()
			Dim caseSensitiveTables As String() = {"FournMagSimple"}
			DSElem.DataLibrary = "slDataLibrary"
			DSElem.DataSetDef = DSName
			DSElem.FillOnRequest = False
			DSElem.SchemaClassName = "Syvoza.slDataLibrary.DataClass"
			DSElem.CaseSensitive = False

			' the DataView object provides sorted, filtered access to the DataSet
			' (use a different TableViewName for each DataView you want to create)

			dvElem.AllowAddNew = False
			dvElem.AllowDelete = False
			dvElem.DataSet = DSElem
			dvElem.ReadOnly = True
			dvElem.Sort = "raison_sociale"
			dvElem.TableViewName = "FournMagSimple"

			conditions.Add(New FilterCondition(DSElem, "FournMagSimple", DSElemFilterString))

			DSElem.Fill(conditions, caseSensitiveTables)
		End If

		Return dvElem

	End Function
	''' <summary>
	''' Ids come out in the view's raison_sociale order, and the first call loads the full list.
	''' </summary>
	Public Function ElemIdList() As List(Of Integer)
		Dim lst As C1DataView = Me.ElemList()
		Dim iCount As Integer
		Dim idList As New List(Of Integer)
		For iCount = 0 To lst.Count - 1
			idList.Add(lst(iCount)("id"))
		Next

		Return idList
	End Function

	Public Function SelectedElemList() As C1DataView

		' Fills only when empty, so rows already loaded are reused until a selection method clears
		' them.
		If dvFilter.Count = 0 Then
			DSFilter.Fill(New FilterCondition(DSFilter, dvFilter.TableViewName, String.Format("uId={0}", gDBConfigMgr.userId)), False)
		End If
		Return dvFilter

	End Function

	''' <summary>
	''' Ids follow the filter view's raison_sociale order.
	''' </summary>
	Public Function SelectedElemListOfInt() As List(Of Integer)
		Dim lst As List(Of Integer) = New List(Of Integer)
		Dim c1dv As C1DataView = SelectedElemList()
		Dim rowNdx As Integer

		For rowNdx = 0 To c1dv.Count - 1
			lst.Add(c1dv(rowNdx)("id"))
		Next

		Return lst

	End Function
	''' <summary>
	''' Joins the selected names with ", " through the separator helper, in sort order.
	''' </summary>
	Public Function SelectedElemeListNames() As String
		Dim c1dv As C1DataView = SelectedElemList()
		Dim rowNdx As Integer
		Dim l As New cStringSeparator(", ")

		For rowNdx = 0 To c1dv.Count - 1
			l.AddElement(c1dv(rowNdx)("raison_sociale"))
		Next

		Return l.Build

	End Function
	Public Function BuildElemFilter(colName As String) As String

		' Loads the selection first, so the row count below reflects the stored choice.
		If dvFilter.Count = 0 Then
			DSFilter.Fill(New FilterCondition(DSFilter, dvFilter.TableViewName, "uId=" & gDBConfigMgr.userId), False)
		End If

		' An empty string means no restriction. One row gives an equality test on SelectedElemId
		' rather than on that row's id. Several rows give colName followed by " in (", the
		' comma-separated ids and a closing parenthesis.
		If AllElemSelected Then
			Return ""
		ElseIf dvFilter.Count = 1 Then
			Return String.Format("{0} = {1}", colName, SelectedElemId)
		Else
			Dim fi As Integer
			Dim lst As New cStringSeparator(",", colName & " in (")
			For fi = 0 To dvFilter.Count - 1
				lst.AddElement(dvFilter(fi)("id"))
			Next
			Return lst.Build(")")
		End If

	End Function
	''' <summary>
	''' Linear scan of the full list, loading it on first use; returns Nothing when no row has this
	''' id.
	''' </summary>
	Public Function ElemName(id As Integer) As String
		Dim c1dv As C1DataView = ElemList()
		Dim rowNdx As Integer

		For rowNdx = 0 To c1dv.Count - 1
			If CInt(c1dv(rowNdx)("id")) = id Then Return c1dv(rowNdx)("raison_sociale")
		Next
		Return Nothing
	End Function
#End Region

End Class
