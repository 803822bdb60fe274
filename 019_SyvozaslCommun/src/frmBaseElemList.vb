''' <summary>
''' Provides a single-choice list dialog over a C1 dataset. Subclasses configure it by setting DS,
''' dvElem, dvFilter, DSFilterString and filterType in their constructors. Every ShowDialog overload
''' leads to the three-argument form. That form fills the FournMagSimple table with the base filter,
''' adds an "id&lt;&gt;" exclusion when excludedId is nonzero and includes any extendedFilter. It
''' then tries to preselect defaultId and ignores any error. On OK, unless NoStorage is set, the
''' dialog empties the stored filter for filterType, adds one row with the chosen id and user id,
''' and calls DS.Update.
''' </summary>
Public Class frmBaseElemList
    Inherits frmCombo

    Protected filterType As Syvoza.slBase.FilterTableType


    Protected DSFilterString As String

    Protected DS As C1.Data.C1DataSet
    Protected dvElem As C1.Data.C1DataView
    Protected dvFilter As C1.Data.C1DataView
    Protected extendedFilter As C1.Data.FilterCondition = Nothing

    Private _NoMagStorage As Boolean


    Public Property NoStorage() As Boolean
        Get
            Return _NoMagStorage
        End Get
        Set(ByVal value As Boolean)
            _NoMagStorage = value
        End Set
    End Property

    Public Overloads Function ShowDialog(ByVal titre As String) As System.Windows.Forms.DialogResult
        Return ShowDialog(titre, 0, 0)
    End Function

    Public Overloads Function ShowDialog(ByVal titre As String, _
                                         ByVal excludedId As Integer) As System.Windows.Forms.DialogResult

        Return ShowDialog(titre, excludedId, 0)
    End Function

    Public Overloads Function ShowDialog(ByVal titre As String, _
                                         ByVal excludedId As Integer, _
                                         ByVal defaultId As Integer) As System.Windows.Forms.DialogResult
        Dim fcs(0 To 0) As String
        Dim fc As New C1.Data.FilterConditions

        fcs(0) = "FournMagSimple"
        fc.Add(New C1.Data.FilterCondition(DS, "FournMagSimple", DSFilterString))

        If excludedId <> 0 Then
            fc.Add(New C1.Data.FilterCondition(DS, "FournMagSimple", "id<>" & excludedId))
        End If

        If Not extendedFilter Is Nothing Then
            fc.Add(extendedFilter)
        End If

        DS.Fill(fc, fcs)

        If defaultId > 0 Then
            Try
                DefaultSelection = defaultId
            Catch ex As Exception

            End Try
        End If

        Return ShowDialog(titre, dvElem, "raison_sociale", "id")
    End Function

    Protected Overrides Sub ProcessOK()

        MyBase.ProcessOK()

        If _NoMagStorage Then Return

        Utils.EmptyFilter(filterType)

        Dim drv As C1.Data.C1DataRow = dvFilter.AddNew()

        drv.Item("id") = ResultValue
        drv.Item("uId") = Syvoza.slConnect.defs.gDBConfigMgr.userId

        drv.EndEdit()

        DS.Update()

    End Sub

End Class
