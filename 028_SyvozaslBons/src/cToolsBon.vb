Imports Syvoza.slConnect.defs

''' <summary>
''' Operations on supplier, internal and client delivery notes shared by the document screens.
''' </summary>
Public Class cToolsBon

    ''' <summary>
    ''' Moves every line of the note idMerged into the note idKept; deleteMerged removes the emptied
    ''' note afterwards.
    ''' </summary>
    Public Shared Sub MergeBL(ByVal idKept As Integer, ByVal idMerged As Integer, ByVal deleteMerged As Boolean)
        Using cpe As New cProcExec("MergeBL")
            cpe.AddParam("idKept", idKept)
            cpe.AddParam("idMerged", idMerged)
            cpe.AddParam("deleteMerged", deleteMerged)
            cpe.Exec()
        End Using
    End Sub

    ''' <summary>
    ''' Weight of a note: quantity times the model's weight, over its lines.
    ''' </summary>
    Public Shared Function PoidsBL(ByVal idBL As Integer) As Double
        Using cpe As New cProcExec("PoidsBL")
            cpe.AddParam("idBL", idBL)
            cpe.AddParam("poids", 0D, ParameterDirection.Output)
            cpe.Exec()
            Return cpe.DblParamValue("poids")
        End Using
    End Function

    ''' <summary>
    ''' Applies the lines of a note to the stock of its store: a delivery adds, an outgoing note
    ''' (sortieStock) removes. updatePA recomputes the average purchase price, updatePV writes the
    ''' selling price, destStock moves the same quantities into the receiving store (internal
    ''' transfers).
    ''' </summary>
    Public Shared Sub DoAddStockFromBL(ByVal idBL As Integer, ByVal sortieStock As Boolean, ByVal updatePA As Boolean, ByVal updatePV As Boolean, ByVal destStock As Boolean)
        Using cpe As New cProcExec("AddStockFromBL")
            cpe.AddParam("idBL", idBL)
            cpe.AddParam("sortieStock", sortieStock)
            cpe.AddParam("updatePA", updatePA)
            cpe.AddParam("updatePV", updatePV)
            cpe.AddParam("destStock", destStock)
            cpe.Exec()
        End Using
    End Sub

    ''' <summary>
    ''' Removes what DoAddStockFromBL added, before a note is changed or deleted.
    ''' </summary>
    Public Shared Sub DoRemoveStockFromBL(ByVal idBL As Integer, ByVal sortieStock As Boolean, ByVal destStock As Boolean)
        DoAddStockFromBL(idBL, Not sortieStock, False, False, destStock)
    End Sub

End Class

''' <summary>
''' Sales statistics written from client delivery notes.
''' </summary>
Public Class clsStat

    Public Shared Sub AddStatFromBL(ByVal idBL As Integer, ByVal sortieStock As Boolean)
        Using cpe As New cProcExec("AddStatVFromBL")
            cpe.AddParam("idBL", idBL)
            cpe.AddParam("sortieStock", sortieStock)
            cpe.Exec()
        End Using
    End Sub

    Public Shared Sub DeleteStatFromBL(ByVal idBL As Integer)
        Using cpe As New cProcExec("DeleteStatVFromBL")
            cpe.AddParam("idBL", idBL)
            cpe.Exec()
        End Using
    End Sub

End Class

Public Class ShowBonClientEventArgs
    Inherits EventArgs
    Public ReadOnly TypeOp As TypeOperation
    Public ReadOnly IdBon As Integer
    Public Sub New(ByVal typeOp As TypeOperation, ByVal idBon As Integer)
        Me.TypeOp = typeOp
        Me.IdBon = idBon
    End Sub
End Class

Public Class ShowFactureAvoirEventArgs
    Inherits EventArgs
    Public ReadOnly IdBon As Integer
    Public ReadOnly libre As Boolean
    Public Sub New(ByVal idBon As Integer, ByVal libre As Boolean)
        Me.IdBon = idBon
        Me.libre = libre
    End Sub
End Class

Public Class ShowInventEventArgs
    Inherits EventArgs
    Public ReadOnly IdInvent As Integer
    Public Sub New(ByVal idInvent As Integer)
        Me.IdInvent = idInvent
    End Sub
End Class

Public Class ShowAutomatisationLogEventArgs
    Inherits EventArgs
    Public ReadOnly Success As Boolean
    Public ReadOnly Log As String
    Public Sub New(ByVal success As Boolean, ByVal log As String)
        Me.Success = success
        Me.Log = log
    End Sub
End Class
