Imports System.Collections.Generic
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Manage label creation, modification, deletion
''' </summary>
Public Class cEtiqManager
    Implements IDisposable

    Private disposed As Boolean = False

    ''' <summary>
    ''' Cleanup runs only once: the disposed flag is set after the first call, so later calls do
    ''' nothing. Disposing closes the label being edited and empties both name lists.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                Me.CloseEtiq()
                etiqList.Clear()
                etiqListArray.Clear()
            End If
        End If
        disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    'List of label name
    Private etiqList As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    ''' <summary>
    ''' This list mirrors etiqList entry for entry. AddEtiqToList and DeleteEtiq update both, so
    ''' a change made to one list alone leaves them out of step.
    ''' </summary>
    Public etiqListArray As List(Of ListItem) = New List(Of ListItem)

    ' Currently edited label
    Private currentEtiq As cEtiq = Nothing

    ''' <summary>
    ''' Contructor charging the list of existing labels
    ''' </summary>
    Public Sub New(Optional ByVal type As typeEtiqEnum = typeEtiqEnum.Aucun)
        LoadEtiqList(type)
    End Sub

    ''' <summary>
    ''' Load a label
    ''' </summary>
    ''' <param name="etiqId">Id of the label to load</param>
    ''' <returns>The loaded label</returns>
    Public Function LoadEtiq(etiqId As Integer) As cEtiq
        ' The loaded label becomes the current one that SaveEtiq and DeleteEtiq act on.
        Me.currentEtiq = New cEtiq(etiqId)
        Return currentEtiq
    End Function

    ''' <summary>
    ''' Save the label in the database. Controls the uniqueness of
    ''' the label name
    ''' </summary>
    Public Function SaveEtiq() As String
        ' An id of 0 means the label has not been stored yet. SaveNew gives it an id, and only
        ' then is it added to the name list so later name checks see it. SaveControls runs for
        ' both new and existing labels.
        If currentEtiq.GetId = 0 Then
            currentEtiq.SaveNew()
            AddEtiqToList(currentEtiq.GetId, currentEtiq.name)
        End If
        currentEtiq.SaveControls()

        Return currentEtiq.name
    End Function

    ''' <summary>
    ''' Close the edited label
    ''' </summary>
    Public Sub CloseEtiq()
        If Not currentEtiq Is Nothing Then
            currentEtiq.Dispose()
            currentEtiq = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Check if a label name is already used
    ''' </summary>
    ''' <param name="etiqName">tested name</param>
    ''' <returns>True if name already used</returns>
    Public Function EtiqNameExists(etiqName As String) As Boolean
        ' The comparison ignores case through ToUpper. Only names loaded into etiqList are
        ' checked, so template names ending in __DEFAULT__ are never reported as used.
        For Each item As String In Me.etiqList.Values
            If item.ToUpper = etiqName.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Create a label and copy the controls from the label giving its name
    ''' </summary>
    ''' <param name="etiqName">name of the label</param>
    ''' <param name="etiqPageId">Id of the page of the label</param>
    ''' <param name="etiqCodeType">Type of the bardcode used</param>
    ''' <param name="etiqCode">Bardcode used (EAN only)</param>
    ''' <returns>the name of the copied label </returns>
    Public Function CreateEtiq(etiqName As String, etiqPageId As Integer,
                               etiqCodeType As codeTypeEnum,
                               etiqCode As String, _
                               etiqUtilisation As typeEtiqEnum) As cEtiq

        ' The new label becomes current. Its name enters the list only when SaveEtiq finds its
        ' id still 0 and stores it.
        currentEtiq = New cEtiq(etiqPageId, etiqName, etiqCodeType, etiqCode, etiqUtilisation)

        Return currentEtiq
    End Function

    ''' <summary>
    ''' Create a label from a file
    ''' </summary>
    ''' <param name="etiqName">name of the label</param>
    ''' <param name="fileName">Name of the image file</param>
    ''' <returns>the name of the copied label </returns>
    Public Function ImportEtiq(etiqName As String, fileName As String) As cEtiq

        currentEtiq = New cEtiq(etiqName, fileName)

        Return currentEtiq
    End Function

    ''' <summary>
    ''' Delete the current label 
    ''' </summary>
    Public Function DeleteEtiq() As Boolean
        ' The id is read before Remove so the matching list entries can be dropped afterwards.
        Dim id As Integer = currentEtiq.GetId()
        currentEtiq.Remove()

        ' Remove label from list
        etiqList.Remove(id)
        ' Exit For right after Remove is required, because changing the List during For Each
        ' makes the next iteration throw.
        For Each item As ListItem In etiqListArray
            If item.ID = id Then
                etiqListArray.Remove(item)
                Exit For
            End If
        Next
        ' After deletion no label is current, so SaveEtiq and DeleteEtiq need a new LoadEtiq
        ' or CreateEtiq first.
        CloseEtiq()

        Return False
    End Function

    ''' <summary>
    ''' Load the list of the label names
    ''' </summary>
    Private Sub LoadEtiqList(Optional ByVal type As typeEtiqEnum = typeEtiqEnum.Aucun)
        ' Column 0 is the id and column 1 the name. Names ending in __DEFAULT__ are the source
        ' templates used by CreateDefault and are kept out of the list.
        Dim cmd As New cProcExec("GetEtiqList")
        cmd.AddParam("type", type)
        Dim reader As SqlDataReader = cmd.ExecReader()
        Dim name As String

        While reader.Read
            name = reader.GetString(1)
            If Not name.EndsWith("__DEFAULT__") Then
                AddEtiqToList(reader.GetInt32(0), name)
            End If
        End While
        reader.Close()
        cmd.Dispose()
        cmd = Nothing
    End Sub

    ''' <summary>
    ''' Add a label to the label list
    ''' </summary>
    Private Sub AddEtiqToList(id As Integer, name As String)
        ' Dictionary.Add throws if the id is already present.
        etiqList.Add(id, name)
        etiqListArray.Add(New ListItem(name, id))
    End Sub

    ''' <summary>
    ''' Copy a label
    ''' </summary>
    '''<param name="srcName">src label name</param>
    '''<param name="destName">dest label name</param>
    '''<returns>the label id</returns>
    Public Function CopyEtiq(srcName As String, destName As String) As Integer
        Dim newId As Integer

        ' The procedure returns the new label's id through the idDest output parameter.
        ' destName is added to the list without a uniqueness check.
        Using cmd As New cProcExec("CopyEtiq")
            cmd.AddParam("srcName", srcName)
            cmd.AddParam("dstName", destName)
            cmd.AddParam("idDest", 0, ParameterDirection.Output)
            cmd.Exec()
            newId = cmd.IntParamValue("idDest")
        End Using

        AddEtiqToList(newId, destName)

        Return newId
    End Function

    ''' <summary>
    ''' All current defaults are deleted before any copy is made, so each restored label does
    ''' not sit beside an older label with the same name. Each one is rebuilt from its
    ''' __X__DEFAULT__ template.
    ''' </summary>
    Public Sub CreateDefault()
        Me.DeleteDefaultEtiq("_T14")
        Me.DeleteDefaultEtiq("_T4")
        Me.DeleteDefaultEtiq("_FIDEL")
        Me.DeleteDefaultEtiq("_ARTSPE")
        Me.DeleteDefaultEtiq("_COLIS")
        Me.CopyEtiq("__T14__DEFAULT__", "_T14")
        Me.CopyEtiq("__T4__DEFAULT__", "_T4")
        Me.CopyEtiq("__FIDEL__DEFAULT__", "_FIDEL")
        Me.CopyEtiq("__ARTSPE__DEFAULT__", "_ARTSPE")
        Me.CopyEtiq("__COLIS__DEFAULT__", "_COLIS")
    End Sub

    Private Sub DeleteDefaultEtiq(name As String)
        Dim etiqId As Integer

        ' Only the first case-insensitive match is deleted. Return must follow DeleteEtiq
        ' because it removes the key from etiqList while Keys is being enumerated. Any label
        ' being edited is replaced by LoadEtiq, and DeleteEtiq then closes it.
        For Each etiqId In etiqList.Keys
            If etiqList(etiqId).ToUpper = name.ToUpper Then
                Me.LoadEtiq(etiqId)
                Me.DeleteEtiq()
                Return
            End If
        Next
    End Sub

End Class
